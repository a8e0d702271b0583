Option Strict Off
Option Explicit On
Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmSchedule
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
        MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Friend WithEvents btnHelp As Landador.Controlli.ButtonEx2
	Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents btnOK As Landador.Controlli.ButtonEx2
    Friend WithEvents btnAnnulla As Landador.Controlli.ButtonEx2
    Friend WithEvents btnLast As Landador.Controlli.ButtonEx2
    Friend WithEvents btnNext As Landador.Controlli.ButtonEx2
    Friend WithEvents lblPosition As System.Windows.Forms.Label
    Friend WithEvents btnPrev As Landador.Controlli.ButtonEx2
    Friend WithEvents btnFirst As Landador.Controlli.ButtonEx2
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
    Friend WithEvents btnApplica As Landador.Controlli.ButtonEx2
    'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer. 
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSchedule))
        Me.btnOK = New Landador.Controlli.ButtonEx2()
        Me.btnAnnulla = New Landador.Controlli.ButtonEx2()
        Me.btnHelp = New Landador.Controlli.ButtonEx2()
        Me.btnApplica = New Landador.Controlli.ButtonEx2()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnNext = New Landador.Controlli.ButtonEx2()
        Me.btnPrev = New Landador.Controlli.ButtonEx2()
        Me.txtNome = New Landador.Controlli.RegExTextBox2()
        Me.txtDescrizione = New System.Windows.Forms.TextBox()
        Me.txtIntervalloMinuti = New Landador.Controlli.NumericUpDownEx()
        Me.btnLast = New Landador.Controlli.ButtonEx2()
        Me.btnFirst = New Landador.Controlli.ButtonEx2()
        Me.lblPosition = New System.Windows.Forms.Label()
        Me.lblMonthDay = New System.Windows.Forms.Label()
        Me.lbMonthDay = New System.Windows.Forms.CheckedListBox()
        Me.lblWeekDay = New System.Windows.Forms.Label()
        Me.lbWeekDay = New System.Windows.Forms.CheckedListBox()
        Me.lblID = New System.Windows.Forms.Label()
        Me.lblNome = New System.Windows.Forms.Label()
        Me.lblDescrizione = New System.Windows.Forms.Label()
        Me.lbTimes = New System.Windows.Forms.ListBox()
        Me.btnAddTime = New Landador.Controlli.ButtonEx2()
        Me.btnDeleteTime = New Landador.Controlli.ButtonEx2()
        Me.tpTime = New System.Windows.Forms.DateTimePicker()
        Me.chkAllDays = New System.Windows.Forms.CheckBox()
        Me.lblAllDays = New System.Windows.Forms.Label()
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        Me.tpTime1 = New System.Windows.Forms.DateTimePicker()
        Me.btnAddTime1 = New Landador.Controlli.ButtonEx2()
        Me.tpTime3 = New System.Windows.Forms.DateTimePicker()
        Me.btnAddTime3 = New Landador.Controlli.ButtonEx2()
        Me.tpTime6 = New System.Windows.Forms.DateTimePicker()
        Me.btnAddTime6 = New Landador.Controlli.ButtonEx2()
        Me.gbOrarioSpecifico = New Landador.Controlli.GroupBoxEx()
        Me.gbOrarioRipetitivo = New Landador.Controlli.GroupBoxEx()
        Me.chkSempre = New System.Windows.Forms.CheckBox()
        Me.chkIntervalloMinuti = New System.Windows.Forms.CheckBox()
        Me.lblMinuti = New System.Windows.Forms.Label()
        CType(Me.txtIntervalloMinuti, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbOrarioSpecifico.SuspendLayout()
        Me.gbOrarioRipetitivo.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnAnnulla
        '
        resources.ApplyResources(Me.btnAnnulla, "btnAnnulla")
        Me.btnAnnulla.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnAnnulla.Name = "btnAnnulla"
        Me.btnAnnulla.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnApplica
        '
        resources.ApplyResources(Me.btnApplica, "btnApplica")
        Me.btnApplica.Name = "btnApplica"
        Me.btnApplica.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        resources.ApplyResources(Me.btnNext, "btnNext")
        Me.MyImageList1.SetImageList(Me.btnNext, CType(resources.GetObject("btnNext.ImageList"), Boolean))
        Me.btnNext.Name = "btnNext"
        Me.TT.SetToolTip(Me.btnNext, resources.GetString("btnNext.ToolTip"))
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnPrev
        '
        resources.ApplyResources(Me.btnPrev, "btnPrev")
        Me.MyImageList1.SetImageList(Me.btnPrev, CType(resources.GetObject("btnPrev.ImageList"), Boolean))
        Me.btnPrev.Name = "btnPrev"
        Me.TT.SetToolTip(Me.btnPrev, resources.GetString("btnPrev.ToolTip"))
        Me.btnPrev.UseVisualStyleBackColor = True
        '
        'txtNome
        '
        Me.txtNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtNome, "txtNome")
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Pattern = "^((.{1,32}))$"
        Me.txtNome.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.Undefined
        Me.TT.SetToolTip(Me.txtNome, resources.GetString("txtNome.ToolTip"))
        '
        'txtDescrizione
        '
        Me.txtDescrizione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtDescrizione, "txtDescrizione")
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.TT.SetToolTip(Me.txtDescrizione, resources.GetString("txtDescrizione.ToolTip"))
        '
        'txtIntervalloMinuti
        '
        resources.ApplyResources(Me.txtIntervalloMinuti, "txtIntervalloMinuti")
        Me.txtIntervalloMinuti.Maximum = New Decimal(New Integer() {2400, 0, 0, 0})
        Me.txtIntervalloMinuti.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.txtIntervalloMinuti.Name = "txtIntervalloMinuti"
        Me.txtIntervalloMinuti.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'btnLast
        '
        resources.ApplyResources(Me.btnLast, "btnLast")
        Me.MyImageList1.SetImageList(Me.btnLast, CType(resources.GetObject("btnLast.ImageList"), Boolean))
        Me.btnLast.Name = "btnLast"
        Me.btnLast.UseVisualStyleBackColor = True
        '
        'btnFirst
        '
        resources.ApplyResources(Me.btnFirst, "btnFirst")
        Me.MyImageList1.SetImageList(Me.btnFirst, CType(resources.GetObject("btnFirst.ImageList"), Boolean))
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.UseVisualStyleBackColor = True
        '
        'lblPosition
        '
        resources.ApplyResources(Me.lblPosition, "lblPosition")
        Me.lblPosition.BackColor = System.Drawing.SystemColors.Window
        Me.lblPosition.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPosition.Name = "lblPosition"
        '
        'lblMonthDay
        '
        resources.ApplyResources(Me.lblMonthDay, "lblMonthDay")
        Me.lblMonthDay.Name = "lblMonthDay"
        '
        'lbMonthDay
        '
        Me.lbMonthDay.CheckOnClick = True
        resources.ApplyResources(Me.lbMonthDay, "lbMonthDay")
        Me.lbMonthDay.FormattingEnabled = True
        Me.lbMonthDay.MultiColumn = True
        Me.lbMonthDay.Name = "lbMonthDay"
        '
        'lblWeekDay
        '
        resources.ApplyResources(Me.lblWeekDay, "lblWeekDay")
        Me.lblWeekDay.Name = "lblWeekDay"
        '
        'lbWeekDay
        '
        Me.lbWeekDay.CheckOnClick = True
        resources.ApplyResources(Me.lbWeekDay, "lbWeekDay")
        Me.lbWeekDay.FormattingEnabled = True
        Me.lbWeekDay.Name = "lbWeekDay"
        '
        'lblID
        '
        Me.lblID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.lblID, "lblID")
        Me.lblID.Name = "lblID"
        '
        'lblNome
        '
        resources.ApplyResources(Me.lblNome, "lblNome")
        Me.lblNome.Name = "lblNome"
        '
        'lblDescrizione
        '
        resources.ApplyResources(Me.lblDescrizione, "lblDescrizione")
        Me.lblDescrizione.Name = "lblDescrizione"
        '
        'lbTimes
        '
        resources.ApplyResources(Me.lbTimes, "lbTimes")
        Me.lbTimes.FormatString = "HH:mm"
        Me.lbTimes.FormattingEnabled = True
        Me.lbTimes.MultiColumn = True
        Me.lbTimes.Name = "lbTimes"
        '
        'btnAddTime
        '
        resources.ApplyResources(Me.btnAddTime, "btnAddTime")
        Me.btnAddTime.Name = "btnAddTime"
        Me.btnAddTime.UseVisualStyleBackColor = True
        '
        'btnDeleteTime
        '
        resources.ApplyResources(Me.btnDeleteTime, "btnDeleteTime")
        Me.btnDeleteTime.Name = "btnDeleteTime"
        Me.btnDeleteTime.UseVisualStyleBackColor = True
        '
        'tpTime
        '
        resources.ApplyResources(Me.tpTime, "tpTime")
        Me.tpTime.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.tpTime.Name = "tpTime"
        Me.tpTime.ShowUpDown = True
        Me.tpTime.Value = New Date(2000, 1, 1, 0, 0, 0, 0)
        '
        'chkAllDays
        '
        resources.ApplyResources(Me.chkAllDays, "chkAllDays")
        Me.chkAllDays.Name = "chkAllDays"
        '
        'lblAllDays
        '
        resources.ApplyResources(Me.lblAllDays, "lblAllDays")
        Me.lblAllDays.Name = "lblAllDays"
        '
        'tpTime1
        '
        resources.ApplyResources(Me.tpTime1, "tpTime1")
        Me.tpTime1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.tpTime1.Name = "tpTime1"
        Me.tpTime1.ShowUpDown = True
        Me.tpTime1.Value = New Date(2000, 1, 1, 0, 0, 0, 0)
        '
        'btnAddTime1
        '
        resources.ApplyResources(Me.btnAddTime1, "btnAddTime1")
        Me.btnAddTime1.Name = "btnAddTime1"
        Me.btnAddTime1.UseVisualStyleBackColor = True
        '
        'tpTime3
        '
        resources.ApplyResources(Me.tpTime3, "tpTime3")
        Me.tpTime3.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.tpTime3.Name = "tpTime3"
        Me.tpTime3.ShowUpDown = True
        Me.tpTime3.Value = New Date(2000, 1, 1, 0, 0, 0, 0)
        '
        'btnAddTime3
        '
        resources.ApplyResources(Me.btnAddTime3, "btnAddTime3")
        Me.btnAddTime3.Name = "btnAddTime3"
        Me.btnAddTime3.UseVisualStyleBackColor = True
        '
        'tpTime6
        '
        resources.ApplyResources(Me.tpTime6, "tpTime6")
        Me.tpTime6.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.tpTime6.Name = "tpTime6"
        Me.tpTime6.ShowUpDown = True
        Me.tpTime6.Value = New Date(2000, 1, 1, 0, 0, 0, 0)
        '
        'btnAddTime6
        '
        resources.ApplyResources(Me.btnAddTime6, "btnAddTime6")
        Me.btnAddTime6.Name = "btnAddTime6"
        Me.btnAddTime6.UseVisualStyleBackColor = True
        '
        'gbOrarioSpecifico
        '
        Me.gbOrarioSpecifico.Controls.Add(Me.lbWeekDay)
        Me.gbOrarioSpecifico.Controls.Add(Me.tpTime6)
        Me.gbOrarioSpecifico.Controls.Add(Me.chkAllDays)
        Me.gbOrarioSpecifico.Controls.Add(Me.btnAddTime6)
        Me.gbOrarioSpecifico.Controls.Add(Me.lblAllDays)
        Me.gbOrarioSpecifico.Controls.Add(Me.tpTime3)
        Me.gbOrarioSpecifico.Controls.Add(Me.lblWeekDay)
        Me.gbOrarioSpecifico.Controls.Add(Me.btnAddTime3)
        Me.gbOrarioSpecifico.Controls.Add(Me.lbMonthDay)
        Me.gbOrarioSpecifico.Controls.Add(Me.tpTime1)
        Me.gbOrarioSpecifico.Controls.Add(Me.lblMonthDay)
        Me.gbOrarioSpecifico.Controls.Add(Me.btnAddTime1)
        Me.gbOrarioSpecifico.Controls.Add(Me.lbTimes)
        Me.gbOrarioSpecifico.Controls.Add(Me.tpTime)
        Me.gbOrarioSpecifico.Controls.Add(Me.btnAddTime)
        Me.gbOrarioSpecifico.Controls.Add(Me.btnDeleteTime)
        resources.ApplyResources(Me.gbOrarioSpecifico, "gbOrarioSpecifico")
        Me.gbOrarioSpecifico.Name = "gbOrarioSpecifico"
        Me.gbOrarioSpecifico.TabStop = False
        '
        'gbOrarioRipetitivo
        '
        Me.gbOrarioRipetitivo.Controls.Add(Me.txtIntervalloMinuti)
        Me.gbOrarioRipetitivo.Controls.Add(Me.chkSempre)
        Me.gbOrarioRipetitivo.Controls.Add(Me.chkIntervalloMinuti)
        Me.gbOrarioRipetitivo.Controls.Add(Me.lblMinuti)
        resources.ApplyResources(Me.gbOrarioRipetitivo, "gbOrarioRipetitivo")
        Me.gbOrarioRipetitivo.Name = "gbOrarioRipetitivo"
        Me.gbOrarioRipetitivo.TabStop = False
        '
        'chkSempre
        '
        resources.ApplyResources(Me.chkSempre, "chkSempre")
        Me.chkSempre.Name = "chkSempre"
        '
        'chkIntervalloMinuti
        '
        resources.ApplyResources(Me.chkIntervalloMinuti, "chkIntervalloMinuti")
        Me.chkIntervalloMinuti.Name = "chkIntervalloMinuti"
        '
        'lblMinuti
        '
        resources.ApplyResources(Me.lblMinuti, "lblMinuti")
        Me.lblMinuti.Name = "lblMinuti"
        '
        'frmSchedule
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnAnnulla
        Me.Controls.Add(Me.gbOrarioRipetitivo)
        Me.Controls.Add(Me.gbOrarioSpecifico)
        Me.Controls.Add(Me.btnLast)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.lblPosition)
        Me.Controls.Add(Me.lblID)
        Me.Controls.Add(Me.btnPrev)
        Me.Controls.Add(Me.txtNome)
        Me.Controls.Add(Me.lblNome)
        Me.Controls.Add(Me.btnFirst)
        Me.Controls.Add(Me.btnApplica)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.txtDescrizione)
        Me.Controls.Add(Me.btnAnnulla)
        Me.Controls.Add(Me.lblDescrizione)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSchedule"
        Me.ShowInTaskbar = False
        Me.Tag = ""
        CType(Me.txtIntervalloMinuti, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbOrarioSpecifico.ResumeLayout(False)
        Me.gbOrarioRipetitivo.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents txtNome As Landador.Controlli.RegExTextBox2
    Friend WithEvents lblNome As System.Windows.Forms.Label
    Friend WithEvents txtDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents lblDescrizione As System.Windows.Forms.Label
    Friend WithEvents lbWeekDay As System.Windows.Forms.CheckedListBox
    Friend WithEvents lblWeekDay As System.Windows.Forms.Label
    Friend WithEvents lblMonthDay As System.Windows.Forms.Label
    Friend WithEvents lbMonthDay As System.Windows.Forms.CheckedListBox
    Friend WithEvents lbTimes As System.Windows.Forms.ListBox
    Friend WithEvents btnAddTime As System.Windows.Forms.Button
    Friend WithEvents btnDeleteTime As System.Windows.Forms.Button
    Friend WithEvents tpTime As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkAllDays As System.Windows.Forms.CheckBox
    Friend WithEvents lblAllDays As System.Windows.Forms.Label
    Friend WithEvents tpTime1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnAddTime1 As System.Windows.Forms.Button
    Friend WithEvents tpTime3 As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnAddTime3 As System.Windows.Forms.Button
    Friend WithEvents tpTime6 As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnAddTime6 As System.Windows.Forms.Button
    Friend WithEvents gbOrarioSpecifico As Landador.Controlli.GroupBoxEx
    Friend WithEvents gbOrarioRipetitivo As Landador.Controlli.GroupBoxEx
    Friend WithEvents lblMinuti As Label
    Friend WithEvents txtIntervalloMinuti As Landador.Controlli.NumericUpDownEx
    Friend WithEvents chkSempre As CheckBox
    Friend WithEvents chkIntervalloMinuti As CheckBox
#End Region
End Class
End Namespace
