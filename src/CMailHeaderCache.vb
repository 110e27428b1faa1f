''' <summary>
''' メールヘッダのキャッシュ（Cache\&lt;SystemID&gt;.dat の内容）
''' </summary>
Public Class CMailHeaderCache
    Public Version As Single
    Public Items() As Item

    ''' <summary>
    ''' Each entry pairs a mail index and its modification time with that mail's header text and
    ''' byte data.
    ''' </summary>
    Public Class Item
        Public MailIndex As Integer
        Public ModifiedDate As DateTime
        Public Header As String
        Public BinaryData() As Byte
    End Class
End Class
