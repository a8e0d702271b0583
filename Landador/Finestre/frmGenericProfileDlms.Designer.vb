Option Strict On
Option Explicit On

Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmGenericProfileDlms
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblNome As System.Windows.Forms.Label
    Friend WithEvents btnHelp As Landador.Controlli.ButtonEx2
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents btnOK As Landador.Controlli.ButtonEx2
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents grdGenericProfile As C1.Win.FlexGrid.C1FlexGrid
    Friend WithEvents btnRead As Landador.Controlli.ButtonEx2
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmGenericProfileDlms))
        Me.btnOK = New Landador.Controlli.ButtonEx2()
        Me.lblNome = New System.Windows.Forms.Label()
        Me.btnHelp = New Landador.Controlli.ButtonEx2()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.lblName = New System.Windows.Forms.Label()
        Me.grdGenericProfile = New C1.Win.FlexGrid.C1FlexGrid()
        Me.btnRead = New Landador.Controlli.ButtonEx2()
        Me.grdCaptureObject = New C1.Win.FlexGrid.C1FlexGrid()
        Me.lblCaptureObjects = New System.Windows.Forms.Label()
        Me.gbProfileRange = New Landador.Controlli.GroupBoxEx()
        Me.chkRange = New System.Windows.Forms.CheckBox()
        Me.dtpADate = New System.Windows.Forms.DateTimePicker()
        Me.lblRangeA = New System.Windows.Forms.Label()
        Me.dtpDaDate = New System.Windows.Forms.DateTimePicker()
        Me.lblRangeGiorni = New System.Windows.Forms.Label()
        Me.txtRangeGiorni = New System.Windows.Forms.NumericUpDown()
        Me.rbRangeFrom = New System.Windows.Forms.RadioButton()
        Me.rbRangeUltimi = New System.Windows.Forms.RadioButton()
        Me.gbProfileEntry = New Landador.Controlli.GroupBoxEx()
        Me.chkEntry = New System.Windows.Forms.CheckBox()
        Me.lblProfileEntryTo = New System.Windows.Forms.Label()
        Me.txtProfileEntryTo = New System.Windows.Forms.NumericUpDown()
        Me.lblProfileEntryFrom = New System.Windows.Forms.Label()
        Me.txtProfileEntryFrom = New System.Windows.Forms.NumericUpDown()
        Me.chkTutto = New System.Windows.Forms.CheckBox()
        Me.btnUpdateGenericProfile = New Landador.Controlli.ButtonEx2()
        Me.btnReadCaptureObjects = New Landador.Controlli.ButtonEx2()
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        Me.chkValoriEsadecimali = New System.Windows.Forms.CheckBox()
        Me.bsCaptureObject = New System.Windows.Forms.BindingSource(Me.components)
        Me.bsProfileGeneric = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.grdGenericProfile, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdCaptureObject, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbProfileRange.SuspendLayout()
        CType(Me.txtRangeGiorni, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbProfileEntry.SuspendLayout()
        CType(Me.txtProfileEntryTo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtProfileEntryFrom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsCaptureObject, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.bsProfileGeneric, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        '
        'lblNome
        '
        resources.ApplyResources(Me.lblNome, "lblNome")
        Me.lblNome.Name = "lblNome"
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.Name = "btnHelp"
        '
        'lblName
        '
        Me.lblName.BackColor = System.Drawing.SystemColors.Window
        Me.lblName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblName, "lblName")
        Me.lblName.Name = "lblName"
        '
        'grdGenericProfile
        '
        Me.grdGenericProfile.AllowDelete = True
        Me.grdGenericProfile.AllowDragging = C1.Win.FlexGrid.AllowDraggingEnum.None
        Me.grdGenericProfile.AllowEditing = False
        Me.grdGenericProfile.AllowResizing = C1.Win.FlexGrid.AllowResizingEnum.Both
        resources.ApplyResources(Me.grdGenericProfile, "grdGenericProfile")
        Me.grdGenericProfile.AutoGenerateColumns = False
        Me.grdGenericProfile.BorderStyle = C1.Win.FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.grdGenericProfile.DataSource = Me.bsProfileGeneric
        Me.grdGenericProfile.DrawMode = C1.Win.FlexGrid.DrawModeEnum.OwnerDraw
        Me.grdGenericProfile.ExtendLastCol = True
        Me.grdGenericProfile.FocusRect = C1.Win.FlexGrid.FocusRectEnum.Solid
        Me.grdGenericProfile.Name = "grdGenericProfile"
        Me.grdGenericProfile.Rows.Count = 1
        Me.grdGenericProfile.Rows.DefaultSize = 18
        Me.grdGenericProfile.SelectionMode = C1.Win.FlexGrid.SelectionModeEnum.Row
        Me.grdGenericProfile.StyleInfo = resources.GetString("grdGenericProfile.StyleInfo")
        Me.grdGenericProfile.VisualStyle = C1.Win.FlexGrid.VisualStyle.Office2010Blue
        '
        'btnRead
        '
        resources.ApplyResources(Me.btnRead, "btnRead")
        Me.btnRead.Name = "btnRead"
        '
        'grdCaptureObject
        '
        Me.grdCaptureObject.AllowDragging = C1.Win.FlexGrid.AllowDraggingEnum.None
        Me.grdCaptureObject.AllowEditing = False
        Me.grdCaptureObject.AllowResizing = C1.Win.FlexGrid.AllowResizingEnum.Both
        Me.grdCaptureObject.AllowSorting = C1.Win.FlexGrid.AllowSortingEnum.None
        resources.ApplyResources(Me.grdCaptureObject, "grdCaptureObject")
        Me.grdCaptureObject.AutoGenerateColumns = False
        Me.grdCaptureObject.BorderStyle = C1.Win.FlexGrid.Util.BaseControls.BorderStyleEnum.Light3D
        Me.grdCaptureObject.DataSource = Me.bsCaptureObject
        Me.grdCaptureObject.DrawMode = C1.Win.FlexGrid.DrawModeEnum.OwnerDraw
        Me.grdCaptureObject.ExtendLastCol = True
        Me.grdCaptureObject.FocusRect = C1.Win.FlexGrid.FocusRectEnum.Solid
        Me.grdCaptureObject.Name = "grdCaptureObject"
        Me.grdCaptureObject.Rows.Count = 1
        Me.grdCaptureObject.Rows.DefaultSize = 18
        Me.grdCaptureObject.SelectionMode = C1.Win.FlexGrid.SelectionModeEnum.Row
        Me.grdCaptureObject.StyleInfo = resources.GetString("grdCaptureObject.StyleInfo")
        Me.grdCaptureObject.VisualStyle = C1.Win.FlexGrid.VisualStyle.Office2010Blue
        '
        'lblCaptureObjects
        '
        resources.ApplyResources(Me.lblCaptureObjects, "lblCaptureObjects")
        Me.lblCaptureObjects.Name = "lblCaptureObjects"
        '
        'gbProfileRange
        '
        resources.ApplyResources(Me.gbProfileRange, "gbProfileRange")
        Me.gbProfileRange.Controls.Add(Me.chkRange)
        Me.gbProfileRange.Controls.Add(Me.dtpADate)
        Me.gbProfileRange.Controls.Add(Me.lblRangeA)
        Me.gbProfileRange.Controls.Add(Me.dtpDaDate)
        Me.gbProfileRange.Controls.Add(Me.lblRangeGiorni)
        Me.gbProfileRange.Controls.Add(Me.txtRangeGiorni)
        Me.gbProfileRange.Controls.Add(Me.rbRangeFrom)
        Me.gbProfileRange.Controls.Add(Me.rbRangeUltimi)
        Me.gbProfileRange.Name = "gbProfileRange"
        Me.gbProfileRange.TabStop = False
        '
        'chkRange
        '
        resources.ApplyResources(Me.chkRange, "chkRange")
        Me.chkRange.Name = "chkRange"
        Me.chkRange.UseVisualStyleBackColor = True
        '
        'dtpADate
        '
        resources.ApplyResources(Me.dtpADate, "dtpADate")
        Me.dtpADate.Name = "dtpADate"
        '
        'lblRangeA
        '
        resources.ApplyResources(Me.lblRangeA, "lblRangeA")
        Me.lblRangeA.Name = "lblRangeA"
        '
        'dtpDaDate
        '
        resources.ApplyResources(Me.dtpDaDate, "dtpDaDate")
        Me.dtpDaDate.Name = "dtpDaDate"
        '
        'lblRangeGiorni
        '
        resources.ApplyResources(Me.lblRangeGiorni, "lblRangeGiorni")
        Me.lblRangeGiorni.Name = "lblRangeGiorni"
        '
        'txtRangeGiorni
        '
        resources.ApplyResources(Me.txtRangeGiorni, "txtRangeGiorni")
        Me.txtRangeGiorni.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.txtRangeGiorni.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtRangeGiorni.Name = "txtRangeGiorni"
        Me.txtRangeGiorni.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'rbRangeFrom
        '
        resources.ApplyResources(Me.rbRangeFrom, "rbRangeFrom")
        Me.rbRangeFrom.Name = "rbRangeFrom"
        Me.rbRangeFrom.UseVisualStyleBackColor = True
        '
        'rbRangeUltimi
        '
        Me.rbRangeUltimi.Checked = True
        resources.ApplyResources(Me.rbRangeUltimi, "rbRangeUltimi")
        Me.rbRangeUltimi.Name = "rbRangeUltimi"
        Me.rbRangeUltimi.TabStop = True
        Me.rbRangeUltimi.UseVisualStyleBackColor = True
        '
        'gbProfileEntry
        '
        resources.ApplyResources(Me.gbProfileEntry, "gbProfileEntry")
        Me.gbProfileEntry.Controls.Add(Me.chkEntry)
        Me.gbProfileEntry.Controls.Add(Me.lblProfileEntryTo)
        Me.gbProfileEntry.Controls.Add(Me.txtProfileEntryTo)
        Me.gbProfileEntry.Controls.Add(Me.lblProfileEntryFrom)
        Me.gbProfileEntry.Controls.Add(Me.txtProfileEntryFrom)
        Me.gbProfileEntry.Name = "gbProfileEntry"
        Me.gbProfileEntry.TabStop = False
        '
        'chkEntry
        '
        resources.ApplyResources(Me.chkEntry, "chkEntry")
        Me.chkEntry.Name = "chkEntry"
        Me.chkEntry.UseVisualStyleBackColor = True
        '
        'lblProfileEntryTo
        '
        resources.ApplyResources(Me.lblProfileEntryTo, "lblProfileEntryTo")
        Me.lblProfileEntryTo.Name = "lblProfileEntryTo"
        '
        'txtProfileEntryTo
        '
        resources.ApplyResources(Me.txtProfileEntryTo, "txtProfileEntryTo")
        Me.txtProfileEntryTo.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.txtProfileEntryTo.Name = "txtProfileEntryTo"
        Me.txtProfileEntryTo.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'lblProfileEntryFrom
        '
        resources.ApplyResources(Me.lblProfileEntryFrom, "lblProfileEntryFrom")
        Me.lblProfileEntryFrom.Name = "lblProfileEntryFrom"
        '
        'txtProfileEntryFrom
        '
        resources.ApplyResources(Me.txtProfileEntryFrom, "txtProfileEntryFrom")
        Me.txtProfileEntryFrom.Maximum = New Decimal(New Integer() {400, 0, 0, 0})
        Me.txtProfileEntryFrom.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtProfileEntryFrom.Name = "txtProfileEntryFrom"
        Me.txtProfileEntryFrom.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'chkTutto
        '
        resources.ApplyResources(Me.chkTutto, "chkTutto")
        Me.chkTutto.Name = "chkTutto"
        Me.chkTutto.UseVisualStyleBackColor = True
        '
        'btnUpdateGenericProfile
        '
        resources.ApplyResources(Me.btnUpdateGenericProfile, "btnUpdateGenericProfile")
        Me.btnUpdateGenericProfile.Name = "btnUpdateGenericProfile"
        '
        'btnReadCaptureObjects
        '
        resources.ApplyResources(Me.btnReadCaptureObjects, "btnReadCaptureObjects")
        Me.btnReadCaptureObjects.Name = "btnReadCaptureObjects"
        '
        'chkValoriEsadecimali
        '
        resources.ApplyResources(Me.chkValoriEsadecimali, "chkValoriEsadecimali")
        Me.chkValoriEsadecimali.Name = "chkValoriEsadecimali"
        Me.chkValoriEsadecimali.UseVisualStyleBackColor = True
        '
        'bsCaptureObject
        '
        Me.bsCaptureObject.DataSource = GetType(Landador.Driver.Cosem.CaptureObject)
        '
        'bsProfileGeneric
        '
        Me.bsProfileGeneric.DataSource = GetType(Landador.Driver.CosemIC.ProfGeneric)
        '
        'frmGenericProfileDlms
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.chkValoriEsadecimali)
        Me.Controls.Add(Me.btnReadCaptureObjects)
        Me.Controls.Add(Me.btnUpdateGenericProfile)
        Me.Controls.Add(Me.chkTutto)
        Me.Controls.Add(Me.gbProfileEntry)
        Me.Controls.Add(Me.gbProfileRange)
        Me.Controls.Add(Me.lblCaptureObjects)
        Me.Controls.Add(Me.grdCaptureObject)
        Me.Controls.Add(Me.grdGenericProfile)
        Me.Controls.Add(Me.lblName)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.lblNome)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnRead)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "frmGenericProfileDlms"
        Me.ShowInTaskbar = False
        Me.Tag = "GenericProfile.htm"
        CType(Me.grdGenericProfile, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdCaptureObject, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbProfileRange.ResumeLayout(False)
        Me.gbProfileRange.PerformLayout()
        CType(Me.txtRangeGiorni, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbProfileEntry.ResumeLayout(False)
        Me.gbProfileEntry.PerformLayout()
        CType(Me.txtProfileEntryTo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtProfileEntryFrom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsCaptureObject, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.bsProfileGeneric, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents bsProfileGeneric As System.Windows.Forms.BindingSource
    Friend WithEvents grdCaptureObject As C1.Win.FlexGrid.C1FlexGrid
    Friend WithEvents lblCaptureObjects As System.Windows.Forms.Label
    Friend WithEvents gbProfileRange As Landador.Controlli.GroupBoxEx
    Friend WithEvents lblRangeGiorni As System.Windows.Forms.Label
    Friend WithEvents txtRangeGiorni As System.Windows.Forms.NumericUpDown
    Friend WithEvents rbRangeFrom As System.Windows.Forms.RadioButton
    Friend WithEvents rbRangeUltimi As System.Windows.Forms.RadioButton
    Friend WithEvents dtpADate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblRangeA As System.Windows.Forms.Label
    Friend WithEvents dtpDaDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents gbProfileEntry As Landador.Controlli.GroupBoxEx
    Friend WithEvents lblProfileEntryFrom As System.Windows.Forms.Label
    Friend WithEvents txtProfileEntryFrom As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblProfileEntryTo As System.Windows.Forms.Label
    Friend WithEvents txtProfileEntryTo As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkRange As System.Windows.Forms.CheckBox
    Friend WithEvents chkEntry As System.Windows.Forms.CheckBox
    Friend WithEvents chkTutto As System.Windows.Forms.CheckBox
    Friend WithEvents btnUpdateGenericProfile As Controlli.ButtonEx2
    Friend WithEvents btnReadCaptureObjects As Controlli.ButtonEx2
    Friend WithEvents bsCaptureObject As System.Windows.Forms.BindingSource
    Friend WithEvents chkValoriEsadecimali As System.Windows.Forms.CheckBox
End Class
End Namespace
