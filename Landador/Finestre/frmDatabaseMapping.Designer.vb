Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatabaseMapping
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            Me.ctlDatabase.Dispose()
            Me.ctlDlms.Dispose()
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents pnl As System.Windows.Forms.Panel
    Friend WithEvents VSplitter As System.Windows.Forms.Splitter
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
    Friend WithEvents pnlSX As System.Windows.Forms.Panel
    Friend WithEvents lblPnlSX As System.Windows.Forms.Label
    Friend WithEvents lblPnlDX As System.Windows.Forms.Label
    Friend WithEvents ctlDatabase As Landador.Database.DatabaseControl
    Friend WithEvents ctlDlms As Landador.DlmsControl
    Friend WithEvents pnlDown As System.Windows.Forms.Panel
    Friend WithEvents btnHelp As Landador.Controlli.ButtonEx2
    Friend WithEvents btnClose As Landador.Controlli.ButtonEx2
    Friend WithEvents btnDatabase As Landador.Controlli.ButtonEx2

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmDatabaseMapping))
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.pnl = New System.Windows.Forms.Panel()
        Me.pnlDX = New System.Windows.Forms.Panel()
        Me.lblPnlDX = New System.Windows.Forms.Label()
        Me.ctlDlms = New Landador.DlmsControl()
        Me.VSplitter = New System.Windows.Forms.Splitter()
        Me.pnlSX = New System.Windows.Forms.Panel()
        Me.lblPnlSX = New System.Windows.Forms.Label()
        Me.ctlDatabase = New Landador.Database.DatabaseControl()
        Me.pnlDown = New System.Windows.Forms.Panel()
        Me.btnDatabase = New Landador.Controlli.ButtonEx2()
        Me.btnHelp = New Landador.Controlli.ButtonEx2()
        Me.btnClose = New Landador.Controlli.ButtonEx2()
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        Me.pnl.SuspendLayout()
        Me.pnlDX.SuspendLayout()
        Me.pnlSX.SuspendLayout()
        Me.pnlDown.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnl
        '
        Me.pnl.Controls.Add(Me.pnlDX)
        Me.pnl.Controls.Add(Me.VSplitter)
        Me.pnl.Controls.Add(Me.pnlSX)
        resources.ApplyResources(Me.pnl, "pnl")
        Me.pnl.Name = "pnl"
        '
        'pnlDX
        '
        Me.pnlDX.Controls.Add(Me.lblPnlDX)
        Me.pnlDX.Controls.Add(Me.ctlDlms)
        resources.ApplyResources(Me.pnlDX, "pnlDX")
        Me.pnlDX.Name = "pnlDX"
        '
        'lblPnlDX
        '
        resources.ApplyResources(Me.lblPnlDX, "lblPnlDX")
        Me.lblPnlDX.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPnlDX.ForeColor = System.Drawing.Color.Blue
        Me.lblPnlDX.Name = "lblPnlDX"
        '
        'ctlDlms
        '
        resources.ApplyResources(Me.ctlDlms, "ctlDlms")
        Me.ctlDlms.GrdColumnsWidth = CType(resources.GetObject("ctlDlms.GrdColumnsWidth"), System.Collections.Generic.List(Of Integer))
        Me.ctlDlms.Name = "ctlDlms"
        Me.ctlDlms.SplitPosizion = 168
        '
        'VSplitter
        '
        resources.ApplyResources(Me.VSplitter, "VSplitter")
        Me.VSplitter.Name = "VSplitter"
        Me.VSplitter.TabStop = False
        '
        'pnlSX
        '
        Me.pnlSX.Controls.Add(Me.lblPnlSX)
        Me.pnlSX.Controls.Add(Me.ctlDatabase)
        resources.ApplyResources(Me.pnlSX, "pnlSX")
        Me.pnlSX.Name = "pnlSX"
        '
        'lblPnlSX
        '
        resources.ApplyResources(Me.lblPnlSX, "lblPnlSX")
        Me.lblPnlSX.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPnlSX.ForeColor = System.Drawing.Color.Blue
        Me.lblPnlSX.Name = "lblPnlSX"
        '
        'ctlDatabase
        '
        resources.ApplyResources(Me.ctlDatabase, "ctlDatabase")
        Me.ctlDatabase.Name = "ctlDatabase"
        '
        'pnlDown
        '
        Me.pnlDown.Controls.Add(Me.btnDatabase)
        Me.pnlDown.Controls.Add(Me.btnHelp)
        Me.pnlDown.Controls.Add(Me.btnClose)
        resources.ApplyResources(Me.pnlDown, "pnlDown")
        Me.pnlDown.Name = "pnlDown"
        '
        'btnDatabase
        '
        resources.ApplyResources(Me.btnDatabase, "btnDatabase")
        Me.btnDatabase.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.MyImageList1.SetImageList(Me.btnDatabase, CType(resources.GetObject("btnDatabase.ImageList"), Boolean))
        Me.btnDatabase.Name = "btnDatabase"
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.MyImageList1.SetImageList(Me.btnHelp, CType(resources.GetObject("btnHelp.ImageList"), Boolean))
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
        'frmDatabaseMapping
        '
        Me.AcceptButton = Me.btnClose
        resources.ApplyResources(Me, "$this")
        Me.Controls.Add(Me.pnl)
        Me.Controls.Add(Me.pnlDown)
        Me.MinimizeBox = False
        Me.Name = "frmDatabaseMapping"
        Me.ShowInTaskbar = False
        Me.Tag = "Database\Database.htm"
        Me.pnl.ResumeLayout(False)
        Me.pnlDX.ResumeLayout(False)
        Me.pnlSX.ResumeLayout(False)
        Me.pnlDown.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents pnlDX As System.Windows.Forms.Panel
End Class
End Namespace
