' Stand-in for nsShellLink.ShellLink, an outside commercial shortcut component that cannot be had; it writes a small text shortcut file.
Namespace nsShellLink

    ''' <summary>
    ''' Holds what a shortcut needs and writes it as a freedesktop-style text entry at ShortCutFile.
    ''' The binary .lnk format is not needed; the file keeps the name it is given.
    ''' </summary>
    Public Class ShellLink
        Public Property Target As String = ""
        Public Property WorkingDirectory As String = ""
        Public Property ShortCutFile As String = ""
        Public Property Description As String = ""

        ''' <summary>The component asked for a key; the stand-in needs none and keeps nothing.</summary>
        Public Sub Unlock(ByVal key As String)
        End Sub

        Public Sub Save()
            If String.IsNullOrEmpty(ShortCutFile) Then Throw New InvalidOperationException("ShortCutFile is empty.")
            Dim dir As String = System.IO.Path.GetDirectoryName(System.IO.Path.GetFullPath(ShortCutFile))
            If dir <> "" AndAlso Not System.IO.Directory.Exists(dir) Then System.IO.Directory.CreateDirectory(dir)
            Dim text As String = "[Desktop Entry]" & vbLf &
                "Type=Application" & vbLf &
                "Name=" & System.IO.Path.GetFileNameWithoutExtension(ShortCutFile) & vbLf &
                "Exec=" & Target & vbLf &
                "Path=" & WorkingDirectory & vbLf &
                "Comment=" & Description & vbLf
            System.IO.File.WriteAllText(ShortCutFile, text, New System.Text.UTF8Encoding(False))
        End Sub
    End Class

End Namespace
