Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuViewSelectMailer As Always2.CIconMenuItem
    Friend WithEvents mnuViewSelectMailerStandard As Always2.CIconMenuItem
    Friend WithEvents mnuViewSelectMailerCustom As Always2.CIconMenuItem
    Friend WithEvents mnuViewShellMailerAndClose As Always2.CIconMenuItem
    Friend WithEvents mnuView3 As Always2.CIconMenuItem
    Friend WithEvents mnuViewTopMost As Always2.CIconMenuItem
    Friend WithEvents mnuView4 As Always2.CIconMenuItem
    Friend WithEvents mnuViewColumnSort As Always2.CIconMenuItem
    Friend WithEvents mnuViewColumnVisible As Always2.CIconMenuItem
    Friend WithEvents mnuView5 As Always2.CIconMenuItem
    Friend WithEvents mnuViewIgnoreMailConditional As Always2.CIconMenuItem
    Friend WithEvents mnuViewAccount As Always2.CIconMenuItem
    Friend WithEvents mnuViewSetting As Always2.CIconMenuItem
    Friend WithEvents mnuCommand As System.Windows.Forms.MenuItem
    Friend WithEvents mnuCommandMailCheck As Always2.CIconMenuItem
    Friend WithEvents mnuCommandMailCheckAt As Always2.CIconMenuItem
    Friend WithEvents mnuCommand1 As Always2.CIconMenuItem
    Friend WithEvents mnuCommandOpenMail As Always2.CIconMenuItem
    Friend WithEvents mnuCommand2 As Always2.CIconMenuItem
    Friend WithEvents mnuCommandDeleteMail As Always2.CIconMenuItem
    Friend WithEvents mnuCommand3 As Always2.CIconMenuItem
    Friend WithEvents mnuCommandMailProperty As Always2.CIconMenuItem
    Friend WithEvents mnuEasy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEasyOptionAutoMailCheckInterval As Always2.CIconMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelpAbout As Always2.CIconMenuItem
    Friend WithEvents mnuHelp1 As Always2.CIconMenuItem
    Friend WithEvents mnuHelpSystem As Always2.CIconMenuItem
    Friend WithEvents mnuHelpSystemDeleteAllMailCheckCache As Always2.CIconMenuItem
    Friend WithEvents mnuHelp2 As Always2.CIconMenuItem
    Friend WithEvents mnuHelpRestrictCancellation As Always2.CIconMenuItem
    Friend WithEvents mnuTasktray As System.Windows.Forms.MenuItem
    Friend WithEvents mnuTasktrayShowAlways2 As Always2.CIconMenuItem
    Friend WithEvents mnuTasktrayMailCheckAt As Always2.CIconMenuItem
    Friend WithEvents mnuPopup As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPopupOpenMail As Always2.CIconMenuItem
    Friend WithEvents mnuPopup1 As Always2.CIconMenuItem
    Friend WithEvents mnuPopupResponceMail As Always2.CIconMenuItem
    Friend WithEvents mnuPopupNewMail As Always2.CIconMenuItem
    Friend WithEvents mnuPopup2 As Always2.CIconMenuItem
    Friend WithEvents mnuPopupDeleteMail As Always2.CIconMenuItem
    Friend WithEvents mnuPopup3 As Always2.CIconMenuItem
    Friend WithEvents mnuPopupMailProperty As Always2.CIconMenuItem
End Class
