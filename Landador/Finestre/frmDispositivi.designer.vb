Namespace Finestre
Partial Class frmDispositivi
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblNome As System.Windows.Forms.Label
    Friend WithEvents txtDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents lblDescrizione As System.Windows.Forms.Label
    Friend WithEvents lblIndirizzoIEC As System.Windows.Forms.Label
    Friend WithEvents lblTimeout As System.Windows.Forms.Label
    Friend WithEvents lblWatchTime As System.Windows.Forms.Label
    Friend WithEvents txtTimeout As Landador.Controlli.NumericUpDownEx
    Friend WithEvents txtWatchTime As Landador.Controlli.NumericUpDownEx
    Friend WithEvents txtNome As Landador.Controlli.RegExTextBox2
    Friend WithEvents chkAttivo As System.Windows.Forms.CheckBox
    Friend WithEvents lblAttivo As System.Windows.Forms.Label
    Friend WithEvents txtRefreshTime As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblRefreshTime As System.Windows.Forms.Label
    Friend WithEvents txtIndirizzoIEC As Landador.Controlli.RegExTextBox2
    Friend WithEvents lblStartAt300 As System.Windows.Forms.Label
    Friend WithEvents chkStartAt300 As System.Windows.Forms.CheckBox
    Friend WithEvents lblReadout As System.Windows.Forms.Label
    Friend WithEvents chkReadout As System.Windows.Forms.CheckBox
    Friend WithEvents cmbProtocol As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblProtocollo As System.Windows.Forms.Label
    Friend WithEvents lblStartWithIEC As System.Windows.Forms.Label
    Friend WithEvents chkStartWithIEC As System.Windows.Forms.CheckBox
    Friend WithEvents lblResponseOnSetMode As System.Windows.Forms.Label
    Friend WithEvents chkResponseOnSetMode As System.Windows.Forms.CheckBox
    Friend WithEvents gbCommon As Landador.Controlli.GroupBoxEx
    Friend WithEvents gbIEC As Landador.Controlli.GroupBoxEx
    Friend WithEvents gbDLMS As Landador.Controlli.GroupBoxEx
    Friend WithEvents txtClientAddress As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblClientAddress As System.Windows.Forms.Label
    Friend WithEvents lblHdlcServerAddress As System.Windows.Forms.Label
    Friend WithEvents cmbHdlcAddressSize As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblHdlcSize As System.Windows.Forms.Label
    Friend WithEvents txtHdlcPhysicalAddress As Landador.Controlli.NumericUpDownEx
    Friend WithEvents txtHdlcLogicalAddress As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblHdlcPhysicalAddress As System.Windows.Forms.Label
    Friend WithEvents lblHdlcLogicalAddress As System.Windows.Forms.Label
    Friend WithEvents btnLeggiListaOggetti As Landador.Controlli.ButtonEx2
    Friend WithEvents btnReadout As Landador.Controlli.ButtonEx2
    Friend WithEvents btnShowListaOggetti As Landador.Controlli.ButtonEx2
    Friend WithEvents lblReferencing As System.Windows.Forms.Label
    Friend WithEvents cmbReferencing As Landador.Controlli.ComboBoxEx2
    Friend WithEvents btnOpzioniDLMS As Landador.Controlli.ButtonEx2
    Friend WithEvents btnLeggiSapAssignment As Landador.Controlli.ButtonEx2
    Friend WithEvents lblAuthentication As System.Windows.Forms.Label
    Friend WithEvents cmbAuthentication As Landador.Controlli.ComboBoxEx2
    Friend WithEvents txtAuthenticationValue As Landador.Controlli.RegExTextBox2
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents lblAuthType As System.Windows.Forms.Label
End Class
End Namespace
