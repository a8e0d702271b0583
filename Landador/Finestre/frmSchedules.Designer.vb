Namespace Finestre
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSchedules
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
    Friend WithEvents btnHelp As Landador.Controlli.ButtonEx2
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents btnChiudi As Landador.Controlli.ButtonEx2
    Friend WithEvents btnNuovo As Landador.Controlli.ButtonEx2
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mai nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = _
            New System.ComponentModel.ComponentResourceManager(GetType(frmSchedules))
        Me.btnChiudi = New Landador.Controlli.ButtonEx2
        Me.btnNuovo = New Landador.Controlli.ButtonEx2
        Me.btnHelp = New Landador.Controlli.ButtonEx2
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.grid = New C1.Win.FlexGrid.C1FlexGrid
        Me.pnlDown = New System.Windows.Forms.Panel
        Me.btnElimina = New Landador.Controlli.ButtonEx2
        Me.MyImageList1 = New Landador.Controlli.IconImageList
        Me.bsSchedule = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.grid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDown.SuspendLayout()
        CType(Me.bsSchedule, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnChiudi
        '
        resources.ApplyResources(Me.btnChiudi, "btnChiudi")
        Me.btnChiudi.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnChiudi.Name = "btnChiudi"
        Me.btnChiudi.UseVisualStyleBackColor = True
        '
        'btnNuovo
        '
        resources.ApplyResources(Me.btnNuovo, "btnNuovo")
        Me.btnNuovo.Name = "btnNuovo"
        Me.btnNuovo.UseVisualStyleBackColor = True
        '
        'btnHelp
        '
        resources.ApplyResources(Me.btnHelp, "btnHelp")
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'grid
        '
        Me.grid.AllowDragging = C1.Win.FlexGrid.AllowDraggingEnum.None
        Me.grid.AllowEditing = False
        Me.grid.AutoGenerateColumns = False
        Me.grid.BorderStyle = C1.Win.FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        resources.ApplyResources(Me.grid, "grid")
        Me.grid.DataSource = Me.bsSchedule
        Me.grid.DrawMode = C1.Win.FlexGrid.DrawModeEnum.OwnerDraw
        Me.grid.ExtendLastCol = True
        Me.grid.FocusRect = C1.Win.FlexGrid.FocusRectEnum.Heavy
        Me.grid.Name = "grid"
        Me.grid.Rows.Count = 1
        Me.grid.Rows.DefaultSize = 18
        Me.grid.SelectionMode = C1.Win.FlexGrid.SelectionModeEnum.Row
        Me.grid.StyleInfo = resources.GetString("grid.StyleInfo")
        Me.grid.VisualStyle = C1.Win.FlexGrid.VisualStyle.Office2010Blue
        '
        'pnlDown
        '
        Me.pnlDown.Controls.Add(Me.btnElimina)
        Me.pnlDown.Controls.Add(Me.btnChiudi)
        Me.pnlDown.Controls.Add(Me.btnNuovo)
        Me.pnlDown.Controls.Add(Me.btnHelp)
        resources.ApplyResources(Me.pnlDown, "pnlDown")
        Me.pnlDown.Name = "pnlDown"
        '
        'btnElimina
        '
        resources.ApplyResources(Me.btnElimina, "btnElimina")
        Me.btnElimina.Name = "btnElimina"
        Me.btnElimina.UseVisualStyleBackColor = True
        '
        'MyImageList1
        '
        '
        'bsSchedule
        '
        Me.bsSchedule.DataSource = GetType(Landador.Driver.Schedule)
        '
        'frmSchedules
        '
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnChiudi
        Me.Controls.Add(Me.grid)
        Me.Controls.Add(Me.pnlDown)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSchedules"
        Me.ShowInTaskbar = False
        Me.Tag = ""
        CType(Me.grid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDown.ResumeLayout(False)
        CType(Me.bsSchedule, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grid As C1.Win.FlexGrid.C1FlexGrid
    Friend WithEvents pnlDown As System.Windows.Forms.Panel
    Friend WithEvents bsSchedule As System.Windows.Forms.BindingSource
    Friend WithEvents btnElimina As System.Windows.Forms.Button

End Class
End Namespace
