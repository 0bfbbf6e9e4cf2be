Namespace AutoFTPManager
Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Friend WithEvents cMnuSEdittask As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuSDeletetask As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuSDisable As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuSSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents cMnuSDeleteAll As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSchedule As System.Windows.Forms.MenuItem
    Friend WithEvents MnuAddTask As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuEditTask As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDisable As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDeletetask As System.Windows.Forms.MenuItem
    Friend WithEvents MnuSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents MnuDeleteAll As System.Windows.Forms.MenuItem
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents imlprofile As System.Windows.Forms.ImageList
    Friend WithEvents imlSynch As System.Windows.Forms.ImageList
    Friend WithEvents mnuOnlineR As System.Windows.Forms.MenuItem

End Class
End Namespace
