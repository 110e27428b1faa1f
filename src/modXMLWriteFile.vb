Module modXMLWriteFile

    ''' <summary>
    ''' The whole file is made in memory first, so a failed serialization leaves an existing file
    ''' as it was. FileMode.Create then overwrites it. Errors are shown in a message box, not thrown.
    ''' </summary>
    Public Sub XMLWriteFile(ByVal strFilePath As String, ByVal c As Object, ByVal t As Type)
        Dim fs As IO.FileStream

        Try
            Dim ser As New System.Xml.Serialization.XmlSerializer(t)
            Dim ms As New IO.MemoryStream
            ser.Serialize(ms, c)
            fs = New IO.FileStream(strFilePath, IO.FileMode.Create)
            ms.WriteTo(fs)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.Critical)
        End Try

        ' fs is still Nothing if the open failed.
        Try
            fs.Close()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' On failure, c keeps its previous value and nothing is reported.
    ''' </summary>
    Public Sub XMLReadFile(ByVal strFilePath As String, ByRef c As Object, ByVal t As Type)

        Dim fs As IO.FileStream

        Try
            Dim ser As New System.Xml.Serialization.XmlSerializer(t)

            fs = New IO.FileStream(strFilePath, IO.FileMode.Open)
            c = ser.Deserialize(fs)
        Catch ex As Exception
        End Try

        Try
            fs.Close()
        Catch ex As Exception
        End Try
    End Sub
End Module
