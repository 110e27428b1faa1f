''' <summary>
''' Thin wrapper over winmm. DeviceCount reports how many waveform output devices exist. Play starts
''' asynchronous playback of a sound file by path and returns at once. Stop passes no sound name
''' with SND_ASYNC, which ends the asynchronous sound currently playing.
''' </summary>
Public Class CPlaySound
    Private Const SND_ASYNC = &H1
    Private Const SND_FILENAME = &H20000

    Private Declare Unicode Function waveOutGetNumDevs Lib "winmm.dll" Alias "waveOutGetNumDevs" () As Integer

    Private Declare Unicode Function PlaySound Lib "winmm.dll" Alias "PlaySoundW" (<System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpszName As String, ByVal hModule As Integer, ByVal dwFlags As Integer) As Integer

    Public Shared Function DeviceCount() As Integer
        Return waveOutGetNumDevs()
    End Function

    Public Shared Sub Play(ByVal fp As String)
        PlaySound(fp, Nothing, SND_ASYNC Or SND_FILENAME)
    End Sub

    Public Shared Sub [Stop]()
        PlaySound(Nothing, Nothing, SND_ASYNC)
    End Sub

End Class
