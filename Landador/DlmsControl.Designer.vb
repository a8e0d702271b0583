<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DlmsControl
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                'Cleanup
                mConnessione = Nothing
                mDispositivo = Nothing
                bsIVariable.DataSource = Nothing
                For Each TnConnection As TreeNode In TV.Nodes
                    For Each TnDevice As TreeNode In TnConnection.Nodes
                        CType(TnDevice, Finestre.NodoDispositivo).Dispose()

                    Next
                    CType(TnConnection, Finestre.NodoConnessione).Dispose()

                Next

                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DlmsControl))
        Me.TV = New System.Windows.Forms.TreeView()
        Me.MyImageList1 = New Landador.Controlli.IconImageList()
        Me.VSplitter = New System.Windows.Forms.Splitter()
        Me.grd = New C1.Win.FlexGrid.C1FlexGrid()
        Me.pnlDX = New System.Windows.Forms.Panel()
        Me.pnlSX = New System.Windows.Forms.Panel()
        Me.bsIVariable = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.grd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDX.SuspendLayout()
        Me.pnlSX.SuspendLayout()
        CType(Me.bsIVariable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TV
        '
        Me.TV.AllowDrop = True
        Me.TV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TV.FullRowSelect = True
        Me.TV.HideSelection = False
        Me.TV.ImageKey = "Disconnesso"
        Me.MyImageList1.SetImageList(Me.TV, True)
        Me.TV.Indent = 19
        Me.TV.ItemHeight = 16
        Me.TV.Location = New System.Drawing.Point(4, 0)
        Me.TV.Name = "TV"
        Me.TV.SelectedImageKey = "Disconnesso"
        Me.TV.Size = New System.Drawing.Size(160, 333)
        Me.TV.TabIndex = 2
        '
        'MyImageList1
        '
        '
        'VSplitter
        '
        Me.VSplitter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.VSplitter.Location = New System.Drawing.Point(168, 0)
        Me.VSplitter.Name = "VSplitter"
        Me.VSplitter.Size = New System.Drawing.Size(5, 333)
        Me.VSplitter.TabIndex = 16
        Me.VSplitter.TabStop = False
        '
        'grd
        '
        Me.grd.AllowDragging = C1.Win.FlexGrid.AllowDraggingEnum.None
        Me.grd.AllowEditing = False
        Me.grd.AllowSorting = C1.Win.FlexGrid.AllowSortingEnum.None
        Me.grd.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grd.AutoGenerateColumns = False
        Me.grd.BorderStyle = C1.Win.FlexGrid.Util.BaseControls.BorderStyleEnum.FixedSingle
        Me.grd.ColumnInfo = resources.GetString("grd.ColumnInfo")
        Me.grd.DataSource = Me.bsIVariable
        Me.grd.DropMode = C1.Win.FlexGrid.DropModeEnum.Manual
        Me.grd.ExtendLastCol = True
        Me.grd.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.grd.Location = New System.Drawing.Point(4, 0)
        Me.grd.Margin = New System.Windows.Forms.Padding(0)
        Me.grd.Name = "grd"
        Me.grd.Rows.Count = 1
        Me.grd.Rows.DefaultSize = 18
        Me.grd.Rows.MaxSize = 20
        Me.grd.Rows.MinSize = 20
        Me.grd.SelectionMode = C1.Win.FlexGrid.SelectionModeEnum.ListBox
        Me.grd.Size = New System.Drawing.Size(512, 333)
        Me.grd.StyleInfo = resources.GetString("grd.StyleInfo")
        Me.grd.TabIndex = 17
        Me.grd.Tree.Style = C1.Win.FlexGrid.TreeStyleFlags.Lines
        Me.grd.VisualStyle = C1.Win.FlexGrid.VisualStyle.Office2010Blue
        '
        'pnlDX
        '
        Me.pnlDX.Controls.Add(Me.grd)
        Me.pnlDX.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlDX.Location = New System.Drawing.Point(173, 0)
        Me.pnlDX.Name = "pnlDX"
        Me.pnlDX.Size = New System.Drawing.Size(520, 333)
        Me.pnlDX.TabIndex = 18
        '
        'pnlSX
        '
        Me.pnlSX.Controls.Add(Me.TV)
        Me.pnlSX.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSX.Location = New System.Drawing.Point(0, 0)
        Me.pnlSX.Name = "pnlSX"
        Me.pnlSX.Size = New System.Drawing.Size(168, 333)
        Me.pnlSX.TabIndex = 19
        '
        'bsIVariable
        '
        Me.bsIVariable.DataSource = GetType(Landador.Driver.IVariable)
        '
        'DlmsControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.pnlDX)
        Me.Controls.Add(Me.VSplitter)
        Me.Controls.Add(Me.pnlSX)
        Me.Name = "DlmsControl"
        Me.Size = New System.Drawing.Size(693, 333)
        CType(Me.grd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDX.ResumeLayout(False)
        Me.pnlSX.ResumeLayout(False)
        CType(Me.bsIVariable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents TV As System.Windows.Forms.TreeView
    Friend WithEvents MyImageList1 As Landador.Controlli.IconImageList
    Friend WithEvents VSplitter As System.Windows.Forms.Splitter
    Friend WithEvents grd As C1.Win.FlexGrid.C1FlexGrid
    Friend WithEvents pnlDX As System.Windows.Forms.Panel
    Friend WithEvents pnlSX As System.Windows.Forms.Panel
    Friend WithEvents bsIVariable As System.Windows.Forms.BindingSource

End Class
