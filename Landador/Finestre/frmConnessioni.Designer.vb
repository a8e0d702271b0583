Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class frmConnessioni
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
    Friend WithEvents txtNome As Landador.Controlli.RegExTextBox2
    Friend WithEvents txtDescrizione As System.Windows.Forms.TextBox
    Friend WithEvents lblDescrizione As System.Windows.Forms.Label
    Friend WithEvents lblTipoConnessione As System.Windows.Forms.Label
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents lblWatchTime As System.Windows.Forms.Label
    Friend WithEvents cmbTipoConnessione As Landador.Controlli.ComboBoxEx2
    Friend WithEvents cmbPortaCOM As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblPortaCOM As System.Windows.Forms.Label
    Friend WithEvents txtWatchTime As Landador.Controlli.NumericUpDownEx
    Friend WithEvents txtReadIntervalTimeout As Landador.Controlli.NumericUpDownEx
    Friend WithEvents lblReadIntervalTimeout As System.Windows.Forms.Label
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
    Friend WithEvents txtRemotePort As Controlli.NumericUpDownEx
    Friend WithEvents lblRemotePort As System.Windows.Forms.Label
    Friend WithEvents txtRemoteHost As Controlli.RegExTextBox2
    Friend WithEvents lblRemoteHost As System.Windows.Forms.Label
    Friend WithEvents lblAttivo As System.Windows.Forms.Label
    Friend WithEvents chkAttivo As System.Windows.Forms.CheckBox
    Friend WithEvents txtDelayBetweenDevices As Controlli.NumericUpDownEx
    Friend WithEvents lblDelayBetweenDevices As System.Windows.Forms.Label

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmConnessioni))
        Me.lblNome = New System.Windows.Forms.Label()
        Me.txtNome = New Landador.Controlli.RegExTextBox2()
        Me.txtDescrizione = New System.Windows.Forms.TextBox()
        Me.lblDescrizione = New System.Windows.Forms.Label()
        Me.lblTipoConnessione = New System.Windows.Forms.Label()
        Me.cmbTipoConnessione = New Landador.Controlli.ComboBoxEx2()
        Me.cmbPortaCOM = New Landador.Controlli.ComboBoxEx2()
        Me.lblWatchTime = New System.Windows.Forms.Label()
        Me.lblPortaCOM = New System.Windows.Forms.Label()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtWatchTime = New Landador.Controlli.NumericUpDownEx()
        Me.txtReadIntervalTimeout = New Landador.Controlli.NumericUpDownEx()
        Me.txtRemotePort = New Landador.Controlli.NumericUpDownEx()
        Me.txtRemoteHost = New Landador.Controlli.RegExTextBox2()
        Me.chkAttivo = New System.Windows.Forms.CheckBox()
        Me.txtDelayBetweenDevices = New Landador.Controlli.NumericUpDownEx()
        Me.lblReadIntervalTimeout = New System.Windows.Forms.Label()
        Me.lblRemotePort = New System.Windows.Forms.Label()
        Me.lblRemoteHost = New System.Windows.Forms.Label()
        Me.lblAttivo = New System.Windows.Forms.Label()
        Me.lblDelayBetweenDevices = New System.Windows.Forms.Label()
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        Me.NavigationBar = New Landador.Controlli.NavigationBar()
        CType(Me.txtWatchTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtReadIntervalTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRemotePort, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtDelayBetweenDevices, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblNome
        '
        resources.ApplyResources(Me.lblNome, "lblNome")
        Me.lblNome.Name = "lblNome"
        '
        'txtNome
        '
        Me.txtNome.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtNome, "txtNome")
        Me.txtNome.Name = "txtNome"
        Me.txtNome.Pattern = "^((\w{1,32}))$"
        Me.txtNome.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.NomeConnessione
        Me.txtNome.RegExType = Landador.RegularExpressions.RegExp.Patterns.NomeConnessione
        Me.TT.SetToolTip(Me.txtNome, resources.GetString("txtNome.ToolTip"))
        '
        'txtDescrizione
        '
        resources.ApplyResources(Me.txtDescrizione, "txtDescrizione")
        Me.txtDescrizione.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtDescrizione.Name = "txtDescrizione"
        Me.TT.SetToolTip(Me.txtDescrizione, resources.GetString("txtDescrizione.ToolTip"))
        '
        'lblDescrizione
        '
        resources.ApplyResources(Me.lblDescrizione, "lblDescrizione")
        Me.lblDescrizione.Name = "lblDescrizione"
        '
        'lblTipoConnessione
        '
        resources.ApplyResources(Me.lblTipoConnessione, "lblTipoConnessione")
        Me.lblTipoConnessione.Name = "lblTipoConnessione"
        '
        'cmbTipoConnessione
        '
        Me.cmbTipoConnessione.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbTipoConnessione, "cmbTipoConnessione")
        Me.cmbTipoConnessione.Name = "cmbTipoConnessione"
        Me.TT.SetToolTip(Me.cmbTipoConnessione, resources.GetString("cmbTipoConnessione.ToolTip"))
        '
        'cmbPortaCOM
        '
        resources.ApplyResources(Me.cmbPortaCOM, "cmbPortaCOM")
        Me.cmbPortaCOM.Name = "cmbPortaCOM"
        Me.TT.SetToolTip(Me.cmbPortaCOM, resources.GetString("cmbPortaCOM.ToolTip"))
        '
        'lblWatchTime
        '
        resources.ApplyResources(Me.lblWatchTime, "lblWatchTime")
        Me.lblWatchTime.Name = "lblWatchTime"
        '
        'lblPortaCOM
        '
        resources.ApplyResources(Me.lblPortaCOM, "lblPortaCOM")
        Me.lblPortaCOM.Name = "lblPortaCOM"
        '
        'txtWatchTime
        '
        resources.ApplyResources(Me.txtWatchTime, "txtWatchTime")
        Me.txtWatchTime.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.txtWatchTime.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtWatchTime.Name = "txtWatchTime"
        Me.TT.SetToolTip(Me.txtWatchTime, resources.GetString("txtWatchTime.ToolTip"))
        Me.txtWatchTime.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'txtReadIntervalTimeout
        '
        resources.ApplyResources(Me.txtReadIntervalTimeout, "txtReadIntervalTimeout")
        Me.txtReadIntervalTimeout.Maximum = New Decimal(New Integer() {600, 0, 0, 0})
        Me.txtReadIntervalTimeout.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtReadIntervalTimeout.Name = "txtReadIntervalTimeout"
        Me.TT.SetToolTip(Me.txtReadIntervalTimeout, resources.GetString("txtReadIntervalTimeout.ToolTip"))
        Me.txtReadIntervalTimeout.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'txtRemotePort
        '
        resources.ApplyResources(Me.txtRemotePort, "txtRemotePort")
        Me.txtRemotePort.Maximum = New Decimal(New Integer() {65535, 0, 0, 0})
        Me.txtRemotePort.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtRemotePort.Name = "txtRemotePort"
        Me.TT.SetToolTip(Me.txtRemotePort, resources.GetString("txtRemotePort.ToolTip"))
        Me.txtRemotePort.Value = New Decimal(New Integer() {8000, 0, 0, 0})
        '
        'txtRemoteHost
        '
        Me.txtRemoteHost.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        resources.ApplyResources(Me.txtRemoteHost, "txtRemoteHost")
        Me.txtRemoteHost.Name = "txtRemoteHost"
        Me.txtRemoteHost.Pattern = "^((\\\\[a-zA-Z]\w*\\[a-zA-Z]\w*|[a-zA-Z]\w*))$"
        Me.txtRemoteHost.RegExMsgType = Landador.RegularExpressions.RegExp.Patterns.HostStazioneLocaleORemoto
        Me.txtRemoteHost.RegExType = Landador.RegularExpressions.RegExp.Patterns.HostStazioneLocaleORemoto
        Me.TT.SetToolTip(Me.txtRemoteHost, resources.GetString("txtRemoteHost.ToolTip"))
        '
        'chkAttivo
        '
        resources.ApplyResources(Me.chkAttivo, "chkAttivo")
        Me.chkAttivo.Name = "chkAttivo"
        Me.TT.SetToolTip(Me.chkAttivo, resources.GetString("chkAttivo.ToolTip"))
        '
        'txtDelayBetweenDevices
        '
        resources.ApplyResources(Me.txtDelayBetweenDevices, "txtDelayBetweenDevices")
        Me.txtDelayBetweenDevices.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.txtDelayBetweenDevices.Name = "txtDelayBetweenDevices"
        Me.TT.SetToolTip(Me.txtDelayBetweenDevices, resources.GetString("txtDelayBetweenDevices.ToolTip"))
        '
        'lblReadIntervalTimeout
        '
        resources.ApplyResources(Me.lblReadIntervalTimeout, "lblReadIntervalTimeout")
        Me.lblReadIntervalTimeout.Name = "lblReadIntervalTimeout"
        '
        'lblRemotePort
        '
        resources.ApplyResources(Me.lblRemotePort, "lblRemotePort")
        Me.lblRemotePort.Name = "lblRemotePort"
        '
        'lblRemoteHost
        '
        resources.ApplyResources(Me.lblRemoteHost, "lblRemoteHost")
        Me.lblRemoteHost.Name = "lblRemoteHost"
        '
        'lblAttivo
        '
        resources.ApplyResources(Me.lblAttivo, "lblAttivo")
        Me.lblAttivo.Name = "lblAttivo"
        '
        'lblDelayBetweenDevices
        '
        resources.ApplyResources(Me.lblDelayBetweenDevices, "lblDelayBetweenDevices")
        Me.lblDelayBetweenDevices.Name = "lblDelayBetweenDevices"
        '
        'NavigationBar
        '
        resources.ApplyResources(Me.NavigationBar, "NavigationBar")
        Me.NavigationBar.Name = "NavigationBar"
        '
        'frmConnessioni
        '
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.NavigationBar)
        Me.Controls.Add(Me.txtDelayBetweenDevices)
        Me.Controls.Add(Me.lblDelayBetweenDevices)
        Me.Controls.Add(Me.lblAttivo)
        Me.Controls.Add(Me.chkAttivo)
        Me.Controls.Add(Me.txtRemotePort)
        Me.Controls.Add(Me.lblRemotePort)
        Me.Controls.Add(Me.txtRemoteHost)
        Me.Controls.Add(Me.lblRemoteHost)
        Me.Controls.Add(Me.txtReadIntervalTimeout)
        Me.Controls.Add(Me.lblReadIntervalTimeout)
        Me.Controls.Add(Me.txtWatchTime)
        Me.Controls.Add(Me.txtDescrizione)
        Me.Controls.Add(Me.txtNome)
        Me.Controls.Add(Me.cmbPortaCOM)
        Me.Controls.Add(Me.lblPortaCOM)
        Me.Controls.Add(Me.lblWatchTime)
        Me.Controls.Add(Me.cmbTipoConnessione)
        Me.Controls.Add(Me.lblTipoConnessione)
        Me.Controls.Add(Me.lblDescrizione)
        Me.Controls.Add(Me.lblNome)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConnessioni"
        Me.ShowInTaskbar = False
        CType(Me.txtWatchTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtReadIntervalTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRemotePort, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtDelayBetweenDevices, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents NavigationBar As Controlli.NavigationBar
End Class
End Namespace
