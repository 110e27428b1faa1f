''' <summary>
''' 無視メールの条件（グループごとに FROM / SUBJECT と一致させる文字列）
''' </summary>
<System.Xml.Serialization.XmlRoot("IgnoreMailConditional")> _
Public Class CIgnoreMailConditionalManager
    ''' <summary>
    ''' New instances start at version 1.0. The XmlRoot attribute makes the serialized root element
    ''' IgnoreMailConditional instead of the class name.
    ''' </summary>
    Public Version As Single = 1.0F
    Public Items() As ItemGroup

    ''' <summary>
    ''' A named group holds its own array of conditions.
    ''' </summary>
    Public Class ItemGroup
        Public Name As String
        Public Items() As Item

        Public Class Item
            Public Name As String       '"FROM" または "SUBJECT"
            Public Value As String
        End Class
    End Class
End Class
