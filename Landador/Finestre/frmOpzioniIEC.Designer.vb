Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOpzioniIEC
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOpzioniIEC))
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmbMaxRetriesOnLRCError = New Landador.Controlli.ComboBoxEx2()
        Me.cmbComandoScritturaIEC = New Landador.Controlli.ComboBoxEx2()
        Me.cmbData = New Landador.Controlli.ComboBoxEx2()
        Me.cmbTime = New Landador.Controlli.ComboBoxEx2()
        Me.cmbTimeShort = New Landador.Controlli.ComboBoxEx2()
        Me.lblDataLbl = New System.Windows.Forms.Label()
        Me.lblTimeLbl = New System.Windows.Forms.Label()
        Me.lblDateTimeLbl = New System.Windows.Forms.Label()
        Me.lblRetries = New System.Windows.Forms.Label()
        Me.txtDelayBetweenMessages = New Landador.Controlli.NumericUpDownEx()
        Me.lblDelayBetweenMessages = New System.Windows.Forms.Label()
        Me.NavigationBar = New Landador.Controlli.NavigationBar()
        Me.lblMs = New System.Windows.Forms.Label()
        Me.lblSleepAfterSetMode = New System.Windows.Forms.Label()
        Me.txtSleepAfterSetMode = New Landador.Controlli.NumericUpDownEx()
        Me.lblTimeShort = New System.Windows.Forms.Label()
        Me.lblDateTimeLblShort = New System.Windows.Forms.Label()
        Me.cmbDateTimeFormat = New Landador.Controlli.ComboBoxEx2()
        Me.cmbDateTimeFormatShort = New Landador.Controlli.ComboBoxEx2()
        Me.gbFormatoIEC = New Landador.Controlli.GroupBoxEx()
        Me.lblComandoScritturaIEC = New System.Windows.Forms.Label()
        CType(Me.txtDelayBetweenMessages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtSleepAfterSetMode, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbFormatoIEC.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbMaxRetriesOnLRCError
        '
        resources.ApplyResources(Me.cmbMaxRetriesOnLRCError, "cmbMaxRetriesOnLRCError")
        Me.cmbMaxRetriesOnLRCError.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMaxRetriesOnLRCError.Name = "cmbMaxRetriesOnLRCError"
        Me.TT.SetToolTip(Me.cmbMaxRetriesOnLRCError, resources.GetString("cmbMaxRetriesOnLRCError.ToolTip"))
        '
        'cmbComandoScritturaIEC
        '
        resources.ApplyResources(Me.cmbComandoScritturaIEC, "cmbComandoScritturaIEC")
        Me.cmbComandoScritturaIEC.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbComandoScritturaIEC.Name = "cmbComandoScritturaIEC"
        '
        'cmbData
        '
        resources.ApplyResources(Me.cmbData, "cmbData")
        Me.cmbData.Name = "cmbData"
        '
        'cmbTime
        '
        resources.ApplyResources(Me.cmbTime, "cmbTime")
        Me.cmbTime.Name = "cmbTime"
        '
        'cmbTimeShort
        '
        resources.ApplyResources(Me.cmbTimeShort, "cmbTimeShort")
        Me.cmbTimeShort.Name = "cmbTimeShort"
        '
        'lblDataLbl
        '
        resources.ApplyResources(Me.lblDataLbl, "lblDataLbl")
        Me.lblDataLbl.Name = "lblDataLbl"
        '
        'lblTimeLbl
        '
        resources.ApplyResources(Me.lblTimeLbl, "lblTimeLbl")
        Me.lblTimeLbl.Name = "lblTimeLbl"
        '
        'lblDateTimeLbl
        '
        resources.ApplyResources(Me.lblDateTimeLbl, "lblDateTimeLbl")
        Me.lblDateTimeLbl.Name = "lblDateTimeLbl"
        '
        'lblRetries
        '
        resources.ApplyResources(Me.lblRetries, "lblRetries")
        Me.lblRetries.Name = "lblRetries"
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
        'NavigationBar
        '
        resources.ApplyResources(Me.NavigationBar, "NavigationBar")
        Me.NavigationBar.Name = "NavigationBar"
        Me.NavigationBar.NavigationBarVisible = False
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
        'lblTimeShort
        '
        resources.ApplyResources(Me.lblTimeShort, "lblTimeShort")
        Me.lblTimeShort.Name = "lblTimeShort"
        '
        'lblDateTimeLblShort
        '
        resources.ApplyResources(Me.lblDateTimeLblShort, "lblDateTimeLblShort")
        Me.lblDateTimeLblShort.Name = "lblDateTimeLblShort"
        '
        'cmbDateTimeFormat
        '
        resources.ApplyResources(Me.cmbDateTimeFormat, "cmbDateTimeFormat")
        Me.cmbDateTimeFormat.Name = "cmbDateTimeFormat"
        '
        'cmbDateTimeFormatShort
        '
        resources.ApplyResources(Me.cmbDateTimeFormatShort, "cmbDateTimeFormatShort")
        Me.cmbDateTimeFormatShort.Name = "cmbDateTimeFormatShort"
        '
        'gbFormatoIEC
        '
        resources.ApplyResources(Me.gbFormatoIEC, "gbFormatoIEC")
        Me.gbFormatoIEC.Controls.Add(Me.lblDataLbl)
        Me.gbFormatoIEC.Controls.Add(Me.cmbDateTimeFormatShort)
        Me.gbFormatoIEC.Controls.Add(Me.lblTimeLbl)
        Me.gbFormatoIEC.Controls.Add(Me.cmbDateTimeFormat)
        Me.gbFormatoIEC.Controls.Add(Me.lblDateTimeLbl)
        Me.gbFormatoIEC.Controls.Add(Me.lblDateTimeLblShort)
        Me.gbFormatoIEC.Controls.Add(Me.cmbData)
        Me.gbFormatoIEC.Controls.Add(Me.cmbTimeShort)
        Me.gbFormatoIEC.Controls.Add(Me.cmbTime)
        Me.gbFormatoIEC.Controls.Add(Me.lblTimeShort)
        Me.gbFormatoIEC.Name = "gbFormatoIEC"
        Me.gbFormatoIEC.TabStop = False
        '
        'lblComandoScritturaIEC
        '
        resources.ApplyResources(Me.lblComandoScritturaIEC, "lblComandoScritturaIEC")
        Me.lblComandoScritturaIEC.Name = "lblComandoScritturaIEC"
        '
        'frmOpzioniIEC
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cmbComandoScritturaIEC)
        Me.Controls.Add(Me.lblComandoScritturaIEC)
        Me.Controls.Add(Me.gbFormatoIEC)
        Me.Controls.Add(Me.lblMs)
        Me.Controls.Add(Me.lblSleepAfterSetMode)
        Me.Controls.Add(Me.txtSleepAfterSetMode)
        Me.Controls.Add(Me.NavigationBar)
        Me.Controls.Add(Me.txtDelayBetweenMessages)
        Me.Controls.Add(Me.lblDelayBetweenMessages)
        Me.Controls.Add(Me.cmbMaxRetriesOnLRCError)
        Me.Controls.Add(Me.lblRetries)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOpzioniIEC"
        Me.ShowInTaskbar = False
        Me.Tag = "Dispositivi.htm"
        CType(Me.txtDelayBetweenMessages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtSleepAfterSetMode, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbFormatoIEC.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents lblDataLbl As System.Windows.Forms.Label
    Friend WithEvents lblTimeLbl As System.Windows.Forms.Label
    Friend WithEvents lblDateTimeLbl As System.Windows.Forms.Label
    Friend WithEvents cmbMaxRetriesOnLRCError As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblRetries As System.Windows.Forms.Label
    Friend WithEvents txtDelayBetweenMessages As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblDelayBetweenMessages As System.Windows.Forms.Label
    Friend WithEvents NavigationBar As Landador.Controlli.NavigationBar
    Friend WithEvents lblMs As System.Windows.Forms.Label
    Friend WithEvents lblSleepAfterSetMode As System.Windows.Forms.Label
    Friend WithEvents txtSleepAfterSetMode As Landador.Controlli.NumericUpDownEx
    Friend WithEvents cmbData As Landador.Controlli.ComboBoxEx2
    Friend WithEvents cmbTime As Landador.Controlli.ComboBoxEx2
    Friend WithEvents cmbTimeShort As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblTimeShort As System.Windows.Forms.Label
    Friend WithEvents lblDateTimeLblShort As System.Windows.Forms.Label
    Friend WithEvents cmbDateTimeFormat As Landador.Controlli.ComboBoxEx2
    Friend WithEvents cmbDateTimeFormatShort As Landador.Controlli.ComboBoxEx2
    Friend WithEvents gbFormatoIEC As Landador.Controlli.GroupBoxEx
    Friend WithEvents cmbComandoScritturaIEC As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblComandoScritturaIEC As System.Windows.Forms.Label
End Class
End Namespace
