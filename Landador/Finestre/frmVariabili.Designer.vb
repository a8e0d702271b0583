Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmVariabili
      Inherits System.Windows.Forms.Form

      'Form overrides dispose to clean up the component list.
      <System.Diagnostics.DebuggerNonUserCode()> _
      Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                  If Not (components Is Nothing) Then
                        components.Dispose()
                  End If
            End If
            MyBase.Dispose(disposing)
      End Sub

      'Required by the Windows Form Designer
      Private components As System.ComponentModel.IContainer

      Friend WithEvents lblNome As System.Windows.Forms.Label
      Friend WithEvents txtNome As Landador.Controlli.RegExTextBox2
      Friend WithEvents txtDescrizione As System.Windows.Forms.TextBox
      Friend WithEvents lblDescrizione As System.Windows.Forms.Label
      Friend WithEvents lblIndirizzo As System.Windows.Forms.Label
      Friend WithEvents chkAttivo As System.Windows.Forms.CheckBox
      Friend WithEvents cmbDlmsTipoDati As Controlli.ComboBoxEx2
      Friend WithEvents lblTipoDatoRow As System.Windows.Forms.Label
      Friend WithEvents TT As System.Windows.Forms.ToolTip
      Friend WithEvents lblAttivo As System.Windows.Forms.Label
      Friend WithEvents btnDuplica As Controlli.ButtonEx2
      Friend WithEvents tc As Landador.Controlli.TabControlEx
      Friend WithEvents tpProperty As System.Windows.Forms.TabPage
      Friend WithEvents tpScaling As System.Windows.Forms.TabPage
      Friend WithEvents txtScaledLow As Landador.Controlli.RegExTextBox2
      Friend WithEvents lblScaled As System.Windows.Forms.Label
      Friend WithEvents txtScaledHigh As Landador.Controlli.RegExTextBox2
      Friend WithEvents txtRowLow As Landador.Controlli.RegExTextBox2
      Friend WithEvents lblLow As System.Windows.Forms.Label
      Friend WithEvents lblRow As System.Windows.Forms.Label
      Friend WithEvents lblDataType As System.Windows.Forms.Label
      Friend WithEvents lblScaledDataType As System.Windows.Forms.Label
      Friend WithEvents txtRowHigh As Landador.Controlli.RegExTextBox2
      Friend WithEvents lblHigh As System.Windows.Forms.Label
      Friend WithEvents chkScalingEnabled As System.Windows.Forms.CheckBox
      Friend WithEvents txtIndirizzo As Landador.Controlli.RegExTextBox2
      Friend WithEvents gbLogicalName As Landador.Controlli.GroupBoxEx
      Friend WithEvents txtLogicalNameHex5 As Landador.Controlli.NumericUpDownEx
      Friend WithEvents txtLogicalNameHex4 As Landador.Controlli.NumericUpDownEx
      Friend WithEvents txtLogicalNameHex3 As Landador.Controlli.NumericUpDownEx
      Friend WithEvents txtLogicalNameHex2 As Landador.Controlli.NumericUpDownEx
      Friend WithEvents txtLogicalNameHex1 As Landador.Controlli.NumericUpDownEx
      Friend WithEvents txtLogicalNameHex0 As Landador.Controlli.NumericUpDownEx
      Friend WithEvents lblF As System.Windows.Forms.Label
      Friend WithEvents lblE As System.Windows.Forms.Label
      Friend WithEvents lblD As System.Windows.Forms.Label
      Friend WithEvents lblC As System.Windows.Forms.Label
      Friend WithEvents lblB As System.Windows.Forms.Label
      Friend WithEvents lblA As System.Windows.Forms.Label
      Friend WithEvents txtLogicalNameDec5 As Landador.Controlli.NumericUpDownEx
      Friend WithEvents txtLogicalNameDec4 As Landador.Controlli.NumericUpDownEx
      Friend WithEvents txtLogicalNameDec3 As Landador.Controlli.NumericUpDownEx
      Friend WithEvents txtLogicalNameDec2 As Landador.Controlli.NumericUpDownEx
      Friend WithEvents txtLogicalNameDec1 As Landador.Controlli.NumericUpDownEx
      Friend WithEvents txtLogicalNameDec0 As Landador.Controlli.NumericUpDownEx
      Friend WithEvents lblDec As System.Windows.Forms.Label
      Friend WithEvents lblLogicalName As System.Windows.Forms.Label
      Friend WithEvents lblHex As System.Windows.Forms.Label
      Friend WithEvents gbShortName As Landador.Controlli.GroupBoxEx
      Friend WithEvents lblHexShort As System.Windows.Forms.Label
      Friend WithEvents txtShortNameHex As Landador.Controlli.NumericUpDownEx
      Friend WithEvents txtShortNameDec As Landador.Controlli.NumericUpDownEx
      Friend WithEvents lblDecShort As System.Windows.Forms.Label
      Friend WithEvents lblBaseShortName As System.Windows.Forms.Label
      Friend WithEvents lblClassID As System.Windows.Forms.Label
      Friend WithEvents cmbClassID As Landador.Controlli.ComboBoxEx2
      Friend WithEvents lblTipoDatoVar As System.Windows.Forms.Label
      Friend WithEvents cmbVarDataType As Landador.Controlli.ComboBoxEx2
      Friend WithEvents lblTipoDato As System.Windows.Forms.Label
      Friend WithEvents cmbTipoDati As Landador.Controlli.ComboBoxEx2
      Friend WithEvents pnlDLMS As System.Windows.Forms.Panel
      Friend WithEvents pnlIEC As System.Windows.Forms.Panel
      Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
      Friend WithEvents lblAttributeID As System.Windows.Forms.Label
      Friend WithEvents cmbAttributeID As Landador.Controlli.ComboBoxEx2
      Friend WithEvents lblHasTimestamp As System.Windows.Forms.Label
      Friend WithEvents chkHasTimestamp As System.Windows.Forms.CheckBox
      Friend WithEvents NavigationBar As Landador.Controlli.NavigationBar

      <System.Diagnostics.DebuggerStepThrough()> _
      Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmVariabili))
      Me.TT = New System.Windows.Forms.ToolTip(Me.components)
      Me.chkHasTimestamp = New System.Windows.Forms.CheckBox()
      Me.txtIndirizzo = New Landador.Controlli.RegExTextBox2()
      Me.cmbTipoDati = New Landador.Controlli.ComboBoxEx2()
      Me.cmbAttributeID = New Landador.Controlli.ComboBoxEx2()
      Me.cmbDlmsTipoDati = New Landador.Controlli.ComboBoxEx2()
      Me.cmbVarDataType = New Landador.Controlli.ComboBoxEx2()
      Me.cmbClassID = New Landador.Controlli.ComboBoxEx2()
      Me.txtNome = New Landador.Controlli.RegExTextBox2()
      Me.txtDescrizione = New System.Windows.Forms.TextBox()
      Me.chkAttivo = New System.Windows.Forms.CheckBox()
      Me.txtLength = New Landador.Controlli.NumericUpDownEx()
      Me.btnDuplica = New Landador.Controlli.ButtonEx2()
      Me.NavigationBar = New Landador.Controlli.NavigationBar()
      Me.tc = New Landador.Controlli.TabControlEx()
      Me.tpProperty = New System.Windows.Forms.TabPage()
      Me.pnlDesc = New System.Windows.Forms.Panel()
      Me.lblDescrizione = New System.Windows.Forms.Label()
      Me.lblHasTimestamp = New System.Windows.Forms.Label()
      Me.pnlIEC = New System.Windows.Forms.Panel()
      Me.lblLength = New System.Windows.Forms.Label()
      Me.lblTipoDato = New System.Windows.Forms.Label()
      Me.lblIndirizzo = New System.Windows.Forms.Label()
      Me.lblNome = New System.Windows.Forms.Label()
      Me.lblAttivo = New System.Windows.Forms.Label()
      Me.pnlDLMS = New System.Windows.Forms.Panel()
      Me.lblAttributeID = New System.Windows.Forms.Label()
      Me.gbLogicalName = New Controlli.GroupBoxEx()
      Me.lblHex = New System.Windows.Forms.Label()
      Me.txtLogicalNameHex5 = New Landador.Controlli.NumericUpDownEx()
      Me.txtLogicalNameHex4 = New Landador.Controlli.NumericUpDownEx()
      Me.txtLogicalNameHex3 = New Landador.Controlli.NumericUpDownEx()
      Me.txtLogicalNameHex2 = New Landador.Controlli.NumericUpDownEx()
      Me.txtLogicalNameHex1 = New Landador.Controlli.NumericUpDownEx()
      Me.txtLogicalNameHex0 = New Landador.Controlli.NumericUpDownEx()
      Me.lblF = New System.Windows.Forms.Label()
      Me.lblE = New System.Windows.Forms.Label()
      Me.lblD = New System.Windows.Forms.Label()
      Me.lblC = New System.Windows.Forms.Label()
      Me.lblB = New System.Windows.Forms.Label()
      Me.lblA = New System.Windows.Forms.Label()
      Me.txtLogicalNameDec5 = New Landador.Controlli.NumericUpDownEx()
      Me.txtLogicalNameDec4 = New Landador.Controlli.NumericUpDownEx()
      Me.txtLogicalNameDec3 = New Landador.Controlli.NumericUpDownEx()
      Me.txtLogicalNameDec2 = New Landador.Controlli.NumericUpDownEx()
      Me.txtLogicalNameDec1 = New Landador.Controlli.NumericUpDownEx()
      Me.txtLogicalNameDec0 = New Landador.Controlli.NumericUpDownEx()
      Me.lblDec = New System.Windows.Forms.Label()
      Me.lblTipoDatoRow = New System.Windows.Forms.Label()
      Me.lblTipoDatoVar = New System.Windows.Forms.Label()
      Me.lblLogicalName = New System.Windows.Forms.Label()
      Me.lblBaseShortName = New System.Windows.Forms.Label()
      Me.lblClassID = New System.Windows.Forms.Label()
      Me.gbShortName = New Controlli.GroupBoxEx()
      Me.lblHexShort = New System.Windows.Forms.Label()
      Me.txtShortNameHex = New Landador.Controlli.NumericUpDownEx()
      Me.txtShortNameDec = New Landador.Controlli.NumericUpDownEx()
      Me.lblDecShort = New System.Windows.Forms.Label()
      Me.tpScaling = New System.Windows.Forms.TabPage()
      Me.Label1 = New System.Windows.Forms.Label()
      Me.txtScaledLow = New Landador.Controlli.RegExTextBox2()
      Me.lblScaled = New System.Windows.Forms.Label()
      Me.txtScaledHigh = New Landador.Controlli.RegExTextBox2()
      Me.txtRowLow = New Landador.Controlli.RegExTextBox2()
      Me.lblLow = New System.Windows.Forms.Label()
      Me.lblRow = New System.Windows.Forms.Label()
      Me.lblDataType = New System.Windows.Forms.Label()
      Me.lblScaledDataType = New System.Windows.Forms.Label()
      Me.txtRowHigh = New Landador.Controlli.RegExTextBox2()
      Me.lblHigh = New System.Windows.Forms.Label()
      Me.chkScalingEnabled = New System.Windows.Forms.CheckBox()
      Me.MyImageList1 = New Controlli.IconImageList()
      Me.lblSecondoValoreIec = New System.Windows.Forms.Label()
      Me.chkSecondoValoreIec = New System.Windows.Forms.CheckBox()
      CType(Me.txtLength, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.tc.SuspendLayout()
      Me.tpProperty.SuspendLayout()
      Me.pnlDesc.SuspendLayout()
      Me.pnlIEC.SuspendLayout()
      Me.pnlDLMS.SuspendLayout()
      Me.gbLogicalName.SuspendLayout()
      CType(Me.txtLogicalNameHex5, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtLogicalNameHex4, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtLogicalNameHex3, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtLogicalNameHex2, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtLogicalNameHex1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtLogicalNameHex0, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtLogicalNameDec5, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtLogicalNameDec4, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtLogicalNameDec3, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtLogicalNameDec2, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtLogicalNameDec1, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtLogicalNameDec0, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.gbShortName.SuspendLayout()
      CType(Me.txtShortNameHex, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.txtShortNameDec, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.tpScaling.SuspendLayout()
      Me.SuspendLayout()
      '
      'chkHasTimestamp
      '
      resources.ApplyResources(Me.chkHasTimestamp, "chkHasTimestamp")
      Me.chkHasTimestamp.Name = "chkHasTimestamp"
      Me.TT.SetToolTip(Me.chkHasTimestamp, resources.GetString("chkHasTimestamp.ToolTip"))
      '
      'txtIndirizzo
      '
      Me.txtIndirizzo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      resources.ApplyResources(Me.txtIndirizzo, "txtIndirizzo")
      Me.txtIndirizzo.Name = "txtIndirizzo"
      Me.txtIndirizzo.Pattern = "^.{1,30}$"
      Me.TT.SetToolTip(Me.txtIndirizzo, resources.GetString("txtIndirizzo.ToolTip"))
      '
      'cmbTipoDati
      '
      Me.cmbTipoDati.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      resources.ApplyResources(Me.cmbTipoDati, "cmbTipoDati")
      Me.cmbTipoDati.Name = "cmbTipoDati"
      Me.TT.SetToolTip(Me.cmbTipoDati, resources.GetString("cmbTipoDati.ToolTip"))
      '
      'cmbAttributeID
      '
      Me.cmbAttributeID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      resources.ApplyResources(Me.cmbAttributeID, "cmbAttributeID")
      Me.cmbAttributeID.Name = "cmbAttributeID"
      Me.TT.SetToolTip(Me.cmbAttributeID, resources.GetString("cmbAttributeID.ToolTip"))
      '
      'cmbDlmsTipoDati
      '
      Me.cmbDlmsTipoDati.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      resources.ApplyResources(Me.cmbDlmsTipoDati, "cmbDlmsTipoDati")
      Me.cmbDlmsTipoDati.Name = "cmbDlmsTipoDati"
      Me.TT.SetToolTip(Me.cmbDlmsTipoDati, resources.GetString("cmbDlmsTipoDati.ToolTip"))
      '
      'cmbVarDataType
      '
      Me.cmbVarDataType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      resources.ApplyResources(Me.cmbVarDataType, "cmbVarDataType")
      Me.cmbVarDataType.Name = "cmbVarDataType"
      Me.TT.SetToolTip(Me.cmbVarDataType, resources.GetString("cmbVarDataType.ToolTip"))
      '
      'cmbClassID
      '
      Me.cmbClassID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
      resources.ApplyResources(Me.cmbClassID, "cmbClassID")
      Me.cmbClassID.Name = "cmbClassID"
      Me.TT.SetToolTip(Me.cmbClassID, resources.GetString("cmbClassID.ToolTip"))
      '
      'txtNome
      '
      Me.txtNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      resources.ApplyResources(Me.txtNome, "txtNome")
      Me.txtNome.Name = "txtNome"
      Me.txtNome.Pattern = "^((\w|\*|-){1,64})$"
      Me.TT.SetToolTip(Me.txtNome, resources.GetString("txtNome.ToolTip"))
      '
      'txtDescrizione
      '
      resources.ApplyResources(Me.txtDescrizione, "txtDescrizione")
      Me.txtDescrizione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      Me.txtDescrizione.Name = "txtDescrizione"
      Me.TT.SetToolTip(Me.txtDescrizione, resources.GetString("txtDescrizione.ToolTip"))
      '
      'chkAttivo
      '
      resources.ApplyResources(Me.chkAttivo, "chkAttivo")
      Me.chkAttivo.Name = "chkAttivo"
      Me.TT.SetToolTip(Me.chkAttivo, resources.GetString("chkAttivo.ToolTip"))
      '
      'txtLength
      '
      resources.ApplyResources(Me.txtLength, "txtLength")
      Me.txtLength.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
      Me.txtLength.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
      Me.txtLength.Name = "txtLength"
      Me.TT.SetToolTip(Me.txtLength, resources.GetString("txtLength.ToolTip"))
      Me.txtLength.Value = New Decimal(New Integer() {1, 0, 0, 0})
      '
      'btnDuplica
      '
      resources.ApplyResources(Me.btnDuplica, "btnDuplica")
      Me.btnDuplica.Name = "btnDuplica"
      '
      'NavigationBar
      '
      resources.ApplyResources(Me.NavigationBar, "NavigationBar")
      Me.NavigationBar.Name = "NavigationBar"
      '
      'tc
      '
      resources.ApplyResources(Me.tc, "tc")
      Me.tc.Bevel = True
      Me.tc.Controls.Add(Me.tpProperty)
      Me.tc.Controls.Add(Me.tpScaling)
      Me.MyImageList1.SetImageList(Me.tc, CType(resources.GetObject("tc.ImageList"), Boolean))
      Me.tc.Name = "tc"
      Me.tc.SelectedIndex = 0
      Me.tc.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
      Me.tc.TabColorDarker = True
      Me.tc.UseBackColorBehindTabs = True
      '
      'tpProperty
      '
      Me.tpProperty.Controls.Add(Me.lblSecondoValoreIec)
      Me.tpProperty.Controls.Add(Me.chkSecondoValoreIec)
      Me.tpProperty.Controls.Add(Me.pnlDesc)
      Me.tpProperty.Controls.Add(Me.lblHasTimestamp)
      Me.tpProperty.Controls.Add(Me.chkHasTimestamp)
      Me.tpProperty.Controls.Add(Me.pnlIEC)
      Me.tpProperty.Controls.Add(Me.txtNome)
      Me.tpProperty.Controls.Add(Me.lblNome)
      Me.tpProperty.Controls.Add(Me.chkAttivo)
      Me.tpProperty.Controls.Add(Me.lblAttivo)
      Me.tpProperty.Controls.Add(Me.pnlDLMS)
      resources.ApplyResources(Me.tpProperty, "tpProperty")
      Me.tpProperty.Name = "tpProperty"
      '
      'pnlDesc
      '
      resources.ApplyResources(Me.pnlDesc, "pnlDesc")
      Me.pnlDesc.Controls.Add(Me.txtDescrizione)
      Me.pnlDesc.Controls.Add(Me.lblDescrizione)
      Me.pnlDesc.Name = "pnlDesc"
      '
      'lblDescrizione
      '
      resources.ApplyResources(Me.lblDescrizione, "lblDescrizione")
      Me.lblDescrizione.Name = "lblDescrizione"
      '
      'lblHasTimestamp
      '
      resources.ApplyResources(Me.lblHasTimestamp, "lblHasTimestamp")
      Me.lblHasTimestamp.Name = "lblHasTimestamp"
      '
      'pnlIEC
      '
      Me.pnlIEC.Controls.Add(Me.txtLength)
      Me.pnlIEC.Controls.Add(Me.lblLength)
      Me.pnlIEC.Controls.Add(Me.txtIndirizzo)
      Me.pnlIEC.Controls.Add(Me.lblTipoDato)
      Me.pnlIEC.Controls.Add(Me.lblIndirizzo)
      Me.pnlIEC.Controls.Add(Me.cmbTipoDati)
      resources.ApplyResources(Me.pnlIEC, "pnlIEC")
      Me.pnlIEC.Name = "pnlIEC"
      '
      'lblLength
      '
      resources.ApplyResources(Me.lblLength, "lblLength")
      Me.lblLength.Name = "lblLength"
      '
      'lblTipoDato
      '
      resources.ApplyResources(Me.lblTipoDato, "lblTipoDato")
      Me.lblTipoDato.Name = "lblTipoDato"
      '
      'lblIndirizzo
      '
      resources.ApplyResources(Me.lblIndirizzo, "lblIndirizzo")
      Me.lblIndirizzo.Name = "lblIndirizzo"
      '
      'lblNome
      '
      resources.ApplyResources(Me.lblNome, "lblNome")
      Me.lblNome.Name = "lblNome"
      '
      'lblAttivo
      '
      resources.ApplyResources(Me.lblAttivo, "lblAttivo")
      Me.lblAttivo.Name = "lblAttivo"
      '
      'pnlDLMS
      '
      resources.ApplyResources(Me.pnlDLMS, "pnlDLMS")
      Me.pnlDLMS.Controls.Add(Me.lblAttributeID)
      Me.pnlDLMS.Controls.Add(Me.cmbAttributeID)
      Me.pnlDLMS.Controls.Add(Me.gbLogicalName)
      Me.pnlDLMS.Controls.Add(Me.cmbDlmsTipoDati)
      Me.pnlDLMS.Controls.Add(Me.lblTipoDatoRow)
      Me.pnlDLMS.Controls.Add(Me.lblTipoDatoVar)
      Me.pnlDLMS.Controls.Add(Me.lblLogicalName)
      Me.pnlDLMS.Controls.Add(Me.cmbVarDataType)
      Me.pnlDLMS.Controls.Add(Me.lblBaseShortName)
      Me.pnlDLMS.Controls.Add(Me.lblClassID)
      Me.pnlDLMS.Controls.Add(Me.gbShortName)
      Me.pnlDLMS.Controls.Add(Me.cmbClassID)
      Me.pnlDLMS.Name = "pnlDLMS"
      '
      'lblAttributeID
      '
      resources.ApplyResources(Me.lblAttributeID, "lblAttributeID")
      Me.lblAttributeID.Name = "lblAttributeID"
      '
      'gbLogicalName
      '
      Me.gbLogicalName.Controls.Add(Me.lblHex)
      Me.gbLogicalName.Controls.Add(Me.txtLogicalNameHex5)
      Me.gbLogicalName.Controls.Add(Me.txtLogicalNameHex4)
      Me.gbLogicalName.Controls.Add(Me.txtLogicalNameHex3)
      Me.gbLogicalName.Controls.Add(Me.txtLogicalNameHex2)
      Me.gbLogicalName.Controls.Add(Me.txtLogicalNameHex1)
      Me.gbLogicalName.Controls.Add(Me.txtLogicalNameHex0)
      Me.gbLogicalName.Controls.Add(Me.lblF)
      Me.gbLogicalName.Controls.Add(Me.lblE)
      Me.gbLogicalName.Controls.Add(Me.lblD)
      Me.gbLogicalName.Controls.Add(Me.lblC)
      Me.gbLogicalName.Controls.Add(Me.lblB)
      Me.gbLogicalName.Controls.Add(Me.lblA)
      Me.gbLogicalName.Controls.Add(Me.txtLogicalNameDec5)
      Me.gbLogicalName.Controls.Add(Me.txtLogicalNameDec4)
      Me.gbLogicalName.Controls.Add(Me.txtLogicalNameDec3)
      Me.gbLogicalName.Controls.Add(Me.txtLogicalNameDec2)
      Me.gbLogicalName.Controls.Add(Me.txtLogicalNameDec1)
      Me.gbLogicalName.Controls.Add(Me.txtLogicalNameDec0)
      Me.gbLogicalName.Controls.Add(Me.lblDec)
      resources.ApplyResources(Me.gbLogicalName, "gbLogicalName")
      Me.gbLogicalName.Name = "gbLogicalName"
      Me.gbLogicalName.TabStop = False
      '
      'lblHex
      '
      resources.ApplyResources(Me.lblHex, "lblHex")
      Me.lblHex.Name = "lblHex"
      '
      'txtLogicalNameHex5
      '
      Me.txtLogicalNameHex5.Hexadecimal = True
      resources.ApplyResources(Me.txtLogicalNameHex5, "txtLogicalNameHex5")
      Me.txtLogicalNameHex5.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
      Me.txtLogicalNameHex5.Name = "txtLogicalNameHex5"
      '
      'txtLogicalNameHex4
      '
      Me.txtLogicalNameHex4.Hexadecimal = True
      resources.ApplyResources(Me.txtLogicalNameHex4, "txtLogicalNameHex4")
      Me.txtLogicalNameHex4.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
      Me.txtLogicalNameHex4.Name = "txtLogicalNameHex4"
      '
      'txtLogicalNameHex3
      '
      Me.txtLogicalNameHex3.Hexadecimal = True
      resources.ApplyResources(Me.txtLogicalNameHex3, "txtLogicalNameHex3")
      Me.txtLogicalNameHex3.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
      Me.txtLogicalNameHex3.Name = "txtLogicalNameHex3"
      '
      'txtLogicalNameHex2
      '
      Me.txtLogicalNameHex2.Hexadecimal = True
      resources.ApplyResources(Me.txtLogicalNameHex2, "txtLogicalNameHex2")
      Me.txtLogicalNameHex2.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
      Me.txtLogicalNameHex2.Name = "txtLogicalNameHex2"
      '
      'txtLogicalNameHex1
      '
      Me.txtLogicalNameHex1.Hexadecimal = True
      resources.ApplyResources(Me.txtLogicalNameHex1, "txtLogicalNameHex1")
      Me.txtLogicalNameHex1.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
      Me.txtLogicalNameHex1.Name = "txtLogicalNameHex1"
      '
      'txtLogicalNameHex0
      '
      Me.txtLogicalNameHex0.Hexadecimal = True
      resources.ApplyResources(Me.txtLogicalNameHex0, "txtLogicalNameHex0")
      Me.txtLogicalNameHex0.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
      Me.txtLogicalNameHex0.Name = "txtLogicalNameHex0"
      '
      'lblF
      '
      resources.ApplyResources(Me.lblF, "lblF")
      Me.lblF.Name = "lblF"
      '
      'lblE
      '
      resources.ApplyResources(Me.lblE, "lblE")
      Me.lblE.Name = "lblE"
      '
      'lblD
      '
      resources.ApplyResources(Me.lblD, "lblD")
      Me.lblD.Name = "lblD"
      '
      'lblC
      '
      resources.ApplyResources(Me.lblC, "lblC")
      Me.lblC.Name = "lblC"
      '
      'lblB
      '
      resources.ApplyResources(Me.lblB, "lblB")
      Me.lblB.Name = "lblB"
      '
      'lblA
      '
      resources.ApplyResources(Me.lblA, "lblA")
      Me.lblA.Name = "lblA"
      '
      'txtLogicalNameDec5
      '
      resources.ApplyResources(Me.txtLogicalNameDec5, "txtLogicalNameDec5")
      Me.txtLogicalNameDec5.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
      Me.txtLogicalNameDec5.Name = "txtLogicalNameDec5"
      '
      'txtLogicalNameDec4
      '
      resources.ApplyResources(Me.txtLogicalNameDec4, "txtLogicalNameDec4")
      Me.txtLogicalNameDec4.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
      Me.txtLogicalNameDec4.Name = "txtLogicalNameDec4"
      '
      'txtLogicalNameDec3
      '
      resources.ApplyResources(Me.txtLogicalNameDec3, "txtLogicalNameDec3")
      Me.txtLogicalNameDec3.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
      Me.txtLogicalNameDec3.Name = "txtLogicalNameDec3"
      '
      'txtLogicalNameDec2
      '
      resources.ApplyResources(Me.txtLogicalNameDec2, "txtLogicalNameDec2")
      Me.txtLogicalNameDec2.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
      Me.txtLogicalNameDec2.Name = "txtLogicalNameDec2"
      '
      'txtLogicalNameDec1
      '
      resources.ApplyResources(Me.txtLogicalNameDec1, "txtLogicalNameDec1")
      Me.txtLogicalNameDec1.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
      Me.txtLogicalNameDec1.Name = "txtLogicalNameDec1"
      '
      'txtLogicalNameDec0
      '
      resources.ApplyResources(Me.txtLogicalNameDec0, "txtLogicalNameDec0")
      Me.txtLogicalNameDec0.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
      Me.txtLogicalNameDec0.Name = "txtLogicalNameDec0"
      '
      'lblDec
      '
      resources.ApplyResources(Me.lblDec, "lblDec")
      Me.lblDec.Name = "lblDec"
      '
      'lblTipoDatoRow
      '
      resources.ApplyResources(Me.lblTipoDatoRow, "lblTipoDatoRow")
      Me.lblTipoDatoRow.Name = "lblTipoDatoRow"
      '
      'lblTipoDatoVar
      '
      resources.ApplyResources(Me.lblTipoDatoVar, "lblTipoDatoVar")
      Me.lblTipoDatoVar.Name = "lblTipoDatoVar"
      '
      'lblLogicalName
      '
      resources.ApplyResources(Me.lblLogicalName, "lblLogicalName")
      Me.lblLogicalName.Name = "lblLogicalName"
      '
      'lblBaseShortName
      '
      resources.ApplyResources(Me.lblBaseShortName, "lblBaseShortName")
      Me.lblBaseShortName.Name = "lblBaseShortName"
      '
      'lblClassID
      '
      resources.ApplyResources(Me.lblClassID, "lblClassID")
      Me.lblClassID.Name = "lblClassID"
      '
      'gbShortName
      '
      Me.gbShortName.Controls.Add(Me.lblHexShort)
      Me.gbShortName.Controls.Add(Me.txtShortNameHex)
      Me.gbShortName.Controls.Add(Me.txtShortNameDec)
      Me.gbShortName.Controls.Add(Me.lblDecShort)
      resources.ApplyResources(Me.gbShortName, "gbShortName")
      Me.gbShortName.Name = "gbShortName"
      Me.gbShortName.TabStop = False
      '
      'lblHexShort
      '
      resources.ApplyResources(Me.lblHexShort, "lblHexShort")
      Me.lblHexShort.Name = "lblHexShort"
      '
      'txtShortNameHex
      '
      Me.txtShortNameHex.Hexadecimal = True
      resources.ApplyResources(Me.txtShortNameHex, "txtShortNameHex")
      Me.txtShortNameHex.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
      Me.txtShortNameHex.Name = "txtShortNameHex"
      '
      'txtShortNameDec
      '
      resources.ApplyResources(Me.txtShortNameDec, "txtShortNameDec")
      Me.txtShortNameDec.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
      Me.txtShortNameDec.Name = "txtShortNameDec"
      '
      'lblDecShort
      '
      resources.ApplyResources(Me.lblDecShort, "lblDecShort")
      Me.lblDecShort.Name = "lblDecShort"
      '
      'tpScaling
      '
      Me.tpScaling.Controls.Add(Me.Label1)
      Me.tpScaling.Controls.Add(Me.txtScaledLow)
      Me.tpScaling.Controls.Add(Me.lblScaled)
      Me.tpScaling.Controls.Add(Me.txtScaledHigh)
      Me.tpScaling.Controls.Add(Me.txtRowLow)
      Me.tpScaling.Controls.Add(Me.lblLow)
      Me.tpScaling.Controls.Add(Me.lblRow)
      Me.tpScaling.Controls.Add(Me.lblDataType)
      Me.tpScaling.Controls.Add(Me.lblScaledDataType)
      Me.tpScaling.Controls.Add(Me.txtRowHigh)
      Me.tpScaling.Controls.Add(Me.lblHigh)
      Me.tpScaling.Controls.Add(Me.chkScalingEnabled)
      resources.ApplyResources(Me.tpScaling, "tpScaling")
      Me.tpScaling.Name = "tpScaling"
      '
      'Label1
      '
      resources.ApplyResources(Me.Label1, "Label1")
      Me.Label1.Name = "Label1"
      '
      'txtScaledLow
      '
      Me.txtScaledLow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      resources.ApplyResources(Me.txtScaledLow, "txtScaledLow")
      Me.txtScaledLow.MaxValue = "1000"
      Me.txtScaledLow.MinValue = "0"
      Me.txtScaledLow.Name = "txtScaledLow"
      Me.txtScaledLow.Pattern = "^(([-+]?[0-9]+[,]?[0-9]*([eE][-+]?[0-9]+)?))$"
      Me.txtScaledLow.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.Float
      Me.txtScaledLow.RegExType = Landador.RegularExpressions.RegExp.Patterns.Float
      '
      'lblScaled
      '
      resources.ApplyResources(Me.lblScaled, "lblScaled")
      Me.lblScaled.Name = "lblScaled"
      '
      'txtScaledHigh
      '
      Me.txtScaledHigh.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      resources.ApplyResources(Me.txtScaledHigh, "txtScaledHigh")
      Me.txtScaledHigh.MaxValue = "1000"
      Me.txtScaledHigh.MinValue = "0"
      Me.txtScaledHigh.Name = "txtScaledHigh"
      Me.txtScaledHigh.Pattern = "^(([-+]?[0-9]+[,]?[0-9]*([eE][-+]?[0-9]+)?))$"
      Me.txtScaledHigh.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.Float
      Me.txtScaledHigh.RegExType = Landador.RegularExpressions.RegExp.Patterns.Float
      '
      'txtRowLow
      '
      Me.txtRowLow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      resources.ApplyResources(Me.txtRowLow, "txtRowLow")
      Me.txtRowLow.MaxValue = "1000"
      Me.txtRowLow.MinValue = "0"
      Me.txtRowLow.Name = "txtRowLow"
      Me.txtRowLow.Pattern = "^(([-+]?[0-9]+[,]?[0-9]*([eE][-+]?[0-9]+)?))$"
      Me.txtRowLow.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.Float
      Me.txtRowLow.RegExType = Landador.RegularExpressions.RegExp.Patterns.Float
      '
      'lblLow
      '
      resources.ApplyResources(Me.lblLow, "lblLow")
      Me.lblLow.Name = "lblLow"
      '
      'lblRow
      '
      resources.ApplyResources(Me.lblRow, "lblRow")
      Me.lblRow.Name = "lblRow"
      '
      'lblDataType
      '
      Me.lblDataType.BackColor = System.Drawing.Color.FromArgb(CType(CType(217, Byte), Integer), CType(CType(229, Byte), Integer), CType(CType(245, Byte), Integer))
      Me.lblDataType.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      resources.ApplyResources(Me.lblDataType, "lblDataType")
      Me.lblDataType.Name = "lblDataType"
      '
      'lblScaledDataType
      '
      resources.ApplyResources(Me.lblScaledDataType, "lblScaledDataType")
      Me.lblScaledDataType.Name = "lblScaledDataType"
      '
      'txtRowHigh
      '
      Me.txtRowHigh.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
      resources.ApplyResources(Me.txtRowHigh, "txtRowHigh")
      Me.txtRowHigh.MaxValue = "1000"
      Me.txtRowHigh.MinValue = "0"
      Me.txtRowHigh.Name = "txtRowHigh"
      Me.txtRowHigh.Pattern = "^(([-+]?[0-9]+[,]?[0-9]*([eE][-+]?[0-9]+)?))$"
      Me.txtRowHigh.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.Float
      Me.txtRowHigh.RegExType = Landador.RegularExpressions.RegExp.Patterns.Float
      '
      'lblHigh
      '
      resources.ApplyResources(Me.lblHigh, "lblHigh")
      Me.lblHigh.Name = "lblHigh"
      '
      'chkScalingEnabled
      '
      resources.ApplyResources(Me.chkScalingEnabled, "chkScalingEnabled")
      Me.chkScalingEnabled.Name = "chkScalingEnabled"
      Me.chkScalingEnabled.UseVisualStyleBackColor = True
      '
      'lblSecondoValoreIec
      '
      resources.ApplyResources(Me.lblSecondoValoreIec, "lblSecondoValoreIec")
      Me.lblSecondoValoreIec.Name = "lblSecondoValoreIec"
      '
      'chkSecondoValoreIec
      '
      resources.ApplyResources(Me.chkSecondoValoreIec, "chkSecondoValoreIec")
      Me.chkSecondoValoreIec.Name = "chkSecondoValoreIec"
      Me.TT.SetToolTip(Me.chkSecondoValoreIec, resources.GetString("chkSecondoValoreIec.ToolTip"))
      '
      'frmVariabili
      '
      resources.ApplyResources(Me, "$this")
      Me.Controls.Add(Me.btnDuplica)
      Me.Controls.Add(Me.NavigationBar)
      Me.Controls.Add(Me.tc)
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
      Me.KeyPreview = True
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "frmVariabili"
      Me.ShowInTaskbar = False
      Me.Tag = "Variabili.htm"
      CType(Me.txtLength, System.ComponentModel.ISupportInitialize).EndInit()
      Me.tc.ResumeLayout(False)
      Me.tpProperty.ResumeLayout(False)
      Me.tpProperty.PerformLayout()
      Me.pnlDesc.ResumeLayout(False)
      Me.pnlDesc.PerformLayout()
      Me.pnlIEC.ResumeLayout(False)
      Me.pnlIEC.PerformLayout()
      Me.pnlDLMS.ResumeLayout(False)
      Me.gbLogicalName.ResumeLayout(False)
      CType(Me.txtLogicalNameHex5, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtLogicalNameHex4, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtLogicalNameHex3, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtLogicalNameHex2, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtLogicalNameHex1, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtLogicalNameHex0, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtLogicalNameDec5, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtLogicalNameDec4, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtLogicalNameDec3, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtLogicalNameDec2, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtLogicalNameDec1, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtLogicalNameDec0, System.ComponentModel.ISupportInitialize).EndInit()
      Me.gbShortName.ResumeLayout(False)
      CType(Me.txtShortNameHex, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.txtShortNameDec, System.ComponentModel.ISupportInitialize).EndInit()
      Me.tpScaling.ResumeLayout(False)
      Me.tpScaling.PerformLayout()
      Me.ResumeLayout(False)

      End Sub
      Friend WithEvents pnlDesc As System.Windows.Forms.Panel
      Friend WithEvents Label1 As System.Windows.Forms.Label
      Friend WithEvents txtLength As Landador.Controlli.NumericUpDownEx
      Friend WithEvents lblLength As System.Windows.Forms.Label
      Friend WithEvents lblSecondoValoreIec As Label
      Friend WithEvents chkSecondoValoreIec As CheckBox
End Class
End Namespace
