' Makes sure a manifest named from the product version sits beside the executable. When it is
' missing, the template is copied there, a new instance is started and the caller is told to stop.
Imports System.IO

Module modManifest

    ''' <summary>
    ''' 如果需要重启程序，则返回 False
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function SetupManifestFile() As Boolean
        Dim strName As String = "always" + Replace(Application.ProductVersion, ".", "") + ".exe.manifest"

        If Not File.Exists(Application.StartupPath + "\" + strName) Then
            ' *** 升级客户端版本后，manifest 会找不到，必须使 manifest 和客户端在同一目录上时，客户端才能正常运行
            File.Copy(Application.StartupPath + "\Resource\manifest.txt", Application.StartupPath + "\" + strName)

            System.Diagnostics.Process.Start(Application.ExecutablePath)
            ' The pause comes before returning False, which lets the new instance start before
            ' this one ends.
            System.Threading.Thread.Sleep(2000)


            Return False
        End If

        Return True

    End Function
 
End Module
