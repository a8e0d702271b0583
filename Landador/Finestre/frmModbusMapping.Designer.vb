Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmModbusMapping
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            Me.ctlModbusSlave.Dispose()
            Me.ctlDlms.Dispose()
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmModbusMapping))
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnl = New System.Windows.Forms.Panel()
        Me.ctlDlms = New Landador.DlmsControl()
        Me.lblPnlDX = New System.Windows.Forms.Label()
        Me.VSplitter = New System.Windows.Forms.Splitter()
        Me.pnlSX = New System.Windows.Forms.Panel()
        Me.ctlModbusSlave = New Landador.ModbusUI.ModbusSlaveControl()
        Me.lblPnlSX = New System.Windows.Forms.Label()
        Me.pnlDown = New System.Windows.Forms.Panel()
        Me.btnModbusSlave = New Landador.Controlli.ButtonEx2()
        Me.btnHelp = New Landador.Controlli.ButtonEx2()
        Me.btnClose = New Landador.Controlli.ButtonEx2()
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        Me.pnl.SuspendLayout()
        Me.pnlSX.SuspendLayout()
        Me.pnlDown.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl
        '
        Me.pnl.Controls.Add(Me.ctlDlms)
        Me.pnl.Controls.Add(Me.lblPnlDX)
        Me.pnl.Controls.Add(Me.VSplitter)
        Me.pnl.Controls.Add(Me.pnlSX)
        resources.ApplyResources(Me.pnl, "pnl")
        Me.pnl.Name = "pnl"
        '
        'ctlDlms
        '
        resources.ApplyResources(Me.ctlDlms, "ctlDlms")
        Me.ctlDlms.GrdColumnsWidth = CType(resources.GetObject("ctlDlms.GrdColumnsWidth"), System.Collections.Generic.List(Of Integer))
        Me.ctlDlms.Name = "ctlDlms"
        Me.ctlDlms.SplitPosizion = 194
        '
        'lblPnlDX
        '
        resources.ApplyResources(Me.lblPnlDX, "lblPnlDX")
        Me.lblPnlDX.ForeColor = System.Drawing.Color.Blue
        Me.lblPnlDX.Name = "lblPnlDX"
        '
        'VSplitter
        '
        resources.ApplyResources(Me.VSplitter, "VSplitter")
        Me.VSplitter.Name = "VSplitter"
        Me.VSplitter.TabStop = False
        '
        'pnlSX
        '
        Me.pnlSX.Controls.Add(Me.ctlModbusSlave)
        Me.pnlSX.Controls.Add(Me.lblPnlSX)
        resources.ApplyResources(Me.pnlSX, "pnlSX")
        Me.pnlSX.Name = "pnlSX"
        '
        'ctlModbusSlave
        '
        resources.ApplyResources(Me.ctlModbusSlave, "ctlModbusSlave")
        Me.ctlModbusSlave.Name = "ctlModbusSlave"
        Me.ctlModbusSlave.SplitPosizion = 194
        '
        'lblPnlSX
        '
        resources.ApplyResources(Me.lblPnlSX, "lblPnlSX")
        Me.lblPnlSX.ForeColor = System.Drawing.Color.Blue
        Me.lblPnlSX.Name = "lblPnlSX"
        '
        'pnlDown
        '
        Me.pnlDown.Controls.Add(Me.btnModbusSlave)
        Me.pnlDown.Controls.Add(Me.btnHelp)
        Me.pnlDown.Controls.Add(Me.btnClose)
        resources.ApplyResources(Me.pnlDown, "pnlDown")
        Me.pnlDown.Name = "pnlDown"
        '
        'btnModbusSlave
        '
        resources.ApplyResources(Me.btnModbusSlave, "btnModbusSlave")
        Me.btnModbusSlave.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.MyImageList1.SetImageList(Me.btnModbusSlave, CType(resources.GetObject("btnModbusSlave.ImageList"), Boolean))
        Me.btnModbusSlave.Name = "btnModbusSlave"
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.Name = "btnHelp"
        '
        'btnClose
        '
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.MyImageList1.SetImageList(Me.btnClose, CType(resources.GetObject("btnClose.ImageList"), Boolean))
        Me.btnClose.Name = "btnClose"
        '
        'MyImageList1
        '
        '
        'frmModbusMapping
        '
        Me.AcceptButton = Me.btnClose
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.pnl)
        Me.Controls.Add(Me.pnlDown)
        Me.MinimizeBox = False
        Me.Name = "frmModbusMapping"
        Me.ShowInTaskbar = False
        Me.Tag = "MBS\ModbusSlave.htm"
        Me.pnl.ResumeLayout(False)
        Me.pnlSX.ResumeLayout(False)
        Me.pnlDown.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents pnl As System.Windows.Forms.Panel
    Friend WithEvents VSplitter As System.Windows.Forms.Splitter
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
    Friend WithEvents pnlSX As System.Windows.Forms.Panel
    Friend WithEvents lblPnlSX As System.Windows.Forms.Label
    Friend WithEvents lblPnlDX As System.Windows.Forms.Label
    Friend WithEvents ctlModbusSlave As Landador.ModbusUI.ModbusSlaveControl
    Friend WithEvents ctlDlms As Landador.DlmsControl
    Friend WithEvents pnlDown As System.Windows.Forms.Panel
    Friend WithEvents btnHelp As Landador.Controlli.ButtonEx2
    Friend WithEvents btnClose As Landador.Controlli.ButtonEx2
    Friend WithEvents btnModbusSlave As Landador.Controlli.ButtonEx2

End Class
End Namespace
