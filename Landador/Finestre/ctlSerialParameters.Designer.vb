Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctlSerialParameters
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctlSerialParameters))
        Me.cmbParità = New Landador.Controlli.ComboBoxEx2
        Me.lblParity = New System.Windows.Forms.Label
        Me.cmbStopBits = New Landador.Controlli.ComboBoxEx2
        Me.cmbDataBits = New Landador.Controlli.ComboBoxEx2
        Me.lblDataBits = New System.Windows.Forms.Label
        Me.cmbBaudrate = New Landador.Controlli.ComboBoxEx2
        Me.lblBaudrate = New System.Windows.Forms.Label
        Me.lblStopBits = New System.Windows.Forms.Label
        Me.gbSerialParameters = New Landador.Controlli.GroupBoxEx
        Me.gbSerialParameters.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbParità
        '
        Me.cmbParità.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbParità, "cmbParità")
        Me.cmbParità.Name = "cmbParità"
        '
        'lblParity
        '
        resources.ApplyResources(Me.lblParity, "lblParity")
        Me.lblParity.Name = "lblParity"
        '
        'cmbStopBits
        '
        resources.ApplyResources(Me.cmbStopBits, "cmbStopBits")
        Me.cmbStopBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStopBits.Name = "cmbStopBits"
        '
        'cmbDataBits
        '
        resources.ApplyResources(Me.cmbDataBits, "cmbDataBits")
        Me.cmbDataBits.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDataBits.Name = "cmbDataBits"
        '
        'lblDataBits
        '
        resources.ApplyResources(Me.lblDataBits, "lblDataBits")
        Me.lblDataBits.Name = "lblDataBits"
        '
        'cmbBaudrate
        '
        Me.cmbBaudrate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        resources.ApplyResources(Me.cmbBaudrate, "cmbBaudrate")
        Me.cmbBaudrate.Name = "cmbBaudrate"
        '
        'lblBaudrate
        '
        resources.ApplyResources(Me.lblBaudrate, "lblBaudrate")
        Me.lblBaudrate.Name = "lblBaudrate"
        '
        'lblStopBits
        '
        resources.ApplyResources(Me.lblStopBits, "lblStopBits")
        Me.lblStopBits.Name = "lblStopBits"
        '
        'gbSerialParameters
        '
        Me.gbSerialParameters.Controls.Add(Me.cmbBaudrate)
        Me.gbSerialParameters.Controls.Add(Me.cmbParità)
        Me.gbSerialParameters.Controls.Add(Me.lblStopBits)
        Me.gbSerialParameters.Controls.Add(Me.lblParity)
        Me.gbSerialParameters.Controls.Add(Me.lblBaudrate)
        Me.gbSerialParameters.Controls.Add(Me.cmbStopBits)
        Me.gbSerialParameters.Controls.Add(Me.lblDataBits)
        Me.gbSerialParameters.Controls.Add(Me.cmbDataBits)
        resources.ApplyResources(Me.gbSerialParameters, "gbSerialParameters")
        Me.gbSerialParameters.Name = "gbSerialParameters"
        Me.gbSerialParameters.TabStop = False
        '
        'ctlSerialParameters
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.gbSerialParameters)
        Me.Name = "ctlSerialParameters"
        Me.gbSerialParameters.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents cmbParità As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblParity As System.Windows.Forms.Label
    Friend WithEvents cmbStopBits As Landador.Controlli.ComboBoxEx2
    Friend WithEvents cmbDataBits As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblDataBits As System.Windows.Forms.Label
    Friend WithEvents cmbBaudrate As Landador.Controlli.ComboBoxEx2
    Friend WithEvents lblBaudrate As System.Windows.Forms.Label
    Friend WithEvents lblStopBits As System.Windows.Forms.Label
    Friend WithEvents gbSerialParameters As Landador.Controlli.GroupBoxEx

End Class
End Namespace
