Namespace Finestre
Partial Class frmDispositivi
    Inherits System.Windows.Forms.Form

    Friend WithEvents MyImageList1 As Controlli.IconImageList
    Friend WithEvents txtPasswordW5 As Controlli.RegExTextBox2
    Friend WithEvents lblPasswordW5 As System.Windows.Forms.Label
    Friend WithEvents txtPasswordLogin As Controlli.RegExTextBox2
    Friend WithEvents lblPasswordLogin As System.Windows.Forms.Label
    Friend WithEvents lblModeA As System.Windows.Forms.Label
    Friend WithEvents chkModeA As System.Windows.Forms.CheckBox
    Friend WithEvents btnOpzioniIEC As Controlli.ButtonEx2
    Friend WithEvents lblWaitReadout As System.Windows.Forms.Label
    Friend WithEvents chkWaitReadout As System.Windows.Forms.CheckBox
    Friend WithEvents lblSendNullString As System.Windows.Forms.Label
    Friend WithEvents chkSendNullString As System.Windows.Forms.CheckBox

End Class
End Namespace
