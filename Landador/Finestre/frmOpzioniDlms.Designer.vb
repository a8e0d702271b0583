Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOpzioniDlms
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOpzioniDlms))
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbMaxRetriesOnLRCError = New Landador.Controlli.ComboBoxEx2()
        Me.chkBit3 = New System.Windows.Forms.CheckBox()
        Me.chkBit4 = New System.Windows.Forms.CheckBox()
        Me.chkBit8 = New System.Windows.Forms.CheckBox()
        Me.chkBit5 = New System.Windows.Forms.CheckBox()
        Me.chkBit12 = New System.Windows.Forms.CheckBox()
        Me.chkBit11 = New System.Windows.Forms.CheckBox()
        Me.chkBit10 = New System.Windows.Forms.CheckBox()
        Me.chkBit9 = New System.Windows.Forms.CheckBox()
        Me.chkBit22 = New System.Windows.Forms.CheckBox()
        Me.chkBit21 = New System.Windows.Forms.CheckBox()
        Me.chkBit20 = New System.Windows.Forms.CheckBox()
        Me.chkBit19 = New System.Windows.Forms.CheckBox()
        Me.chkBit18 = New System.Windows.Forms.CheckBox()
        Me.chkBit15 = New System.Windows.Forms.CheckBox()
        Me.chkBit14 = New System.Windows.Forms.CheckBox()
        Me.chkBit13 = New System.Windows.Forms.CheckBox()
        Me.chkBit23 = New System.Windows.Forms.CheckBox()
        Me.lblMaxPduSize = New System.Windows.Forms.Label()
        Me.txtMaxPduSize = New Landador.Controlli.NumericUpDownEx()
        Me.gbInitiateRequest = New Landador.Controlli.GroupBoxEx()
        Me.txtDelayBetweenMessages = New Landador.Controlli.NumericUpDownEx()
        Me.lblDelayBetweenMessages = New System.Windows.Forms.Label()
        Me.lblMs = New System.Windows.Forms.Label()
        Me.lblSleepAfterSetMode = New System.Windows.Forms.Label()
        Me.txtSleepAfterSetMode = New Landador.Controlli.NumericUpDownEx()
        Me.lblRetries = New System.Windows.Forms.Label()
        Me.lblMaxInfoFieldLengthTransmit = New System.Windows.Forms.Label()
        Me.txtMaxInfoFieldLengthTransmit = New Landador.Controlli.NumericUpDownEx()
        Me.lblMaxInfoFieldLengthReceive = New System.Windows.Forms.Label()
        Me.txtMaxInfoFieldLengthReceive = New Landador.Controlli.NumericUpDownEx()
        Me.cmbSetupVersion = New Landador.Controlli.ComboBoxEx2()
        Me.lblSetupVersion = New System.Windows.Forms.Label()
        Me.gbHDLC = New Landador.Controlli.GroupBoxEx()
        Me.txtWindowSizeReceive = New Landador.Controlli.NumericUpDownEx()
        Me.lblWindowSizeTransmit = New System.Windows.Forms.Label()
        Me.lblWindowSizeReceive = New System.Windows.Forms.Label()
        Me.txtWindowSizeTransmit = New Landador.Controlli.NumericUpDownEx()
        Me.lblUseFrameSize = New System.Windows.Forms.Label()
        Me.chkUseFrameSize = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New Landador.Controlli.GroupBoxEx()
        Me.lblUsaProtocolVersion = New System.Windows.Forms.Label()
        Me.chkUsaProtocolVersion = New System.Windows.Forms.CheckBox()
        Me.lblUtcTimeZone = New System.Windows.Forms.Label()
        Me.chkUtcTimeZone = New System.Windows.Forms.CheckBox()
        Me.cmbServiceClass = New Landador.Controlli.ComboBoxEx2()
        Me.lblServiceClass = New System.Windows.Forms.Label()
        Me.cmbPriority = New Landador.Controlli.ComboBoxEx2()
        Me.lblPriority = New System.Windows.Forms.Label()
        Me.NavigationBar = New Landador.Controlli.NavigationBar()
        Me.tc = New Landador.Controlli.TabControlEx()
        Me.tpSettings = New System.Windows.Forms.TabPage()
        Me.tpSupportedSevice = New System.Windows.Forms.TabPage()
        Me.gbConformace = New Landador.Controlli.GroupBoxEx()
        Me.chkBit17 = New System.Windows.Forms.CheckBox()
        Me.chkBit16 = New System.Windows.Forms.CheckBox()
        Me.chkBit7 = New System.Windows.Forms.CheckBox()
        Me.chkBit6 = New System.Windows.Forms.CheckBox()
        Me.chkBit2 = New System.Windows.Forms.CheckBox()
        Me.chkBit0 = New System.Windows.Forms.CheckBox()
        Me.chkBit1 = New System.Windows.Forms.CheckBox()
        Me.tpConnSicure = New System.Windows.Forms.TabPage()
        Me.chkUseCustomChallenge = New System.Windows.Forms.CheckBox()
        Me.lblChallenge = New System.Windows.Forms.Label()
        Me.txtChallengeByte = New Landador.Controlli.ByteTextBox()
        Me.txtServerSystemTitleString = New Landador.Controlli.RegExTextBox2()
        Me.lblServerSystemTitle = New System.Windows.Forms.Label()
        Me.txtServerSystemTitleByte = New Landador.Controlli.ByteTextBox()
        Me.txtDedicatedKeyString = New Landador.Controlli.RegExTextBox2()
        Me.lblDedicatedKey = New System.Windows.Forms.Label()
        Me.txtDedicatedKeyByte = New Landador.Controlli.ByteTextBox()
        Me.txtAuthenticationKeyString = New Landador.Controlli.RegExTextBox2()
        Me.lblAuthenticationKey = New System.Windows.Forms.Label()
        Me.txtAuthenticationKeyByte = New Landador.Controlli.ByteTextBox()
        Me.txtBlockCipherKeyString = New Landador.Controlli.RegExTextBox2()
        Me.lblBlockCipherKey = New System.Windows.Forms.Label()
        Me.txtBlockCipherKeyByte = New Landador.Controlli.ByteTextBox()
        Me.lblAscii = New System.Windows.Forms.Label()
        Me.lblHex = New System.Windows.Forms.Label()
        Me.txtSystemTitleString = New Landador.Controlli.RegExTextBox2()
        Me.lblSystemTitle = New System.Windows.Forms.Label()
        Me.txtSystemTitleByte = New Landador.Controlli.ByteTextBox()
        Me.cmbSecurity = New Landador.Controlli.ComboBoxEx2()
        Me.lblSecurity = New System.Windows.Forms.Label()
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        CType(Me.txtMaxPduSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbInitiateRequest.SuspendLayout()
        CType(Me.txtDelayBetweenMessages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSleepAfterSetMode, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxInfoFieldLengthTransmit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtMaxInfoFieldLengthReceive, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbHDLC.SuspendLayout()
        CType(Me.txtWindowSizeReceive, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtWindowSizeTransmit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.tc.SuspendLayout()
        Me.tpSettings.SuspendLayout()
        Me.tpSupportedSevice.SuspendLayout()
        Me.gbConformace.SuspendLayout()
        Me.tpConnSicure.SuspendLayout()
        Me.SuspendLayout()
        '
        'TT
        '
        '
        'cmbMaxRetriesOnLRCError
        '
        Me.cmbMaxRetriesOnLRCError.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbMaxRetriesOnLRCError, "cmbMaxRetriesOnLRCError")
        Me.cmbMaxRetriesOnLRCError.Name = "cmbMaxRetriesOnLRCError"
        Me.TT.SetToolTip(Me.cmbMaxRetriesOnLRCError, resources.GetString("cmbMaxRetriesOnLRCError.ToolTip"))
        '
        'chkBit3
        '
        resources.ApplyResources(Me.chkBit3, "chkBit3")
        Me.chkBit3.Name = "chkBit3"
        Me.chkBit3.UseVisualStyleBackColor = True
        '
        'chkBit4
        '
        resources.ApplyResources(Me.chkBit4, "chkBit4")
        Me.chkBit4.Name = "chkBit4"
        Me.chkBit4.UseVisualStyleBackColor = True
        '
        'chkBit8
        '
        resources.ApplyResources(Me.chkBit8, "chkBit8")
        Me.chkBit8.Name = "chkBit8"
        Me.chkBit8.UseVisualStyleBackColor = True
        '
        'chkBit5
        '
        resources.ApplyResources(Me.chkBit5, "chkBit5")
        Me.chkBit5.Name = "chkBit5"
        Me.chkBit5.UseVisualStyleBackColor = True
        '
        'chkBit12
        '
        resources.ApplyResources(Me.chkBit12, "chkBit12")
        Me.chkBit12.Name = "chkBit12"
        Me.chkBit12.UseVisualStyleBackColor = True
        '
        'chkBit11
        '
        resources.ApplyResources(Me.chkBit11, "chkBit11")
        Me.chkBit11.Name = "chkBit11"
        Me.chkBit11.UseVisualStyleBackColor = True
        '
        'chkBit10
        '
        resources.ApplyResources(Me.chkBit10, "chkBit10")
        Me.chkBit10.Name = "chkBit10"
        Me.chkBit10.UseVisualStyleBackColor = True
        '
        'chkBit9
        '
        resources.ApplyResources(Me.chkBit9, "chkBit9")
        Me.chkBit9.Name = "chkBit9"
        Me.chkBit9.UseVisualStyleBackColor = True
        '
        'chkBit22
        '
        resources.ApplyResources(Me.chkBit22, "chkBit22")
        Me.chkBit22.Name = "chkBit22"
        Me.chkBit22.UseVisualStyleBackColor = True
        '
        'chkBit21
        '
        resources.ApplyResources(Me.chkBit21, "chkBit21")
        Me.chkBit21.Name = "chkBit21"
        Me.chkBit21.UseVisualStyleBackColor = True
        '
        'chkBit20
        '
        resources.ApplyResources(Me.chkBit20, "chkBit20")
        Me.chkBit20.Name = "chkBit20"
        Me.chkBit20.UseVisualStyleBackColor = True
        '
        'chkBit19
        '
        resources.ApplyResources(Me.chkBit19, "chkBit19")
        Me.chkBit19.Name = "chkBit19"
        Me.chkBit19.UseVisualStyleBackColor = True
        '
        'chkBit18
        '
        resources.ApplyResources(Me.chkBit18, "chkBit18")
        Me.chkBit18.Name = "chkBit18"
        Me.chkBit18.UseVisualStyleBackColor = True
        '
        'chkBit15
        '
        resources.ApplyResources(Me.chkBit15, "chkBit15")
        Me.chkBit15.Name = "chkBit15"
        Me.chkBit15.UseVisualStyleBackColor = True
        '
        'chkBit14
        '
        resources.ApplyResources(Me.chkBit14, "chkBit14")
        Me.chkBit14.Name = "chkBit14"
        Me.chkBit14.UseVisualStyleBackColor = True
        '
        'chkBit13
        '
        resources.ApplyResources(Me.chkBit13, "chkBit13")
        Me.chkBit13.Name = "chkBit13"
        Me.chkBit13.UseVisualStyleBackColor = True
        '
        'chkBit23
        '
        resources.ApplyResources(Me.chkBit23, "chkBit23")
        Me.chkBit23.Name = "chkBit23"
        Me.chkBit23.UseVisualStyleBackColor = True
        '
        'lblMaxPduSize
        '
        resources.ApplyResources(Me.lblMaxPduSize, "lblMaxPduSize")
        Me.lblMaxPduSize.Name = "lblMaxPduSize"
        '
        'txtMaxPduSize
        '
        resources.ApplyResources(Me.txtMaxPduSize, "txtMaxPduSize")
        Me.txtMaxPduSize.Name = "txtMaxPduSize"
        '
        'gbInitiateRequest
        '
        Me.gbInitiateRequest.Controls.Add(Me.txtDelayBetweenMessages)
        Me.gbInitiateRequest.Controls.Add(Me.lblDelayBetweenMessages)
        Me.gbInitiateRequest.Controls.Add(Me.lblMs)
        Me.gbInitiateRequest.Controls.Add(Me.lblSleepAfterSetMode)
        Me.gbInitiateRequest.Controls.Add(Me.txtSleepAfterSetMode)
        Me.gbInitiateRequest.Controls.Add(Me.cmbMaxRetriesOnLRCError)
        Me.gbInitiateRequest.Controls.Add(Me.lblRetries)
        resources.ApplyResources(Me.gbInitiateRequest, "gbInitiateRequest")
        Me.gbInitiateRequest.Name = "gbInitiateRequest"
        Me.gbInitiateRequest.TabStop = False
        '
        'txtDelayBetweenMessages
        '
        resources.ApplyResources(Me.txtDelayBetweenMessages, "txtDelayBetweenMessages")
        Me.txtDelayBetweenMessages.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.txtDelayBetweenMessages.Name = "txtDelayBetweenMessages"
        '
        'lblDelayBetweenMessages
        '
        resources.ApplyResources(Me.lblDelayBetweenMessages, "lblDelayBetweenMessages")
        Me.lblDelayBetweenMessages.Name = "lblDelayBetweenMessages"
        '
        'lblMs
        '
        resources.ApplyResources(Me.lblMs, "lblMs")
        Me.lblMs.Name = "lblMs"
        '
        'lblSleepAfterSetMode
        '
        resources.ApplyResources(Me.lblSleepAfterSetMode, "lblSleepAfterSetMode")
        Me.lblSleepAfterSetMode.Name = "lblSleepAfterSetMode"
        '
        'txtSleepAfterSetMode
        '
        resources.ApplyResources(Me.txtSleepAfterSetMode, "txtSleepAfterSetMode")
        Me.txtSleepAfterSetMode.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.txtSleepAfterSetMode.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.txtSleepAfterSetMode.Name = "txtSleepAfterSetMode"
        Me.txtSleepAfterSetMode.Value = New Decimal(New Integer() {300, 0, 0, 0})
        '
        'lblRetries
        '
        resources.ApplyResources(Me.lblRetries, "lblRetries")
        Me.lblRetries.Name = "lblRetries"
        '
        'lblMaxInfoFieldLengthTransmit
        '
        resources.ApplyResources(Me.lblMaxInfoFieldLengthTransmit, "lblMaxInfoFieldLengthTransmit")
        Me.lblMaxInfoFieldLengthTransmit.Name = "lblMaxInfoFieldLengthTransmit"
        '
        'txtMaxInfoFieldLengthTransmit
        '
        resources.ApplyResources(Me.txtMaxInfoFieldLengthTransmit, "txtMaxInfoFieldLengthTransmit")
        Me.txtMaxInfoFieldLengthTransmit.Name = "txtMaxInfoFieldLengthTransmit"
        '
        'lblMaxInfoFieldLengthReceive
        '
        resources.ApplyResources(Me.lblMaxInfoFieldLengthReceive, "lblMaxInfoFieldLengthReceive")
        Me.lblMaxInfoFieldLengthReceive.Name = "lblMaxInfoFieldLengthReceive"
        '
        'txtMaxInfoFieldLengthReceive
        '
        resources.ApplyResources(Me.txtMaxInfoFieldLengthReceive, "txtMaxInfoFieldLengthReceive")
        Me.txtMaxInfoFieldLengthReceive.Name = "txtMaxInfoFieldLengthReceive"
        '
        'cmbSetupVersion
        '
        Me.cmbSetupVersion.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbSetupVersion, "cmbSetupVersion")
        Me.cmbSetupVersion.Name = "cmbSetupVersion"
        '
        'lblSetupVersion
        '
        resources.ApplyResources(Me.lblSetupVersion, "lblSetupVersion")
        Me.lblSetupVersion.Name = "lblSetupVersion"
        '
        'gbHDLC
        '
        Me.gbHDLC.Controls.Add(Me.txtWindowSizeReceive)
        Me.gbHDLC.Controls.Add(Me.lblWindowSizeTransmit)
        Me.gbHDLC.Controls.Add(Me.lblWindowSizeReceive)
        Me.gbHDLC.Controls.Add(Me.txtWindowSizeTransmit)
        Me.gbHDLC.Controls.Add(Me.lblUseFrameSize)
        Me.gbHDLC.Controls.Add(Me.chkUseFrameSize)
        Me.gbHDLC.Controls.Add(Me.cmbSetupVersion)
        Me.gbHDLC.Controls.Add(Me.lblSetupVersion)
        Me.gbHDLC.Controls.Add(Me.txtMaxInfoFieldLengthReceive)
        Me.gbHDLC.Controls.Add(Me.lblMaxInfoFieldLengthTransmit)
        Me.gbHDLC.Controls.Add(Me.lblMaxInfoFieldLengthReceive)
        Me.gbHDLC.Controls.Add(Me.txtMaxInfoFieldLengthTransmit)
        resources.ApplyResources(Me.gbHDLC, "gbHDLC")
        Me.gbHDLC.Name = "gbHDLC"
        Me.gbHDLC.TabStop = False
        '
        'txtWindowSizeReceive
        '
        resources.ApplyResources(Me.txtWindowSizeReceive, "txtWindowSizeReceive")
        Me.txtWindowSizeReceive.Name = "txtWindowSizeReceive"
        '
        'lblWindowSizeTransmit
        '
        resources.ApplyResources(Me.lblWindowSizeTransmit, "lblWindowSizeTransmit")
        Me.lblWindowSizeTransmit.Name = "lblWindowSizeTransmit"
        '
        'lblWindowSizeReceive
        '
        resources.ApplyResources(Me.lblWindowSizeReceive, "lblWindowSizeReceive")
        Me.lblWindowSizeReceive.Name = "lblWindowSizeReceive"
        '
        'txtWindowSizeTransmit
        '
        resources.ApplyResources(Me.txtWindowSizeTransmit, "txtWindowSizeTransmit")
        Me.txtWindowSizeTransmit.Name = "txtWindowSizeTransmit"
        '
        'lblUseFrameSize
        '
        resources.ApplyResources(Me.lblUseFrameSize, "lblUseFrameSize")
        Me.lblUseFrameSize.Name = "lblUseFrameSize"
        '
        'chkUseFrameSize
        '
        resources.ApplyResources(Me.chkUseFrameSize, "chkUseFrameSize")
        Me.chkUseFrameSize.Name = "chkUseFrameSize"
        Me.chkUseFrameSize.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.lblUsaProtocolVersion)
        Me.GroupBox1.Controls.Add(Me.chkUsaProtocolVersion)
        Me.GroupBox1.Controls.Add(Me.lblUtcTimeZone)
        Me.GroupBox1.Controls.Add(Me.chkUtcTimeZone)
        Me.GroupBox1.Controls.Add(Me.cmbServiceClass)
        Me.GroupBox1.Controls.Add(Me.lblServiceClass)
        Me.GroupBox1.Controls.Add(Me.cmbPriority)
        Me.GroupBox1.Controls.Add(Me.lblPriority)
        Me.GroupBox1.Controls.Add(Me.txtMaxPduSize)
        Me.GroupBox1.Controls.Add(Me.lblMaxPduSize)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'lblUsaProtocolVersion
        '
        resources.ApplyResources(Me.lblUsaProtocolVersion, "lblUsaProtocolVersion")
        Me.lblUsaProtocolVersion.Name = "lblUsaProtocolVersion"
        '
        'chkUsaProtocolVersion
        '
        resources.ApplyResources(Me.chkUsaProtocolVersion, "chkUsaProtocolVersion")
        Me.chkUsaProtocolVersion.Name = "chkUsaProtocolVersion"
        Me.chkUsaProtocolVersion.UseVisualStyleBackColor = True
        '
        'lblUtcTimeZone
        '
        resources.ApplyResources(Me.lblUtcTimeZone, "lblUtcTimeZone")
        Me.lblUtcTimeZone.Name = "lblUtcTimeZone"
        '
        'chkUtcTimeZone
        '
        resources.ApplyResources(Me.chkUtcTimeZone, "chkUtcTimeZone")
        Me.chkUtcTimeZone.Name = "chkUtcTimeZone"
        Me.chkUtcTimeZone.UseVisualStyleBackColor = True
        '
        'cmbServiceClass
        '
        Me.cmbServiceClass.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbServiceClass, "cmbServiceClass")
        Me.cmbServiceClass.Name = "cmbServiceClass"
        '
        'lblServiceClass
        '
        resources.ApplyResources(Me.lblServiceClass, "lblServiceClass")
        Me.lblServiceClass.Name = "lblServiceClass"
        '
        'cmbPriority
        '
        Me.cmbPriority.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbPriority, "cmbPriority")
        Me.cmbPriority.Name = "cmbPriority"
        '
        'lblPriority
        '
        resources.ApplyResources(Me.lblPriority, "lblPriority")
        Me.lblPriority.Name = "lblPriority"
        '
        'NavigationBar
        '
        resources.ApplyResources(Me.NavigationBar, "NavigationBar")
        Me.NavigationBar.Name = "NavigationBar"
        Me.NavigationBar.NavigationBarVisible = False
        '
        'tc
        '
        resources.ApplyResources(Me.tc, "tc")
        Me.tc.Bevel = True
        Me.tc.Controls.Add(Me.tpSettings)
        Me.tc.Controls.Add(Me.tpSupportedSevice)
        Me.tc.Controls.Add(Me.tpConnSicure)
        Me.MyImageList1.SetImageList(Me.tc, CType(resources.GetObject("tc.ImageList"), Boolean))
        Me.tc.Name = "tc"
        Me.tc.SelectedIndex = 0
        Me.tc.TabColorDarker = True
        Me.tc.UseBackColorBehindTabs = True
        '
        'tpSettings
        '
        Me.tpSettings.Controls.Add(Me.gbHDLC)
        Me.tpSettings.Controls.Add(Me.GroupBox1)
        Me.tpSettings.Controls.Add(Me.gbInitiateRequest)
        resources.ApplyResources(Me.tpSettings, "tpSettings")
        Me.tpSettings.Name = "tpSettings"
        '
        'tpSupportedSevice
        '
        Me.tpSupportedSevice.Controls.Add(Me.gbConformace)
        resources.ApplyResources(Me.tpSupportedSevice, "tpSupportedSevice")
        Me.tpSupportedSevice.Name = "tpSupportedSevice"
        '
        'gbConformace
        '
        resources.ApplyResources(Me.gbConformace, "gbConformace")
        Me.gbConformace.Controls.Add(Me.chkBit17)
        Me.gbConformace.Controls.Add(Me.chkBit16)
        Me.gbConformace.Controls.Add(Me.chkBit7)
        Me.gbConformace.Controls.Add(Me.chkBit6)
        Me.gbConformace.Controls.Add(Me.chkBit2)
        Me.gbConformace.Controls.Add(Me.chkBit0)
        Me.gbConformace.Controls.Add(Me.chkBit1)
        Me.gbConformace.Controls.Add(Me.chkBit3)
        Me.gbConformace.Controls.Add(Me.chkBit19)
        Me.gbConformace.Controls.Add(Me.chkBit23)
        Me.gbConformace.Controls.Add(Me.chkBit10)
        Me.gbConformace.Controls.Add(Me.chkBit4)
        Me.gbConformace.Controls.Add(Me.chkBit9)
        Me.gbConformace.Controls.Add(Me.chkBit13)
        Me.gbConformace.Controls.Add(Me.chkBit18)
        Me.gbConformace.Controls.Add(Me.chkBit22)
        Me.gbConformace.Controls.Add(Me.chkBit20)
        Me.gbConformace.Controls.Add(Me.chkBit14)
        Me.gbConformace.Controls.Add(Me.chkBit11)
        Me.gbConformace.Controls.Add(Me.chkBit5)
        Me.gbConformace.Controls.Add(Me.chkBit8)
        Me.gbConformace.Controls.Add(Me.chkBit12)
        Me.gbConformace.Controls.Add(Me.chkBit15)
        Me.gbConformace.Controls.Add(Me.chkBit21)
        Me.gbConformace.Name = "gbConformace"
        Me.gbConformace.TabStop = False
        '
        'chkBit17
        '
        resources.ApplyResources(Me.chkBit17, "chkBit17")
        Me.chkBit17.Name = "chkBit17"
        Me.chkBit17.UseVisualStyleBackColor = True
        '
        'chkBit16
        '
        resources.ApplyResources(Me.chkBit16, "chkBit16")
        Me.chkBit16.Name = "chkBit16"
        Me.chkBit16.UseVisualStyleBackColor = True
        '
        'chkBit7
        '
        resources.ApplyResources(Me.chkBit7, "chkBit7")
        Me.chkBit7.Name = "chkBit7"
        Me.chkBit7.UseVisualStyleBackColor = True
        '
        'chkBit6
        '
        resources.ApplyResources(Me.chkBit6, "chkBit6")
        Me.chkBit6.Name = "chkBit6"
        Me.chkBit6.UseVisualStyleBackColor = True
        '
        'chkBit2
        '
        resources.ApplyResources(Me.chkBit2, "chkBit2")
        Me.chkBit2.Name = "chkBit2"
        Me.chkBit2.UseVisualStyleBackColor = True
        '
        'chkBit0
        '
        resources.ApplyResources(Me.chkBit0, "chkBit0")
        Me.chkBit0.Name = "chkBit0"
        Me.chkBit0.UseVisualStyleBackColor = True
        '
        'chkBit1
        '
        resources.ApplyResources(Me.chkBit1, "chkBit1")
        Me.chkBit1.Name = "chkBit1"
        Me.chkBit1.UseVisualStyleBackColor = True
        '
        'tpConnSicure
        '
        Me.tpConnSicure.Controls.Add(Me.chkUseCustomChallenge)
        Me.tpConnSicure.Controls.Add(Me.lblChallenge)
        Me.tpConnSicure.Controls.Add(Me.txtChallengeByte)
        Me.tpConnSicure.Controls.Add(Me.txtServerSystemTitleString)
        Me.tpConnSicure.Controls.Add(Me.lblServerSystemTitle)
        Me.tpConnSicure.Controls.Add(Me.txtServerSystemTitleByte)
        Me.tpConnSicure.Controls.Add(Me.txtDedicatedKeyString)
        Me.tpConnSicure.Controls.Add(Me.lblDedicatedKey)
        Me.tpConnSicure.Controls.Add(Me.txtDedicatedKeyByte)
        Me.tpConnSicure.Controls.Add(Me.txtAuthenticationKeyString)
        Me.tpConnSicure.Controls.Add(Me.lblAuthenticationKey)
        Me.tpConnSicure.Controls.Add(Me.txtAuthenticationKeyByte)
        Me.tpConnSicure.Controls.Add(Me.txtBlockCipherKeyString)
        Me.tpConnSicure.Controls.Add(Me.lblBlockCipherKey)
        Me.tpConnSicure.Controls.Add(Me.txtBlockCipherKeyByte)
        Me.tpConnSicure.Controls.Add(Me.lblAscii)
        Me.tpConnSicure.Controls.Add(Me.lblHex)
        Me.tpConnSicure.Controls.Add(Me.txtSystemTitleString)
        Me.tpConnSicure.Controls.Add(Me.lblSystemTitle)
        Me.tpConnSicure.Controls.Add(Me.txtSystemTitleByte)
        Me.tpConnSicure.Controls.Add(Me.cmbSecurity)
        Me.tpConnSicure.Controls.Add(Me.lblSecurity)
        resources.ApplyResources(Me.tpConnSicure, "tpConnSicure")
        Me.tpConnSicure.Name = "tpConnSicure"
        '
        'chkUseCustomChallenge
        '
        resources.ApplyResources(Me.chkUseCustomChallenge, "chkUseCustomChallenge")
        Me.chkUseCustomChallenge.Name = "chkUseCustomChallenge"
        Me.chkUseCustomChallenge.UseVisualStyleBackColor = True
        '
        'lblChallenge
        '
        resources.ApplyResources(Me.lblChallenge, "lblChallenge")
        Me.lblChallenge.Name = "lblChallenge"
        '
        'txtChallengeByte
        '
        Me.txtChallengeByte.AddSeparator = True
        Me.txtChallengeByte.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtChallengeByte.ByteValue = New Byte(-1) {}
        resources.ApplyResources(Me.txtChallengeByte, "txtChallengeByte")
        Me.txtChallengeByte.Name = "txtChallengeByte"
        '
        'txtServerSystemTitleString
        '
        Me.txtServerSystemTitleString.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtServerSystemTitleString, "txtServerSystemTitleString")
        Me.txtServerSystemTitleString.Name = "txtServerSystemTitleString"
        Me.txtServerSystemTitleString.Pattern = "^(.{0,32})$"
        '
        'lblServerSystemTitle
        '
        resources.ApplyResources(Me.lblServerSystemTitle, "lblServerSystemTitle")
        Me.lblServerSystemTitle.Name = "lblServerSystemTitle"
        '
        'txtServerSystemTitleByte
        '
        Me.txtServerSystemTitleByte.AddSeparator = True
        Me.txtServerSystemTitleByte.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtServerSystemTitleByte.ByteValue = New Byte(-1) {}
        resources.ApplyResources(Me.txtServerSystemTitleByte, "txtServerSystemTitleByte")
        Me.txtServerSystemTitleByte.Name = "txtServerSystemTitleByte"
        '
        'txtDedicatedKeyString
        '
        Me.txtDedicatedKeyString.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtDedicatedKeyString, "txtDedicatedKeyString")
        Me.txtDedicatedKeyString.Name = "txtDedicatedKeyString"
        Me.txtDedicatedKeyString.Pattern = "^(.{0,32})$"
        '
        'lblDedicatedKey
        '
        resources.ApplyResources(Me.lblDedicatedKey, "lblDedicatedKey")
        Me.lblDedicatedKey.Name = "lblDedicatedKey"
        '
        'txtDedicatedKeyByte
        '
        Me.txtDedicatedKeyByte.AddSeparator = True
        Me.txtDedicatedKeyByte.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDedicatedKeyByte.ByteValue = New Byte(-1) {}
        resources.ApplyResources(Me.txtDedicatedKeyByte, "txtDedicatedKeyByte")
        Me.txtDedicatedKeyByte.Name = "txtDedicatedKeyByte"
        '
        'txtAuthenticationKeyString
        '
        Me.txtAuthenticationKeyString.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtAuthenticationKeyString, "txtAuthenticationKeyString")
        Me.txtAuthenticationKeyString.Name = "txtAuthenticationKeyString"
        Me.txtAuthenticationKeyString.Pattern = "^(.{0,32})$"
        '
        'lblAuthenticationKey
        '
        resources.ApplyResources(Me.lblAuthenticationKey, "lblAuthenticationKey")
        Me.lblAuthenticationKey.Name = "lblAuthenticationKey"
        '
        'txtAuthenticationKeyByte
        '
        Me.txtAuthenticationKeyByte.AddSeparator = True
        Me.txtAuthenticationKeyByte.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAuthenticationKeyByte.ByteValue = New Byte(-1) {}
        resources.ApplyResources(Me.txtAuthenticationKeyByte, "txtAuthenticationKeyByte")
        Me.txtAuthenticationKeyByte.Name = "txtAuthenticationKeyByte"
        '
        'txtBlockCipherKeyString
        '
        Me.txtBlockCipherKeyString.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtBlockCipherKeyString, "txtBlockCipherKeyString")
        Me.txtBlockCipherKeyString.Name = "txtBlockCipherKeyString"
        Me.txtBlockCipherKeyString.Pattern = "^(.{0,32})$"
        '
        'lblBlockCipherKey
        '
        resources.ApplyResources(Me.lblBlockCipherKey, "lblBlockCipherKey")
        Me.lblBlockCipherKey.Name = "lblBlockCipherKey"
        '
        'txtBlockCipherKeyByte
        '
        Me.txtBlockCipherKeyByte.AddSeparator = True
        Me.txtBlockCipherKeyByte.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtBlockCipherKeyByte.ByteValue = New Byte(-1) {}
        resources.ApplyResources(Me.txtBlockCipherKeyByte, "txtBlockCipherKeyByte")
        Me.txtBlockCipherKeyByte.Name = "txtBlockCipherKeyByte"
        '
        'lblAscii
        '
        resources.ApplyResources(Me.lblAscii, "lblAscii")
        Me.lblAscii.Name = "lblAscii"
        '
        'lblHex
        '
        resources.ApplyResources(Me.lblHex, "lblHex")
        Me.lblHex.Name = "lblHex"
        '
        'txtSystemTitleString
        '
        Me.txtSystemTitleString.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtSystemTitleString, "txtSystemTitleString")
        Me.txtSystemTitleString.Name = "txtSystemTitleString"
        Me.txtSystemTitleString.Pattern = "^(.{0,32})$"
        '
        'lblSystemTitle
        '
        resources.ApplyResources(Me.lblSystemTitle, "lblSystemTitle")
        Me.lblSystemTitle.Name = "lblSystemTitle"
        '
        'txtSystemTitleByte
        '
        Me.txtSystemTitleByte.AddSeparator = True
        Me.txtSystemTitleByte.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSystemTitleByte.ByteValue = New Byte(-1) {}
        resources.ApplyResources(Me.txtSystemTitleByte, "txtSystemTitleByte")
        Me.txtSystemTitleByte.Name = "txtSystemTitleByte"
        '
        'cmbSecurity
        '
        Me.cmbSecurity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbSecurity, "cmbSecurity")
        Me.cmbSecurity.Name = "cmbSecurity"
        '
        'lblSecurity
        '
        resources.ApplyResources(Me.lblSecurity, "lblSecurity")
        Me.lblSecurity.Name = "lblSecurity"
        '
        'MyImageList1
        '
        '
        'frmOpzioniDlms
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tc)
        Me.Controls.Add(Me.NavigationBar)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOpzioniDlms"
        Me.ShowInTaskbar = False
        Me.Tag = "Dispositivi.htm"
        CType(Me.txtMaxPduSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbInitiateRequest.ResumeLayout(False)
        CType(Me.txtDelayBetweenMessages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSleepAfterSetMode, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxInfoFieldLengthTransmit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtMaxInfoFieldLengthReceive, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbHDLC.ResumeLayout(False)
        CType(Me.txtWindowSizeReceive, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtWindowSizeTransmit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.tc.ResumeLayout(False)
        Me.tpSettings.ResumeLayout(False)
        Me.tpSupportedSevice.ResumeLayout(False)
        Me.gbConformace.ResumeLayout(False)
        Me.tpConnSicure.ResumeLayout(False)
        Me.tpConnSicure.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents chkBit3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit8 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit12 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit11 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit10 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit22 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit21 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit20 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit19 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit18 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit15 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit14 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit13 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit23 As System.Windows.Forms.CheckBox
    Friend WithEvents lblMaxPduSize As System.Windows.Forms.Label
    Friend WithEvents txtMaxPduSize As Landador.Controlli.NumericUpDownEx
    Friend WithEvents gbInitiateRequest As Landador.Controlli.GroupBoxEx
    Friend WithEvents cmbMaxRetriesOnLRCError As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblRetries As System.Windows.Forms.Label
    Friend WithEvents lblSleepAfterSetMode As System.Windows.Forms.Label
    Friend WithEvents txtSleepAfterSetMode As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblMaxInfoFieldLengthTransmit As System.Windows.Forms.Label
    Friend WithEvents txtMaxInfoFieldLengthTransmit As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblMaxInfoFieldLengthReceive As System.Windows.Forms.Label
    Friend WithEvents txtMaxInfoFieldLengthReceive As Landador.Controlli.NumericUpDownEx
    Friend WithEvents cmbSetupVersion As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblSetupVersion As System.Windows.Forms.Label
    Friend WithEvents lblMs As System.Windows.Forms.Label
    Friend WithEvents NavigationBar As Landador.Controlli.NavigationBar
    Friend WithEvents txtDelayBetweenMessages As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblDelayBetweenMessages As System.Windows.Forms.Label
    Friend WithEvents gbHDLC As Landador.Controlli.GroupBoxEx
    Friend WithEvents GroupBox1 As Landador.Controlli.GroupBoxEx
    Friend WithEvents tc As Landador.Controlli.TabControlEx
    Friend WithEvents tpSettings As System.Windows.Forms.TabPage
    Friend WithEvents tpSupportedSevice As System.Windows.Forms.TabPage
    Friend WithEvents tpConnSicure As System.Windows.Forms.TabPage
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
    Friend WithEvents lblUseFrameSize As System.Windows.Forms.Label
    Friend WithEvents chkUseFrameSize As System.Windows.Forms.CheckBox
    Friend WithEvents txtWindowSizeReceive As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblWindowSizeTransmit As System.Windows.Forms.Label
    Friend WithEvents lblWindowSizeReceive As System.Windows.Forms.Label
    Friend WithEvents txtWindowSizeTransmit As Landador.Controlli.NumericUpDownEx
    Friend WithEvents gbConformace As Landador.Controlli.GroupBoxEx
    Friend WithEvents cmbSecurity As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblSecurity As System.Windows.Forms.Label
    Friend WithEvents txtSystemTitleByte As Landador.Controlli.ByteTextBox
    Friend WithEvents lblSystemTitle As System.Windows.Forms.Label
    Friend WithEvents txtSystemTitleString As Landador.Controlli.RegExTextBox2
    Friend WithEvents txtDedicatedKeyString As Landador.Controlli.RegExTextBox2
    Friend WithEvents lblDedicatedKey As System.Windows.Forms.Label
    Friend WithEvents txtDedicatedKeyByte As Landador.Controlli.ByteTextBox
    Friend WithEvents txtAuthenticationKeyString As Landador.Controlli.RegExTextBox2
    Friend WithEvents lblAuthenticationKey As System.Windows.Forms.Label
    Friend WithEvents txtAuthenticationKeyByte As Landador.Controlli.ByteTextBox
    Friend WithEvents txtBlockCipherKeyString As Landador.Controlli.RegExTextBox2
    Friend WithEvents lblBlockCipherKey As System.Windows.Forms.Label
    Friend WithEvents txtBlockCipherKeyByte As Landador.Controlli.ByteTextBox
    Friend WithEvents lblAscii As System.Windows.Forms.Label
    Friend WithEvents lblHex As System.Windows.Forms.Label
    Friend WithEvents txtServerSystemTitleString As Landador.Controlli.RegExTextBox2
    Friend WithEvents lblServerSystemTitle As System.Windows.Forms.Label
    Friend WithEvents txtServerSystemTitleByte As Landador.Controlli.ByteTextBox
    Friend WithEvents chkUseCustomChallenge As System.Windows.Forms.CheckBox
    Friend WithEvents lblChallenge As System.Windows.Forms.Label
    Friend WithEvents txtChallengeByte As Landador.Controlli.ByteTextBox
    Friend WithEvents chkBit1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit0 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit17 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit16 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkBit6 As System.Windows.Forms.CheckBox
    Friend WithEvents cmbServiceClass As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblServiceClass As System.Windows.Forms.Label
    Friend WithEvents cmbPriority As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblPriority As System.Windows.Forms.Label
    Friend WithEvents lblUtcTimeZone As System.Windows.Forms.Label
    Friend WithEvents chkUtcTimeZone As System.Windows.Forms.CheckBox
    Friend WithEvents lblUsaProtocolVersion As System.Windows.Forms.Label
    Friend WithEvents chkUsaProtocolVersion As System.Windows.Forms.CheckBox
End Class
End Namespace
