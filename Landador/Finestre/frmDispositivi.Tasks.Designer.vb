Namespace Finestre
Partial Class frmDispositivi
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblMeterType As System.Windows.Forms.Label
    Friend WithEvents btnGenericProfileDLMS As Controlli.ButtonEx2
    Friend WithEvents lblModemEnabled As System.Windows.Forms.Label
    Friend WithEvents lblNumeroTelefono As System.Windows.Forms.Label
    Friend WithEvents txtModemMaxTime As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblDurataMassima As System.Windows.Forms.Label
    Friend WithEvents txtModemTelephon As Controlli.RegExTextBox2
    Friend WithEvents chkModemEnabled As System.Windows.Forms.CheckBox
    Friend WithEvents lblClockVar As System.Windows.Forms.Label
    Friend WithEvents lblClockDiff As Controlli.LabelEx
    Friend WithEvents txtClockDiffMin As Controlli.NumericUpDownEx
    Friend WithEvents NavigationBar As Controlli.NavigationBar
    Friend WithEvents ctlSerialParametersDLMS As ctlSerialParameters
    Friend WithEvents ctlSerialParametersIEC As ctlSerialParameters
    Friend WithEvents gbModem As Controlli.GroupBoxEx
    Friend WithEvents gbClockAutoUpdate As Controlli.GroupBoxEx
    Friend WithEvents cmbClockVar As Controlli.ComboBoxEx2
    Friend WithEvents cmbMeterType As Controlli.ComboBoxEx2
    Friend WithEvents btnTestDebug As Controlli.ButtonEx2
    Friend WithEvents lblSecMaggiore As Controlli.LabelEx
    Friend WithEvents tc As Controlli.TabControlEx
    Friend WithEvents lblClockDiffMinore As Controlli.LabelEx
    Friend WithEvents lblSecMinore As Controlli.LabelEx
    Friend WithEvents txtClockDiffMax As Controlli.NumericUpDownEx
    Friend WithEvents lblClockDiffMaggiore As Controlli.LabelEx
    Friend WithEvents chkEnableClockDiffMax As System.Windows.Forms.CheckBox
    Friend WithEvents cmbSchedulazione As Controlli.ComboBoxEx2
    Friend WithEvents lblSchedulazione As System.Windows.Forms.Label
    Friend WithEvents gbProfile2 As Controlli.GroupBoxEx
    Friend WithEvents lblEnableDownloadProfile2 As System.Windows.Forms.Label
    Friend WithEvents lblDownloadProfile2From As System.Windows.Forms.Label
    Friend WithEvents chkEnableDownloadProfile2 As System.Windows.Forms.CheckBox
    Friend WithEvents dtDownloadProfile2FromTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtDownloadProfile2FromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents gbProfile1 As Controlli.GroupBoxEx
    Friend WithEvents lblEnableDownloadProfile1 As System.Windows.Forms.Label
    Friend WithEvents lblDownloadProfile1From As System.Windows.Forms.Label
    Friend WithEvents chkEnableDownloadProfile1 As System.Windows.Forms.CheckBox
    Friend WithEvents dtDownloadProfile1FromTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents dtDownloadProfile1FromDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnDownloadProfileIEC As Controlli.ButtonEx2
    Friend WithEvents lblSaveHistoricalDataIEC As System.Windows.Forms.Label
    Friend WithEvents chkSaveHistoricalDataIEC As System.Windows.Forms.CheckBox
    Friend WithEvents gbDatiStorici As Controlli.GroupBoxEx
    Friend WithEvents lblHistoricalDataIECFrom As System.Windows.Forms.Label
    Friend WithEvents dtHistoricalDataIECFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnDownloadProfileDLMS As Controlli.ButtonEx2
End Class
End Namespace
