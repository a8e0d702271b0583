Namespace Finestre
Partial Class frmDispositivi
    Inherits System.Windows.Forms.Form

    'NOTE: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDispositivi))
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtAuthenticationValue = New Landador.Controlli.RegExTextBox2
        Me.cmbAuthentication = New Landador.Controlli.ComboBoxEx2
        Me.cmbReferencing = New Landador.Controlli.ComboBoxEx2
        Me.txtHdlcPhysicalAddress = New Landador.Controlli.NumericUpDownEx
        Me.txtHdlcLogicalAddress = New Landador.Controlli.NumericUpDownEx
        Me.cmbHdlcAddressSize = New Landador.Controlli.ComboBoxEx2
        Me.txtClientAddress = New Landador.Controlli.NumericUpDownEx
        Me.txtIndirizzoIEC = New Landador.Controlli.RegExTextBox2
        Me.chkStartAt300 = New System.Windows.Forms.CheckBox
        Me.chkReadout = New System.Windows.Forms.CheckBox
        Me.txtNome = New Landador.Controlli.RegExTextBox2
        Me.txtTimeout = New Landador.Controlli.NumericUpDownEx
        Me.txtWatchTime = New Landador.Controlli.NumericUpDownEx
        Me.txtRefreshTime = New Landador.Controlli.NumericUpDownEx
        Me.txtDescrizione = New System.Windows.Forms.TextBox
        Me.chkEnableDownloadProfile1 = New System.Windows.Forms.CheckBox
        Me.chkEnableDownloadProfile2 = New System.Windows.Forms.CheckBox
        Me.cmbClockVar = New Landador.Controlli.ComboBoxEx2
        Me.txtPasswordLogin = New Landador.Controlli.RegExTextBox2
        Me.txtPasswordW5 = New Landador.Controlli.RegExTextBox2
        Me.cmbMeterType = New Landador.Controlli.ComboBoxEx2
        Me.cmbProtocol = New Landador.Controlli.ComboBoxEx2
        Me.chkAttivo = New System.Windows.Forms.CheckBox
        Me.txtClockDiffMin = New Landador.Controlli.NumericUpDownEx
        Me.NavigationBar = New Landador.Controlli.NavigationBar
        Me.gbClockAutoUpdate = New Landador.Controlli.GroupBoxEx
        Me.lblClockDiffMinore = New Landador.Controlli.LabelEx
        Me.lblClockDiff = New Landador.Controlli.LabelEx
        Me.chkEnableClockDiffMax = New System.Windows.Forms.CheckBox
        Me.lblSecMinore = New Landador.Controlli.LabelEx
        Me.txtClockDiffMax = New Landador.Controlli.NumericUpDownEx
        Me.lblClockDiffMaggiore = New Landador.Controlli.LabelEx
        Me.lblSecMaggiore = New Landador.Controlli.LabelEx
        Me.lblClockVar = New System.Windows.Forms.Label
        Me.gbModem = New Landador.Controlli.GroupBoxEx
        Me.lblUseATD = New System.Windows.Forms.Label
        Me.chkUseATD = New System.Windows.Forms.CheckBox
        Me.lblModemEnabled = New System.Windows.Forms.Label
        Me.lblNumeroTelefono = New System.Windows.Forms.Label
        Me.txtModemMaxTime = New System.Windows.Forms.NumericUpDown
        Me.lblDurataMassima = New System.Windows.Forms.Label
        Me.txtModemTelephon = New Landador.Controlli.RegExTextBox2
        Me.chkModemEnabled = New System.Windows.Forms.CheckBox
        Me.btnGenericProfileDLMS = New Landador.Controlli.ButtonEx2
        Me.btnLeggiSapAssignment = New Landador.Controlli.ButtonEx2
        Me.btnShowListaOggetti = New Landador.Controlli.ButtonEx2
        Me.btnReadout = New Landador.Controlli.ButtonEx2
        Me.btnLeggiListaOggetti = New Landador.Controlli.ButtonEx2
        Me.gbDLMS = New Landador.Controlli.GroupBoxEx
        Me.lblPassword = New System.Windows.Forms.Label
        Me.lblAuthType = New System.Windows.Forms.Label
        Me.lblAuthentication = New System.Windows.Forms.Label
        Me.btnOpzioniDLMS = New Landador.Controlli.ButtonEx2
        Me.lblReferencing = New System.Windows.Forms.Label
        Me.lblHdlcPhysicalAddress = New System.Windows.Forms.Label
        Me.lblHdlcLogicalAddress = New System.Windows.Forms.Label
        Me.lblHdlcSize = New System.Windows.Forms.Label
        Me.lblHdlcServerAddress = New System.Windows.Forms.Label
        Me.lblClientAddress = New System.Windows.Forms.Label
        Me.lblResponseOnSetMode = New System.Windows.Forms.Label
        Me.chkResponseOnSetMode = New System.Windows.Forms.CheckBox
        Me.gbIEC = New Landador.Controlli.GroupBoxEx
        Me.lblReadoutNum1 = New System.Windows.Forms.Label
        Me.cmbReadoutNum = New Landador.Controlli.ComboBoxEx2
        Me.lblSendNullString = New System.Windows.Forms.Label
        Me.chkSendNullString = New System.Windows.Forms.CheckBox
        Me.lblWaitReadout = New System.Windows.Forms.Label
        Me.chkWaitReadout = New System.Windows.Forms.CheckBox
        Me.btnOpzioniIEC = New Landador.Controlli.ButtonEx2
        Me.lblModeA = New System.Windows.Forms.Label
        Me.chkModeA = New System.Windows.Forms.CheckBox
        Me.lblPasswordLogin = New System.Windows.Forms.Label
        Me.lblPasswordW5 = New System.Windows.Forms.Label
        Me.lblIndirizzoIEC = New System.Windows.Forms.Label
        Me.lblStartAt300 = New System.Windows.Forms.Label
        Me.lblReadout = New System.Windows.Forms.Label
        Me.gbCommon = New Landador.Controlli.GroupBoxEx
        Me.lblReadout3 = New System.Windows.Forms.Label
        Me.chkReadout3 = New System.Windows.Forms.CheckBox
        Me.lblReadout2 = New System.Windows.Forms.Label
        Me.chkReadout2 = New System.Windows.Forms.CheckBox
        Me.lblMeterType = New System.Windows.Forms.Label
        Me.lblAttivo = New System.Windows.Forms.Label
        Me.lblNome = New System.Windows.Forms.Label
        Me.lblStartWithIEC = New System.Windows.Forms.Label
        Me.lblProtocollo = New System.Windows.Forms.Label
        Me.chkStartWithIEC = New System.Windows.Forms.CheckBox
        Me.lblTimeout = New System.Windows.Forms.Label
        Me.lblRefreshTime = New System.Windows.Forms.Label
        Me.lblWatchTime = New System.Windows.Forms.Label
        Me.lblDescrizione = New System.Windows.Forms.Label
        Me.tc = New Landador.Controlli.TabControlEx
        Me.tpProperty = New System.Windows.Forms.TabPage
        Me.lblReadoutNum2 = New System.Windows.Forms.Label
        Me.cmbReadout = New Landador.Controlli.ComboBoxEx2
        Me.tpProperty2 = New System.Windows.Forms.TabPage
        Me.tpProfile = New System.Windows.Forms.TabPage
        Me.lblNumeroRigheIEC2 = New System.Windows.Forms.Label
        Me.lblNumeroRigheIEC1 = New System.Windows.Forms.Label
        Me.txtNumeroRigheIEC = New System.Windows.Forms.NumericUpDown
        Me.btnDownloadProfileIEC = New Landador.Controlli.ButtonEx2
        Me.gbDatiStorici = New Landador.Controlli.GroupBoxEx
        Me.lblHistoricalDataIECFrom = New System.Windows.Forms.Label
        Me.lblSaveHistoricalDataIEC = New System.Windows.Forms.Label
        Me.dtHistoricalDataIECFrom = New System.Windows.Forms.DateTimePicker
        Me.chkSaveHistoricalDataIEC = New System.Windows.Forms.CheckBox
        Me.gbProfile2 = New Landador.Controlli.GroupBoxEx
        Me.lblEnableDownloadProfile2 = New System.Windows.Forms.Label
        Me.lblDownloadProfile2From = New System.Windows.Forms.Label
        Me.dtDownloadProfile2FromTime = New System.Windows.Forms.DateTimePicker
        Me.dtDownloadProfile2FromDate = New System.Windows.Forms.DateTimePicker
        Me.gbProfile1 = New Landador.Controlli.GroupBoxEx
        Me.lblEnableDownloadProfile1 = New System.Windows.Forms.Label
        Me.lblDownloadProfile1From = New System.Windows.Forms.Label
        Me.dtDownloadProfile1FromTime = New System.Windows.Forms.DateTimePicker
        Me.dtDownloadProfile1FromDate = New System.Windows.Forms.DateTimePicker
        Me.cmbSchedulazione = New Landador.Controlli.ComboBoxEx2
        Me.lblSchedulazione = New System.Windows.Forms.Label
        Me.tpProfileDLMS = New System.Windows.Forms.TabPage
        Me.lblCreateOnlyProfileVariables = New System.Windows.Forms.Label
        Me.lblNumeroRighe2 = New System.Windows.Forms.Label
        Me.lblNumeroRighe1 = New System.Windows.Forms.Label
        Me.txtNumeroRighe = New System.Windows.Forms.NumericUpDown
        Me.chkCreateOnlyProfileVariables = New System.Windows.Forms.CheckBox
        Me.cmbSchedulazioneDLMS = New Landador.Controlli.ComboBoxEx2
        Me.lblSchedulazioneDLMS = New System.Windows.Forms.Label
        Me.btnDownloadProfileDLMS = New Landador.Controlli.ButtonEx2
        Me.btnTestDebug = New Landador.Controlli.ButtonEx2
        Me.MyImageList1 = New Landador.Controlli.IconImageList
        Me.ctlSerialParametersDLMS = New Landador.Finestre.ctlSerialParameters
        Me.ctlSerialParametersIEC = New Landador.Finestre.ctlSerialParameters
        Me.CtlDownloadDlmsProfile0 = New Landador.Finestre.ctlDownloadDlmsProfile
        Me.CtlDownloadDlmsProfile1 = New Landador.Finestre.ctlDownloadDlmsProfile
        Me.CtlDownloadDlmsProfile2 = New Landador.Finestre.ctlDownloadDlmsProfile
        Me.CtlDownloadDlmsProfile3 = New Landador.Finestre.ctlDownloadDlmsProfile
        CType(Me.txtHdlcPhysicalAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtHdlcLogicalAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtClientAddress, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWatchTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRefreshTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtClockDiffMin, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbClockAutoUpdate.SuspendLayout()
        CType(Me.txtClockDiffMax, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbModem.SuspendLayout()
        CType(Me.txtModemMaxTime, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbDLMS.SuspendLayout()
        Me.gbIEC.SuspendLayout()
        Me.gbCommon.SuspendLayout()
        Me.tc.SuspendLayout()
        Me.tpProperty.SuspendLayout()
        Me.tpProperty2.SuspendLayout()
        Me.tpProfile.SuspendLayout()
        CType(Me.txtNumeroRigheIEC, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbDatiStorici.SuspendLayout()
        Me.gbProfile2.SuspendLayout()
        Me.gbProfile1.SuspendLayout()
        Me.tpProfileDLMS.SuspendLayout()
        CType(Me.txtNumeroRighe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtAuthenticationValue
        '
        Me.txtAuthenticationValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtAuthenticationValue, "txtAuthenticationValue")
        Me.txtAuthenticationValue.Name = "txtAuthenticationValue"
        Me.txtAuthenticationValue.Pattern = "^((\w{1,64}))$"
        Me.TT.SetToolTip(Me.txtAuthenticationValue, resources.GetString("txtAuthenticationValue.ToolTip"))
        '
        'cmbAuthentication
        '
        Me.cmbAuthentication.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbAuthentication, "cmbAuthentication")
        Me.cmbAuthentication.Name = "cmbAuthentication"
        Me.TT.SetToolTip(Me.cmbAuthentication, resources.GetString("cmbAuthentication.ToolTip"))
        '
        'cmbReferencing
        '
        Me.cmbReferencing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbReferencing, "cmbReferencing")
        Me.cmbReferencing.Name = "cmbReferencing"
        Me.TT.SetToolTip(Me.cmbReferencing, resources.GetString("cmbReferencing.ToolTip"))
        '
        'txtHdlcPhysicalAddress
        '
        resources.ApplyResources(Me.txtHdlcPhysicalAddress, "txtHdlcPhysicalAddress")
        Me.txtHdlcPhysicalAddress.Name = "txtHdlcPhysicalAddress"
        Me.TT.SetToolTip(Me.txtHdlcPhysicalAddress, resources.GetString("txtHdlcPhysicalAddress.ToolTip"))
        '
        'txtHdlcLogicalAddress
        '
        resources.ApplyResources(Me.txtHdlcLogicalAddress, "txtHdlcLogicalAddress")
        Me.txtHdlcLogicalAddress.Name = "txtHdlcLogicalAddress"
        Me.TT.SetToolTip(Me.txtHdlcLogicalAddress, resources.GetString("txtHdlcLogicalAddress.ToolTip"))
        '
        'cmbHdlcAddressSize
        '
        Me.cmbHdlcAddressSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbHdlcAddressSize, "cmbHdlcAddressSize")
        Me.cmbHdlcAddressSize.Name = "cmbHdlcAddressSize"
        Me.TT.SetToolTip(Me.cmbHdlcAddressSize, resources.GetString("cmbHdlcAddressSize.ToolTip"))
        '
        'txtClientAddress
        '
        resources.ApplyResources(Me.txtClientAddress, "txtClientAddress")
        Me.txtClientAddress.Maximum = New Decimal(New Integer() {127, 0, 0, 0})
        Me.txtClientAddress.Name = "txtClientAddress"
        Me.TT.SetToolTip(Me.txtClientAddress, resources.GetString("txtClientAddress.ToolTip"))
        Me.txtClientAddress.Value = New Decimal(New Integer() {16, 0, 0, 0})
        '
        'txtIndirizzoIEC
        '
        Me.txtIndirizzoIEC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtIndirizzoIEC, "txtIndirizzoIEC")
        Me.txtIndirizzoIEC.Name = "txtIndirizzoIEC"
        Me.txtIndirizzoIEC.Pattern = "^(.{0,32})$"
        Me.TT.SetToolTip(Me.txtIndirizzoIEC, resources.GetString("txtIndirizzoIEC.ToolTip"))
        '
        'chkStartAt300
        '
        resources.ApplyResources(Me.chkStartAt300, "chkStartAt300")
        Me.chkStartAt300.Name = "chkStartAt300"
        Me.TT.SetToolTip(Me.chkStartAt300, resources.GetString("chkStartAt300.ToolTip"))
        '
        'chkReadout
        '
        resources.ApplyResources(Me.chkReadout, "chkReadout")
        Me.chkReadout.Name = "chkReadout"
        Me.TT.SetToolTip(Me.chkReadout, resources.GetString("chkReadout.ToolTip"))
        '
        'txtNome
        '
        Me.txtNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtNome, "txtNome")
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Pattern = "^((\w{1,32}))$"
        Me.txtNome.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.Nome
        Me.txtNome.RegExType = Landador.RegularExpressions.RegExp.Patterns.Nome
        Me.TT.SetToolTip(Me.txtNome, resources.GetString("txtNome.ToolTip"))
        '
        'txtTimeout
        '
        resources.ApplyResources(Me.txtTimeout, "txtTimeout")
        Me.txtTimeout.Name = "txtTimeout"
        Me.TT.SetToolTip(Me.txtTimeout, resources.GetString("txtTimeout.ToolTip"))
        '
        'txtWatchTime
        '
        resources.ApplyResources(Me.txtWatchTime, "txtWatchTime")
        Me.txtWatchTime.Name = "txtWatchTime"
        Me.TT.SetToolTip(Me.txtWatchTime, resources.GetString("txtWatchTime.ToolTip"))
        '
        'txtRefreshTime
        '
        resources.ApplyResources(Me.txtRefreshTime, "txtRefreshTime")
        Me.txtRefreshTime.Name = "txtRefreshTime"
        Me.TT.SetToolTip(Me.txtRefreshTime, resources.GetString("txtRefreshTime.ToolTip"))
        '
        'txtDescrizione
        '
        Me.txtDescrizione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtDescrizione, "txtDescrizione")
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.TT.SetToolTip(Me.txtDescrizione, resources.GetString("txtDescrizione.ToolTip"))
        '
        'chkEnableDownloadProfile1
        '
        resources.ApplyResources(Me.chkEnableDownloadProfile1, "chkEnableDownloadProfile1")
        Me.chkEnableDownloadProfile1.Name = "chkEnableDownloadProfile1"
        '
        'chkEnableDownloadProfile2
        '
        resources.ApplyResources(Me.chkEnableDownloadProfile2, "chkEnableDownloadProfile2")
        Me.chkEnableDownloadProfile2.Name = "chkEnableDownloadProfile2"
        '
        'cmbClockVar
        '
        Me.cmbClockVar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbClockVar, "cmbClockVar")
        Me.cmbClockVar.Name = "cmbClockVar"
        '
        'txtPasswordLogin
        '
        Me.txtPasswordLogin.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtPasswordLogin, "txtPasswordLogin")
        Me.txtPasswordLogin.Name = "txtPasswordLogin"
        Me.txtPasswordLogin.Pattern = "^(.{0,32})$"
        '
        'txtPasswordW5
        '
        Me.txtPasswordW5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtPasswordW5, "txtPasswordW5")
        Me.txtPasswordW5.Name = "txtPasswordW5"
        Me.txtPasswordW5.Pattern = "^(.{0,32})$"
        '
        'cmbMeterType
        '
        Me.cmbMeterType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbMeterType, "cmbMeterType")
        Me.cmbMeterType.Name = "cmbMeterType"
        '
        'cmbProtocol
        '
        Me.cmbProtocol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbProtocol, "cmbProtocol")
        Me.cmbProtocol.Name = "cmbProtocol"
        '
        'chkAttivo
        '
        resources.ApplyResources(Me.chkAttivo, "chkAttivo")
        Me.chkAttivo.Name = "chkAttivo"
        '
        'txtClockDiffMin
        '
        resources.ApplyResources(Me.txtClockDiffMin, "txtClockDiffMin")
        Me.txtClockDiffMin.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.txtClockDiffMin.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtClockDiffMin.Name = "txtClockDiffMin"
        Me.txtClockDiffMin.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'NavigationBar
        '
        resources.ApplyResources(Me.NavigationBar, "NavigationBar")
        Me.NavigationBar.Name = "NavigationBar"
        '
        'gbClockAutoUpdate
        '
        Me.gbClockAutoUpdate.Controls.Add(Me.lblClockDiffMinore)
        Me.gbClockAutoUpdate.Controls.Add(Me.lblClockDiff)
        Me.gbClockAutoUpdate.Controls.Add(Me.chkEnableClockDiffMax)
        Me.gbClockAutoUpdate.Controls.Add(Me.lblSecMinore)
        Me.gbClockAutoUpdate.Controls.Add(Me.txtClockDiffMax)
        Me.gbClockAutoUpdate.Controls.Add(Me.lblClockDiffMaggiore)
        Me.gbClockAutoUpdate.Controls.Add(Me.lblSecMaggiore)
        Me.gbClockAutoUpdate.Controls.Add(Me.txtClockDiffMin)
        Me.gbClockAutoUpdate.Controls.Add(Me.lblClockVar)
        Me.gbClockAutoUpdate.Controls.Add(Me.cmbClockVar)
        resources.ApplyResources(Me.gbClockAutoUpdate, "gbClockAutoUpdate")
        Me.gbClockAutoUpdate.Name = "gbClockAutoUpdate"
        Me.gbClockAutoUpdate.TabStop = False
        Me.gbClockAutoUpdate.UseCompatibleTextRendering = True
        '
        'lblClockDiffMinore
        '
        resources.ApplyResources(Me.lblClockDiffMinore, "lblClockDiffMinore")
        Me.lblClockDiffMinore.Name = "lblClockDiffMinore"
        Me.lblClockDiffMinore.UseCompatibleTextRendering = True
        '
        'lblClockDiff
        '
        resources.ApplyResources(Me.lblClockDiff, "lblClockDiff")
        Me.lblClockDiff.Name = "lblClockDiff"
        Me.lblClockDiff.UseCompatibleTextRendering = True
        '
        'chkEnableClockDiffMax
        '
        resources.ApplyResources(Me.chkEnableClockDiffMax, "chkEnableClockDiffMax")
        Me.chkEnableClockDiffMax.Name = "chkEnableClockDiffMax"
        '
        'lblSecMinore
        '
        resources.ApplyResources(Me.lblSecMinore, "lblSecMinore")
        Me.lblSecMinore.Name = "lblSecMinore"
        Me.lblSecMinore.UseCompatibleTextRendering = True
        '
        'txtClockDiffMax
        '
        resources.ApplyResources(Me.txtClockDiffMax, "txtClockDiffMax")
        Me.txtClockDiffMax.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.txtClockDiffMax.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtClockDiffMax.Name = "txtClockDiffMax"
        Me.txtClockDiffMax.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'lblClockDiffMaggiore
        '
        resources.ApplyResources(Me.lblClockDiffMaggiore, "lblClockDiffMaggiore")
        Me.lblClockDiffMaggiore.Name = "lblClockDiffMaggiore"
        Me.lblClockDiffMaggiore.UseCompatibleTextRendering = True
        '
        'lblSecMaggiore
        '
        resources.ApplyResources(Me.lblSecMaggiore, "lblSecMaggiore")
        Me.lblSecMaggiore.Name = "lblSecMaggiore"
        Me.lblSecMaggiore.UseCompatibleTextRendering = True
        '
        'lblClockVar
        '
        resources.ApplyResources(Me.lblClockVar, "lblClockVar")
        Me.lblClockVar.Name = "lblClockVar"
        '
        'gbModem
        '
        Me.gbModem.Controls.Add(Me.lblUseATD)
        Me.gbModem.Controls.Add(Me.chkUseATD)
        Me.gbModem.Controls.Add(Me.lblModemEnabled)
        Me.gbModem.Controls.Add(Me.lblNumeroTelefono)
        Me.gbModem.Controls.Add(Me.txtModemMaxTime)
        Me.gbModem.Controls.Add(Me.lblDurataMassima)
        Me.gbModem.Controls.Add(Me.txtModemTelephon)
        Me.gbModem.Controls.Add(Me.chkModemEnabled)
        resources.ApplyResources(Me.gbModem, "gbModem")
        Me.gbModem.Name = "gbModem"
        Me.gbModem.TabStop = False
        '
        'lblUseATD
        '
        resources.ApplyResources(Me.lblUseATD, "lblUseATD")
        Me.lblUseATD.Name = "lblUseATD"
        '
        'chkUseATD
        '
        resources.ApplyResources(Me.chkUseATD, "chkUseATD")
        Me.chkUseATD.Name = "chkUseATD"
        Me.chkUseATD.UseVisualStyleBackColor = True
        '
        'lblModemEnabled
        '
        resources.ApplyResources(Me.lblModemEnabled, "lblModemEnabled")
        Me.lblModemEnabled.Name = "lblModemEnabled"
        '
        'lblNumeroTelefono
        '
        resources.ApplyResources(Me.lblNumeroTelefono, "lblNumeroTelefono")
        Me.lblNumeroTelefono.Name = "lblNumeroTelefono"
        '
        'txtModemMaxTime
        '
        resources.ApplyResources(Me.txtModemMaxTime, "txtModemMaxTime")
        Me.txtModemMaxTime.Maximum = New Decimal(New Integer() {10080, 0, 0, 0})
        Me.txtModemMaxTime.Name = "txtModemMaxTime"
        Me.txtModemMaxTime.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'lblDurataMassima
        '
        resources.ApplyResources(Me.lblDurataMassima, "lblDurataMassima")
        Me.lblDurataMassima.Name = "lblDurataMassima"
        '
        'txtModemTelephon
        '
        Me.txtModemTelephon.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtModemTelephon, "txtModemTelephon")
        Me.txtModemTelephon.Name = "txtModemTelephon"
        Me.txtModemTelephon.Pattern = "^(.{0,32})$"
        '
        'chkModemEnabled
        '
        resources.ApplyResources(Me.chkModemEnabled, "chkModemEnabled")
        Me.chkModemEnabled.Name = "chkModemEnabled"
        Me.chkModemEnabled.UseVisualStyleBackColor = True
        '
        'btnGenericProfileDLMS
        '
        resources.ApplyResources(Me.btnGenericProfileDLMS, "btnGenericProfileDLMS")
        Me.btnGenericProfileDLMS.Name = "btnGenericProfileDLMS"
        '
        'btnLeggiSapAssignment
        '
        resources.ApplyResources(Me.btnLeggiSapAssignment, "btnLeggiSapAssignment")
        Me.btnLeggiSapAssignment.Name = "btnLeggiSapAssignment"
        '
        'btnShowListaOggetti
        '
        resources.ApplyResources(Me.btnShowListaOggetti, "btnShowListaOggetti")
        Me.btnShowListaOggetti.Name = "btnShowListaOggetti"
        '
        'btnReadout
        '
        resources.ApplyResources(Me.btnReadout, "btnReadout")
        Me.btnReadout.Name = "btnReadout"
        '
        'btnLeggiListaOggetti
        '
        resources.ApplyResources(Me.btnLeggiListaOggetti, "btnLeggiListaOggetti")
        Me.btnLeggiListaOggetti.Name = "btnLeggiListaOggetti"
        '
        'gbDLMS
        '
        Me.gbDLMS.Controls.Add(Me.ctlSerialParametersDLMS)
        Me.gbDLMS.Controls.Add(Me.lblPassword)
        Me.gbDLMS.Controls.Add(Me.lblAuthType)
        Me.gbDLMS.Controls.Add(Me.txtAuthenticationValue)
        Me.gbDLMS.Controls.Add(Me.lblAuthentication)
        Me.gbDLMS.Controls.Add(Me.cmbAuthentication)
        Me.gbDLMS.Controls.Add(Me.btnOpzioniDLMS)
        Me.gbDLMS.Controls.Add(Me.lblReferencing)
        Me.gbDLMS.Controls.Add(Me.cmbReferencing)
        Me.gbDLMS.Controls.Add(Me.lblHdlcPhysicalAddress)
        Me.gbDLMS.Controls.Add(Me.lblHdlcLogicalAddress)
        Me.gbDLMS.Controls.Add(Me.lblHdlcSize)
        Me.gbDLMS.Controls.Add(Me.txtHdlcPhysicalAddress)
        Me.gbDLMS.Controls.Add(Me.txtHdlcLogicalAddress)
        Me.gbDLMS.Controls.Add(Me.lblHdlcServerAddress)
        Me.gbDLMS.Controls.Add(Me.cmbHdlcAddressSize)
        Me.gbDLMS.Controls.Add(Me.txtClientAddress)
        Me.gbDLMS.Controls.Add(Me.lblClientAddress)
        Me.gbDLMS.Controls.Add(Me.lblResponseOnSetMode)
        Me.gbDLMS.Controls.Add(Me.chkResponseOnSetMode)
        resources.ApplyResources(Me.gbDLMS, "gbDLMS")
        Me.gbDLMS.Name = "gbDLMS"
        Me.gbDLMS.TabStop = False
        '
        'lblPassword
        '
        resources.ApplyResources(Me.lblPassword, "lblPassword")
        Me.lblPassword.Name = "lblPassword"
        '
        'lblAuthType
        '
        resources.ApplyResources(Me.lblAuthType, "lblAuthType")
        Me.lblAuthType.Name = "lblAuthType"
        '
        'lblAuthentication
        '
        resources.ApplyResources(Me.lblAuthentication, "lblAuthentication")
        Me.lblAuthentication.Name = "lblAuthentication"
        '
        'btnOpzioniDLMS
        '
        resources.ApplyResources(Me.btnOpzioniDLMS, "btnOpzioniDLMS")
        Me.btnOpzioniDLMS.Name = "btnOpzioniDLMS"
        '
        'lblReferencing
        '
        resources.ApplyResources(Me.lblReferencing, "lblReferencing")
        Me.lblReferencing.Name = "lblReferencing"
        '
        'lblHdlcPhysicalAddress
        '
        resources.ApplyResources(Me.lblHdlcPhysicalAddress, "lblHdlcPhysicalAddress")
        Me.lblHdlcPhysicalAddress.Name = "lblHdlcPhysicalAddress"
        '
        'lblHdlcLogicalAddress
        '
        resources.ApplyResources(Me.lblHdlcLogicalAddress, "lblHdlcLogicalAddress")
        Me.lblHdlcLogicalAddress.Name = "lblHdlcLogicalAddress"
        '
        'lblHdlcSize
        '
        resources.ApplyResources(Me.lblHdlcSize, "lblHdlcSize")
        Me.lblHdlcSize.Name = "lblHdlcSize"
        '
        'lblHdlcServerAddress
        '
        resources.ApplyResources(Me.lblHdlcServerAddress, "lblHdlcServerAddress")
        Me.lblHdlcServerAddress.Name = "lblHdlcServerAddress"
        '
        'lblClientAddress
        '
        resources.ApplyResources(Me.lblClientAddress, "lblClientAddress")
        Me.lblClientAddress.Name = "lblClientAddress"
        '
        'lblResponseOnSetMode
        '
        resources.ApplyResources(Me.lblResponseOnSetMode, "lblResponseOnSetMode")
        Me.lblResponseOnSetMode.Name = "lblResponseOnSetMode"
        '
        'chkResponseOnSetMode
        '
        resources.ApplyResources(Me.chkResponseOnSetMode, "chkResponseOnSetMode")
        Me.chkResponseOnSetMode.Name = "chkResponseOnSetMode"
        '
        'gbIEC
        '
        Me.gbIEC.Controls.Add(Me.lblReadoutNum1)
        Me.gbIEC.Controls.Add(Me.cmbReadoutNum)
        Me.gbIEC.Controls.Add(Me.ctlSerialParametersIEC)
        Me.gbIEC.Controls.Add(Me.lblSendNullString)
        Me.gbIEC.Controls.Add(Me.chkSendNullString)
        Me.gbIEC.Controls.Add(Me.lblWaitReadout)
        Me.gbIEC.Controls.Add(Me.chkWaitReadout)
        Me.gbIEC.Controls.Add(Me.btnOpzioniIEC)
        Me.gbIEC.Controls.Add(Me.lblModeA)
        Me.gbIEC.Controls.Add(Me.chkModeA)
        Me.gbIEC.Controls.Add(Me.txtPasswordLogin)
        Me.gbIEC.Controls.Add(Me.lblPasswordLogin)
        Me.gbIEC.Controls.Add(Me.txtPasswordW5)
        Me.gbIEC.Controls.Add(Me.lblPasswordW5)
        Me.gbIEC.Controls.Add(Me.txtIndirizzoIEC)
        Me.gbIEC.Controls.Add(Me.lblIndirizzoIEC)
        Me.gbIEC.Controls.Add(Me.lblStartAt300)
        Me.gbIEC.Controls.Add(Me.chkStartAt300)
        Me.gbIEC.Controls.Add(Me.lblReadout)
        Me.gbIEC.Controls.Add(Me.chkReadout)
        resources.ApplyResources(Me.gbIEC, "gbIEC")
        Me.gbIEC.Name = "gbIEC"
        Me.gbIEC.TabStop = False
        '
        'lblReadoutNum1
        '
        resources.ApplyResources(Me.lblReadoutNum1, "lblReadoutNum1")
        Me.lblReadoutNum1.Name = "lblReadoutNum1"
        '
        'cmbReadoutNum
        '
        Me.cmbReadoutNum.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbReadoutNum, "cmbReadoutNum")
        Me.cmbReadoutNum.Items.AddRange(New Object() {resources.GetString("cmbReadoutNum.Items"), resources.GetString("cmbReadoutNum.Items1"), resources.GetString("cmbReadoutNum.Items2"), resources.GetString("cmbReadoutNum.Items3"), resources.GetString("cmbReadoutNum.Items4"), resources.GetString("cmbReadoutNum.Items5"), resources.GetString("cmbReadoutNum.Items6"), resources.GetString("cmbReadoutNum.Items7")})
        Me.cmbReadoutNum.Name = "cmbReadoutNum"
        '
        'lblSendNullString
        '
        resources.ApplyResources(Me.lblSendNullString, "lblSendNullString")
        Me.lblSendNullString.Name = "lblSendNullString"
        '
        'chkSendNullString
        '
        resources.ApplyResources(Me.chkSendNullString, "chkSendNullString")
        Me.chkSendNullString.Name = "chkSendNullString"
        '
        'lblWaitReadout
        '
        resources.ApplyResources(Me.lblWaitReadout, "lblWaitReadout")
        Me.lblWaitReadout.Name = "lblWaitReadout"
        '
        'chkWaitReadout
        '
        resources.ApplyResources(Me.chkWaitReadout, "chkWaitReadout")
        Me.chkWaitReadout.Name = "chkWaitReadout"
        '
        'btnOpzioniIEC
        '
        resources.ApplyResources(Me.btnOpzioniIEC, "btnOpzioniIEC")
        Me.btnOpzioniIEC.Name = "btnOpzioniIEC"
        '
        'lblModeA
        '
        resources.ApplyResources(Me.lblModeA, "lblModeA")
        Me.lblModeA.Name = "lblModeA"
        '
        'chkModeA
        '
        resources.ApplyResources(Me.chkModeA, "chkModeA")
        Me.chkModeA.Name = "chkModeA"
        '
        'lblPasswordLogin
        '
        resources.ApplyResources(Me.lblPasswordLogin, "lblPasswordLogin")
        Me.lblPasswordLogin.Name = "lblPasswordLogin"
        '
        'lblPasswordW5
        '
        resources.ApplyResources(Me.lblPasswordW5, "lblPasswordW5")
        Me.lblPasswordW5.Name = "lblPasswordW5"
        '
        'lblIndirizzoIEC
        '
        resources.ApplyResources(Me.lblIndirizzoIEC, "lblIndirizzoIEC")
        Me.lblIndirizzoIEC.Name = "lblIndirizzoIEC"
        '
        'lblStartAt300
        '
        resources.ApplyResources(Me.lblStartAt300, "lblStartAt300")
        Me.lblStartAt300.Name = "lblStartAt300"
        '
        'lblReadout
        '
        resources.ApplyResources(Me.lblReadout, "lblReadout")
        Me.lblReadout.Name = "lblReadout"
        '
        'gbCommon
        '
        Me.gbCommon.Controls.Add(Me.lblReadout3)
        Me.gbCommon.Controls.Add(Me.chkReadout3)
        Me.gbCommon.Controls.Add(Me.lblReadout2)
        Me.gbCommon.Controls.Add(Me.chkReadout2)
        Me.gbCommon.Controls.Add(Me.cmbMeterType)
        Me.gbCommon.Controls.Add(Me.lblMeterType)
        Me.gbCommon.Controls.Add(Me.lblAttivo)
        Me.gbCommon.Controls.Add(Me.txtNome)
        Me.gbCommon.Controls.Add(Me.lblNome)
        Me.gbCommon.Controls.Add(Me.lblStartWithIEC)
        Me.gbCommon.Controls.Add(Me.lblProtocollo)
        Me.gbCommon.Controls.Add(Me.cmbProtocol)
        Me.gbCommon.Controls.Add(Me.chkStartWithIEC)
        Me.gbCommon.Controls.Add(Me.txtTimeout)
        Me.gbCommon.Controls.Add(Me.lblTimeout)
        Me.gbCommon.Controls.Add(Me.txtWatchTime)
        Me.gbCommon.Controls.Add(Me.lblRefreshTime)
        Me.gbCommon.Controls.Add(Me.txtRefreshTime)
        Me.gbCommon.Controls.Add(Me.lblWatchTime)
        Me.gbCommon.Controls.Add(Me.txtDescrizione)
        Me.gbCommon.Controls.Add(Me.lblDescrizione)
        Me.gbCommon.Controls.Add(Me.chkAttivo)
        resources.ApplyResources(Me.gbCommon, "gbCommon")
        Me.gbCommon.Name = "gbCommon"
        Me.gbCommon.TabStop = False
        '
        'lblReadout3
        '
        resources.ApplyResources(Me.lblReadout3, "lblReadout3")
        Me.lblReadout3.Name = "lblReadout3"
        '
        'chkReadout3
        '
        resources.ApplyResources(Me.chkReadout3, "chkReadout3")
        Me.chkReadout3.Name = "chkReadout3"
        '
        'lblReadout2
        '
        resources.ApplyResources(Me.lblReadout2, "lblReadout2")
        Me.lblReadout2.Name = "lblReadout2"
        '
        'chkReadout2
        '
        resources.ApplyResources(Me.chkReadout2, "chkReadout2")
        Me.chkReadout2.Name = "chkReadout2"
        '
        'lblMeterType
        '
        resources.ApplyResources(Me.lblMeterType, "lblMeterType")
        Me.lblMeterType.Name = "lblMeterType"
        '
        'lblAttivo
        '
        resources.ApplyResources(Me.lblAttivo, "lblAttivo")
        Me.lblAttivo.Name = "lblAttivo"
        '
        'lblNome
        '
        resources.ApplyResources(Me.lblNome, "lblNome")
        Me.lblNome.Name = "lblNome"
        '
        'lblStartWithIEC
        '
        resources.ApplyResources(Me.lblStartWithIEC, "lblStartWithIEC")
        Me.lblStartWithIEC.Name = "lblStartWithIEC"
        '
        'lblProtocollo
        '
        resources.ApplyResources(Me.lblProtocollo, "lblProtocollo")
        Me.lblProtocollo.Name = "lblProtocollo"
        '
        'chkStartWithIEC
        '
        resources.ApplyResources(Me.chkStartWithIEC, "chkStartWithIEC")
        Me.chkStartWithIEC.Name = "chkStartWithIEC"
        '
        'lblTimeout
        '
        resources.ApplyResources(Me.lblTimeout, "lblTimeout")
        Me.lblTimeout.Name = "lblTimeout"
        '
        'lblRefreshTime
        '
        resources.ApplyResources(Me.lblRefreshTime, "lblRefreshTime")
        Me.lblRefreshTime.Name = "lblRefreshTime"
        '
        'lblWatchTime
        '
        resources.ApplyResources(Me.lblWatchTime, "lblWatchTime")
        Me.lblWatchTime.Name = "lblWatchTime"
        '
        'lblDescrizione
        '
        resources.ApplyResources(Me.lblDescrizione, "lblDescrizione")
        Me.lblDescrizione.Name = "lblDescrizione"
        '
        'tc
        '
        resources.ApplyResources(Me.tc, "tc")
        Me.tc.Bevel = True
        Me.tc.Controls.Add(Me.tpProperty)
        Me.tc.Controls.Add(Me.tpProperty2)
        Me.tc.Controls.Add(Me.tpProfile)
        Me.tc.Controls.Add(Me.tpProfileDLMS)
        Me.MyImageList1.SetImageList(Me.tc, CType(resources.GetObject("tc.ImageList"), Boolean))
        Me.tc.Name = "tc"
        Me.tc.SelectedIndex = 0
        Me.tc.TabColorDarker = True
        Me.tc.UseBackColorBehindTabs = True
        '
        'tpProperty
        '
        Me.tpProperty.Controls.Add(Me.lblReadoutNum2)
        Me.tpProperty.Controls.Add(Me.cmbReadout)
        Me.tpProperty.Controls.Add(Me.gbCommon)
        Me.tpProperty.Controls.Add(Me.gbIEC)
        Me.tpProperty.Controls.Add(Me.gbDLMS)
        Me.tpProperty.Controls.Add(Me.btnLeggiListaOggetti)
        Me.tpProperty.Controls.Add(Me.btnReadout)
        Me.tpProperty.Controls.Add(Me.btnShowListaOggetti)
        Me.tpProperty.Controls.Add(Me.btnGenericProfileDLMS)
        Me.tpProperty.Controls.Add(Me.btnLeggiSapAssignment)
        resources.ApplyResources(Me.tpProperty, "tpProperty")
        Me.tpProperty.Name = "tpProperty"
        '
        'lblReadoutNum2
        '
        resources.ApplyResources(Me.lblReadoutNum2, "lblReadoutNum2")
        Me.lblReadoutNum2.Name = "lblReadoutNum2"
        '
        'cmbReadout
        '
        Me.cmbReadout.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbReadout, "cmbReadout")
        Me.cmbReadout.Items.AddRange(New Object() {resources.GetString("cmbReadout.Items"), resources.GetString("cmbReadout.Items1"), resources.GetString("cmbReadout.Items2")})
        Me.cmbReadout.Name = "cmbReadout"
        '
        'tpProperty2
        '
        Me.tpProperty2.Controls.Add(Me.gbClockAutoUpdate)
        Me.tpProperty2.Controls.Add(Me.gbModem)
        resources.ApplyResources(Me.tpProperty2, "tpProperty2")
        Me.tpProperty2.Name = "tpProperty2"
        '
        'tpProfile
        '
        Me.tpProfile.Controls.Add(Me.lblNumeroRigheIEC2)
        Me.tpProfile.Controls.Add(Me.lblNumeroRigheIEC1)
        Me.tpProfile.Controls.Add(Me.txtNumeroRigheIEC)
        Me.tpProfile.Controls.Add(Me.btnDownloadProfileIEC)
        Me.tpProfile.Controls.Add(Me.gbDatiStorici)
        Me.tpProfile.Controls.Add(Me.gbProfile2)
        Me.tpProfile.Controls.Add(Me.gbProfile1)
        Me.tpProfile.Controls.Add(Me.cmbSchedulazione)
        Me.tpProfile.Controls.Add(Me.lblSchedulazione)
        resources.ApplyResources(Me.tpProfile, "tpProfile")
        Me.tpProfile.Name = "tpProfile"
        '
        'lblNumeroRigheIEC2
        '
        resources.ApplyResources(Me.lblNumeroRigheIEC2, "lblNumeroRigheIEC2")
        Me.lblNumeroRigheIEC2.Name = "lblNumeroRigheIEC2"
        '
        'lblNumeroRigheIEC1
        '
        resources.ApplyResources(Me.lblNumeroRigheIEC1, "lblNumeroRigheIEC1")
        Me.lblNumeroRigheIEC1.Name = "lblNumeroRigheIEC1"
        '
        'txtNumeroRigheIEC
        '
        resources.ApplyResources(Me.txtNumeroRigheIEC, "txtNumeroRigheIEC")
        Me.txtNumeroRigheIEC.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.txtNumeroRigheIEC.Name = "txtNumeroRigheIEC"
        Me.txtNumeroRigheIEC.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'btnDownloadProfileIEC
        '
        resources.ApplyResources(Me.btnDownloadProfileIEC, "btnDownloadProfileIEC")
        Me.btnDownloadProfileIEC.Name = "btnDownloadProfileIEC"
        '
        'gbDatiStorici
        '
        resources.ApplyResources(Me.gbDatiStorici, "gbDatiStorici")
        Me.gbDatiStorici.Controls.Add(Me.lblHistoricalDataIECFrom)
        Me.gbDatiStorici.Controls.Add(Me.lblSaveHistoricalDataIEC)
        Me.gbDatiStorici.Controls.Add(Me.dtHistoricalDataIECFrom)
        Me.gbDatiStorici.Controls.Add(Me.chkSaveHistoricalDataIEC)
        Me.gbDatiStorici.Name = "gbDatiStorici"
        Me.gbDatiStorici.TabStop = False
        '
        'lblHistoricalDataIECFrom
        '
        resources.ApplyResources(Me.lblHistoricalDataIECFrom, "lblHistoricalDataIECFrom")
        Me.lblHistoricalDataIECFrom.Name = "lblHistoricalDataIECFrom"
        '
        'lblSaveHistoricalDataIEC
        '
        resources.ApplyResources(Me.lblSaveHistoricalDataIEC, "lblSaveHistoricalDataIEC")
        Me.lblSaveHistoricalDataIEC.Name = "lblSaveHistoricalDataIEC"
        '
        'dtHistoricalDataIECFrom
        '
        Me.dtHistoricalDataIECFrom.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtHistoricalDataIECFrom, "dtHistoricalDataIECFrom")
        Me.dtHistoricalDataIECFrom.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.dtHistoricalDataIECFrom.Name = "dtHistoricalDataIECFrom"
        '
        'chkSaveHistoricalDataIEC
        '
        resources.ApplyResources(Me.chkSaveHistoricalDataIEC, "chkSaveHistoricalDataIEC")
        Me.chkSaveHistoricalDataIEC.Name = "chkSaveHistoricalDataIEC"
        '
        'gbProfile2
        '
        resources.ApplyResources(Me.gbProfile2, "gbProfile2")
        Me.gbProfile2.Controls.Add(Me.lblEnableDownloadProfile2)
        Me.gbProfile2.Controls.Add(Me.lblDownloadProfile2From)
        Me.gbProfile2.Controls.Add(Me.chkEnableDownloadProfile2)
        Me.gbProfile2.Controls.Add(Me.dtDownloadProfile2FromTime)
        Me.gbProfile2.Controls.Add(Me.dtDownloadProfile2FromDate)
        Me.gbProfile2.Name = "gbProfile2"
        Me.gbProfile2.TabStop = False
        '
        'lblEnableDownloadProfile2
        '
        resources.ApplyResources(Me.lblEnableDownloadProfile2, "lblEnableDownloadProfile2")
        Me.lblEnableDownloadProfile2.Name = "lblEnableDownloadProfile2"
        '
        'lblDownloadProfile2From
        '
        resources.ApplyResources(Me.lblDownloadProfile2From, "lblDownloadProfile2From")
        Me.lblDownloadProfile2From.Name = "lblDownloadProfile2From"
        '
        'dtDownloadProfile2FromTime
        '
        resources.ApplyResources(Me.dtDownloadProfile2FromTime, "dtDownloadProfile2FromTime")
        Me.dtDownloadProfile2FromTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtDownloadProfile2FromTime.Name = "dtDownloadProfile2FromTime"
        Me.dtDownloadProfile2FromTime.ShowUpDown = True
        '
        'dtDownloadProfile2FromDate
        '
        Me.dtDownloadProfile2FromDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtDownloadProfile2FromDate, "dtDownloadProfile2FromDate")
        Me.dtDownloadProfile2FromDate.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.dtDownloadProfile2FromDate.Name = "dtDownloadProfile2FromDate"
        '
        'gbProfile1
        '
        resources.ApplyResources(Me.gbProfile1, "gbProfile1")
        Me.gbProfile1.Controls.Add(Me.lblEnableDownloadProfile1)
        Me.gbProfile1.Controls.Add(Me.lblDownloadProfile1From)
        Me.gbProfile1.Controls.Add(Me.chkEnableDownloadProfile1)
        Me.gbProfile1.Controls.Add(Me.dtDownloadProfile1FromTime)
        Me.gbProfile1.Controls.Add(Me.dtDownloadProfile1FromDate)
        Me.gbProfile1.Name = "gbProfile1"
        Me.gbProfile1.TabStop = False
        '
        'lblEnableDownloadProfile1
        '
        resources.ApplyResources(Me.lblEnableDownloadProfile1, "lblEnableDownloadProfile1")
        Me.lblEnableDownloadProfile1.Name = "lblEnableDownloadProfile1"
        '
        'lblDownloadProfile1From
        '
        resources.ApplyResources(Me.lblDownloadProfile1From, "lblDownloadProfile1From")
        Me.lblDownloadProfile1From.Name = "lblDownloadProfile1From"
        '
        'dtDownloadProfile1FromTime
        '
        resources.ApplyResources(Me.dtDownloadProfile1FromTime, "dtDownloadProfile1FromTime")
        Me.dtDownloadProfile1FromTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dtDownloadProfile1FromTime.Name = "dtDownloadProfile1FromTime"
        Me.dtDownloadProfile1FromTime.ShowUpDown = True
        '
        'dtDownloadProfile1FromDate
        '
        Me.dtDownloadProfile1FromDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        resources.ApplyResources(Me.dtDownloadProfile1FromDate, "dtDownloadProfile1FromDate")
        Me.dtDownloadProfile1FromDate.MinDate = New Date(2000, 1, 1, 0, 0, 0, 0)
        Me.dtDownloadProfile1FromDate.Name = "dtDownloadProfile1FromDate"
        '
        'cmbSchedulazione
        '
        Me.cmbSchedulazione.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbSchedulazione, "cmbSchedulazione")
        Me.cmbSchedulazione.Name = "cmbSchedulazione"
        '
        'lblSchedulazione
        '
        resources.ApplyResources(Me.lblSchedulazione, "lblSchedulazione")
        Me.lblSchedulazione.Name = "lblSchedulazione"
        '
        'tpProfileDLMS
        '
        Me.tpProfileDLMS.Controls.Add(Me.lblCreateOnlyProfileVariables)
        Me.tpProfileDLMS.Controls.Add(Me.lblNumeroRighe2)
        Me.tpProfileDLMS.Controls.Add(Me.lblNumeroRighe1)
        Me.tpProfileDLMS.Controls.Add(Me.txtNumeroRighe)
        Me.tpProfileDLMS.Controls.Add(Me.chkCreateOnlyProfileVariables)
        Me.tpProfileDLMS.Controls.Add(Me.cmbSchedulazioneDLMS)
        Me.tpProfileDLMS.Controls.Add(Me.lblSchedulazioneDLMS)
        Me.tpProfileDLMS.Controls.Add(Me.btnDownloadProfileDLMS)
        Me.tpProfileDLMS.Controls.Add(Me.CtlDownloadDlmsProfile0)
        Me.tpProfileDLMS.Controls.Add(Me.CtlDownloadDlmsProfile1)
        Me.tpProfileDLMS.Controls.Add(Me.CtlDownloadDlmsProfile2)
        Me.tpProfileDLMS.Controls.Add(Me.CtlDownloadDlmsProfile3)
        resources.ApplyResources(Me.tpProfileDLMS, "tpProfileDLMS")
        Me.tpProfileDLMS.Name = "tpProfileDLMS"
        '
        'lblCreateOnlyProfileVariables
        '
        resources.ApplyResources(Me.lblCreateOnlyProfileVariables, "lblCreateOnlyProfileVariables")
        Me.lblCreateOnlyProfileVariables.Name = "lblCreateOnlyProfileVariables"
        '
        'lblNumeroRighe2
        '
        resources.ApplyResources(Me.lblNumeroRighe2, "lblNumeroRighe2")
        Me.lblNumeroRighe2.Name = "lblNumeroRighe2"
        '
        'lblNumeroRighe1
        '
        resources.ApplyResources(Me.lblNumeroRighe1, "lblNumeroRighe1")
        Me.lblNumeroRighe1.Name = "lblNumeroRighe1"
        '
        'txtNumeroRighe
        '
        resources.ApplyResources(Me.txtNumeroRighe, "txtNumeroRighe")
        Me.txtNumeroRighe.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.txtNumeroRighe.Name = "txtNumeroRighe"
        Me.txtNumeroRighe.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'chkCreateOnlyProfileVariables
        '
        resources.ApplyResources(Me.chkCreateOnlyProfileVariables, "chkCreateOnlyProfileVariables")
        Me.chkCreateOnlyProfileVariables.Name = "chkCreateOnlyProfileVariables"
        '
        'cmbSchedulazioneDLMS
        '
        Me.cmbSchedulazioneDLMS.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbSchedulazioneDLMS, "cmbSchedulazioneDLMS")
        Me.cmbSchedulazioneDLMS.Name = "cmbSchedulazioneDLMS"
        '
        'lblSchedulazioneDLMS
        '
        resources.ApplyResources(Me.lblSchedulazioneDLMS, "lblSchedulazioneDLMS")
        Me.lblSchedulazioneDLMS.Name = "lblSchedulazioneDLMS"
        '
        'btnDownloadProfileDLMS
        '
        resources.ApplyResources(Me.btnDownloadProfileDLMS, "btnDownloadProfileDLMS")
        Me.btnDownloadProfileDLMS.Name = "btnDownloadProfileDLMS"
        '
        'btnTestDebug
        '
        resources.ApplyResources(Me.btnTestDebug, "btnTestDebug")
        Me.btnTestDebug.Name = "btnTestDebug"
        '
        'ctlSerialParametersDLMS
        '
        resources.ApplyResources(Me.ctlSerialParametersDLMS, "ctlSerialParametersDLMS")
        Me.ctlSerialParametersDLMS.Name = "ctlSerialParametersDLMS"
        '
        'ctlSerialParametersIEC
        '
        resources.ApplyResources(Me.ctlSerialParametersIEC, "ctlSerialParametersIEC")
        Me.ctlSerialParametersIEC.Name = "ctlSerialParametersIEC"
        '
        'CtlDownloadDlmsProfile0
        '
        resources.ApplyResources(Me.CtlDownloadDlmsProfile0, "CtlDownloadDlmsProfile0")
        Me.CtlDownloadDlmsProfile0.Name = "CtlDownloadDlmsProfile0"
        '
        'CtlDownloadDlmsProfile1
        '
        resources.ApplyResources(Me.CtlDownloadDlmsProfile1, "CtlDownloadDlmsProfile1")
        Me.CtlDownloadDlmsProfile1.Name = "CtlDownloadDlmsProfile1"
        '
        'CtlDownloadDlmsProfile2
        '
        resources.ApplyResources(Me.CtlDownloadDlmsProfile2, "CtlDownloadDlmsProfile2")
        Me.CtlDownloadDlmsProfile2.Name = "CtlDownloadDlmsProfile2"
        '
        'CtlDownloadDlmsProfile3
        '
        resources.ApplyResources(Me.CtlDownloadDlmsProfile3, "CtlDownloadDlmsProfile3")
        Me.CtlDownloadDlmsProfile3.Name = "CtlDownloadDlmsProfile3"
        '
        'frmDispositivi
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.tc)
        Me.Controls.Add(Me.btnTestDebug)
        Me.Controls.Add(Me.NavigationBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDispositivi"
        Me.ShowInTaskbar = False
        Me.Tag = "Dispositivi.htm"
        CType(Me.txtHdlcPhysicalAddress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtHdlcLogicalAddress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtClientAddress, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWatchTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRefreshTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtClockDiffMin, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbClockAutoUpdate.ResumeLayout(False)
        CType(Me.txtClockDiffMax, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbModem.ResumeLayout(False)
        Me.gbModem.PerformLayout()
        CType(Me.txtModemMaxTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbDLMS.ResumeLayout(False)
        Me.gbDLMS.PerformLayout()
        Me.gbIEC.ResumeLayout(False)
        Me.gbIEC.PerformLayout()
        Me.gbCommon.ResumeLayout(False)
        Me.gbCommon.PerformLayout()
        Me.tc.ResumeLayout(False)
        Me.tpProperty.ResumeLayout(False)
        Me.tpProperty2.ResumeLayout(False)
        Me.tpProfile.ResumeLayout(False)
        CType(Me.txtNumeroRigheIEC, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbDatiStorici.ResumeLayout(False)
        Me.gbProfile2.ResumeLayout(False)
        Me.gbProfile1.ResumeLayout(False)
        Me.tpProfileDLMS.ResumeLayout(False)
        CType(Me.txtNumeroRighe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
