Imports System.IO

Public Class StartTests

    <Fact>
    Public Sub MainWindow_LoadsBehindLicenceWithPreparedAccount()
        Using server As New Dovecot(), w As New MainWindow(server)
            Assert.True(w.Form.Visible)
            Assert.Equal("Always2", w.Form.Text)
            Assert.Equal(1, g_MailAccountManager.Count)
            Assert.Equal(Dovecot.Password, g_MailAccountManager.Item(0).Password)
            Assert.Equal(1, w.Form.mnuCommandMailCheckAt.MenuItems.Count)
            Assert.Equal(10, w.Form.lvwMail.Columns.Count)
            '時計と旧暦は毎秒
            Assert.True(MainWindow.Pump(3000, Function() w.Form.StatusBar1.Panels(1).Text.Contains(modQreki.MyQreki(Now)("十干十二支"))))
        End Using
    End Sub
End Class
