''' <summary>
''' A user control that pairs a tree of connections and their devices with a grid of variables for
''' the selected node, from which selected rows can be dragged out as a list of IVariable. UpdateTV
''' rebuilds the tree and selects a first node, which raises AfterSelect; that handler records the
''' current connection and device and calls toFrm, which refills mVariabili and rebinds bsIVariable,
''' while GetUnboundValue supplies the name and address cells. The grid mouse handlers share
''' mCheckingDrag and mPtDown to tell a click on an already selected row from the start of a drag.
''' The tree handlers share mClicks so that a double-click does not expand or collapse a node.
''' </summary>
Public Class DlmsControl

    Public Sub New()

        ' Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent().

    End Sub

    ''' <summary>
    ''' The menu assigned to this control is attached to the tree view, so it opens over the tree
    ''' and not over the grid.
    ''' </summary>
    Public Overrides Property ContextMenuStrip As System.Windows.Forms.ContextMenuStrip
        Get
            Return TV.ContextMenuStrip
        End Get
        Set(value As System.Windows.Forms.ContextMenuStrip)
            TV.ContextMenuStrip = value
        End Set
    End Property

    ''' <summary>
    ''' Set by TV_AfterSelect and reset to Nothing on every new selection.
    ''' </summary>
    Private mConnessione As Driver.Connessione = Nothing
    Public ReadOnly Property Connessione As Driver.Connessione
        Get
            Return mConnessione
        End Get
    End Property

    ''' <summary>
    ''' Stays Nothing when a connection node is selected; set for device and property nodes.
    ''' </summary>
    Private mDispositivo As Driver.Dispositivo = Nothing
    Public ReadOnly Property Dispositivo As Driver.Dispositivo
        Get
            Return mDispositivo
        End Get
    End Property

    Public Property SplitPosizion As Integer
        Get
            Return VSplitter.SplitPosition
        End Get
        Set(value As Integer)
            VSplitter.SplitPosition = value
        End Set
    End Property

    ''' <summary>
    ''' Widths go by column index. The setter applies only as many as both sides have, e.g. three
    ''' widths on a four-column grid leave the fourth unchanged, and extra widths are ignored.
    ''' </summary>
    Public Property GrdColumnsWidth As List(Of Integer)
        Get
            Dim w As New List(Of Integer)
            For i As Integer = 0 To grd.Cols.Count - 1
                w.Add(grd.Cols(i).Width)
            Next
            Return w
        End Get
        Set(value As List(Of Integer))
            For i As Integer = 0 To Math.Min(grd.Cols.Count, value.Count) - 1
                grd.Cols(i).Width = value(i)
            Next
        End Set
    End Property
    Private Sub setGridCaptionName()
        With grd
            .Cols(grdCols.Name).Caption = Risorse.TestiComuni.Nome
            .Cols(grdCols.Indirizzo).Caption = Risorse.TestiComuni.Indirizzo
            .Cols(grdCols.TipoDati).Caption = Risorse.TestiComuni.TipoDato
            .Cols(grdCols.Description).Caption = Risorse.TestiComuni.Descrizione
        End With
    End Sub
    ''' <summary>
    ''' Values are used directly as grid column indices, so their order must match the grid's column
    ''' layout.
    ''' </summary>
    Private Enum grdCols
        Name
        Indirizzo
        TipoDati
        Description
    End Enum

    ''' <summary>
    ''' Each device node gets exactly one NodoProperty child, placed under it before the device is
    ''' added to its connection.
    ''' </summary>
    Public Sub UpdateTV(ByVal connessioni As Driver.Connessioni)
        Dim TnConnection As TreeNode
        Dim TnDevice As TreeNode
        Dim TnProperty As TreeNode

        setGridCaptionName()

        TV.BeginUpdate()
        TV.Nodes.Clear()
        For Each connessione As Driver.Connessione In connessioni
            TnConnection = New Finestre.NodoConnessione(connessione)
            TV.Nodes.Add(TnConnection)

            For Each dispositivo As Driver.Dispositivo In connessione.Dispositivi
                TnDevice = New Finestre.NodoDispositivo(dispositivo)
                TnProperty = New Finestre.NodoProperty(dispositivo)
                TnDevice.Nodes.Add(TnProperty)
                TnConnection.Nodes.Add(TnDevice)
            Next

        Next
        TV.EndUpdate()
        TV.ExpandAll()

        ' A connection with no devices is selected itself, otherwise its first device; the
        ' selection raises AfterSelect, which fills the grid.
        If TV.Nodes.Count > 0 Then 'seleziono il primo per far vedere subito qualcosa dopo il RestartGrid...
            If TV.Nodes(0).Nodes.Count = 0 Then
                TV.SelectedNode = TV.Nodes(0)
            Else
                TV.SelectedNode = TV.Nodes(0).Nodes(0)
            End If
        End If

    End Sub
    ''' <summary>
    ''' The same list instance stays bound to the grid; toFrm clears and refills it instead of
    ''' replacing it.
    ''' </summary>
    Private mVariabili As New List(Of Driver.IVariable)
    Private Sub TV_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles TV.AfterSelect
        Dim nodoSelezionato As TreeNode = TV.SelectedNode
        ' Cleared first so that a Nothing selection leaves both Nothing; in that case toFrm is not
        ' called and the grid keeps its previous rows.
        mConnessione = Nothing
        mDispositivo = Nothing
        If nodoSelezionato Is Nothing Then Return
        If TypeOf nodoSelezionato Is Finestre.NodoConnessione Then
            mConnessione = CType(nodoSelezionato, Finestre.NodoConnessione).Connessione
            toFrm(False)
        ElseIf TypeOf nodoSelezionato Is Finestre.NodoDispositivo Then
            Dim nodoD As Finestre.NodoDispositivo = CType(nodoSelezionato, Finestre.NodoDispositivo)
            mDispositivo = nodoD.Dispositivo
            mConnessione = mDispositivo.Connessione
            toFrm(False)
        ElseIf TypeOf nodoSelezionato Is Finestre.NodoProperty Then
            Dim nodoD As Finestre.NodoProperty = CType(nodoSelezionato, Finestre.NodoProperty)
            mDispositivo = nodoD.Dispositivo
            mConnessione = mDispositivo.Connessione
            toFrm(True)

        End If
    End Sub


    ''' <summary>
    ''' For a property node the grid shows only the device's status variable, with the address
    ''' column hidden. For a device node it lists the variables whose data type the converter maps
    ''' to something other than -1. For a connection node mDispositivo is Nothing, so the list stays
    ''' empty.
    ''' </summary>
    Private Sub toFrm(ByVal isProperty As Boolean)

        mVariabili.Clear()
        grd.Cols(grdCols.Indirizzo).Visible = True
        If Me.mDispositivo IsNot Nothing Then
            If isProperty Then
                grd.Cols(grdCols.Indirizzo).Visible = False
                Dim p As Driver.VarInternal = mDispositivo.VariableStatus
                mVariabili.Add(p)

            Else
                For Each v As Driver.Variabile In mDispositivo.Variabili
                    ' This is an exact type comparison, so a form derived from frmModbusMapping
                    ' would use the database converter.
                    If Me.ParentForm.GetType Is GetType(Finestre.frmModbusMapping) Then
                        If Mapping.mapUtilsModbusSlave.ConvertDataType(v.Datatype) <> -1 Then
                            mVariabili.Add(v)
                        End If
                    Else
                        If Mapping.mapUtilsDatabase.ConvertDataType(v.Datatype) <> -1 Then
                            mVariabili.Add(v)
                        End If
                    End If
                Next
            End If
        End If
        bsIVariable.DataSource = mVariabili
        ' Needed because the bound list object is unchanged, so the grid has to be told to reread
        ' its contents.
        bsIVariable.ResetBindings(False)

    End Sub
    Private Sub TV_DoubleClick(sender As Object, e As System.EventArgs) Handles tv.DoubleClick

    End Sub

    Private mClicks As Integer
    ''' <summary>
    ''' Records the click count of this press for the expand and collapse handlers. A right click
    ''' first selects the node under the pointer, so the context menu and the grid act on that node.
    ''' </summary>
    Private Sub tv_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tv.MouseDown
        mClicks = e.Clicks
        Me.ActiveControl = TV
        If TV.Nodes.Count = 0 Then Return
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim pt As New Point
            pt.X = e.X
            pt.Y = e.Y
            Dim nodo As TreeNode = TV.GetNodeAt(pt)
            If Not nodo Is Nothing Then
                TV.SelectedNode = nodo
            End If

        End If
    End Sub
    Private Sub tv_BeforeCollapse(sender As Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TV.BeforeCollapse
        ' On the second click of a double-click the toggle is cancelled, and mClicks is reset so
        ' that only one toggle is suppressed.
        If mClicks = 2 Then
            mClicks = 0
            e.Cancel = True
        End If

    End Sub
    Private Sub tv_BeforeExpand(sender As Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles TV.BeforeExpand
        If mClicks = 2 Then
            mClicks = 0
            e.Cancel = True
        End If

    End Sub

#Region "grd"
    Dim mCheckingDrag As Boolean = False
    Private mPtDown As Point = Point.Empty

    ''' <summary>
    ''' A left press on an already selected row is cancelled so the grid keeps the multi-selection
    ''' for a possible drag, and mPtDown keeps the start point. mCheckingDrag is true only in that
    ''' case.
    ''' </summary>
    Private Sub grd_BeforeMouseDown(ByVal sender As Object, ByVal e As C1.Win.FlexGrid.BeforeMouseDownEventArgs) Handles grd.BeforeMouseDown
        Dim g As C1.Win.FlexGrid.C1FlexGrid = CType(sender, C1.Win.FlexGrid.C1FlexGrid)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim row As Integer = g.MouseRow()
            If row > -1 AndAlso g.Rows(row).Selected Then
                mPtDown = New Point(e.X, e.Y)
                e.Cancel = True
            End If
        End If
        mCheckingDrag = e.Cancel
    End Sub
    Private Sub grd_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles grd.MouseMove
        Dim g As C1.Win.FlexGrid.C1FlexGrid = CType(sender, C1.Win.FlexGrid.C1FlexGrid)
        If mCheckingDrag Then
            Dim deltaX = Math.Abs(mPtDown.X - e.X)
            Dim deltaY = Math.Abs(mPtDown.Y - e.Y)
            ' Sum of horizontal and vertical movement: moving 3 right and 3 down gives 6 and
            ' starts the drag, while 2 and 3 gives 5 and does not.
            If deltaX + deltaY > 5 Then
                Dim altro As New List(Of Driver.IVariable)
                For Each r As C1.Win.FlexGrid.Row In g.Rows.Selected
                    altro.Add(CType(r.DataSource, Driver.IVariable))
                Next
                Me.DoDragDrop(altro, DragDropEffects.Move)
                mCheckingDrag = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' If no drag started, the cancelled click is applied here: with Ctrl or Shift held the row's
    ''' selection is toggled, otherwise it becomes the current row.
    ''' </summary>
    Private Sub grd_MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles grd.MouseUp
        If mCheckingDrag Then
            Dim g As C1.Win.FlexGrid.C1FlexGrid = CType(sender, C1.Win.FlexGrid.C1FlexGrid)
            Dim row As Integer = g.MouseRow
            If (Control.ModifierKeys And (Keys.Control Or Keys.Shift)) Then
                g.Rows(row).Selected = Not g.Rows(row).Selected
            Else
                g.Row = row
            End If
            mCheckingDrag = False
        End If
    End Sub
#End Region
#Region "Grid Dispositivi Slave"
    Private Sub grdInternal_GetUnboundValue(ByVal sender As Object, ByVal e As C1.Win.FlexGrid.UnboundValueEventArgs) Handles grd.GetUnboundValue
        Dim uv As Driver.IVariable = CType(grd.Rows(e.Row).DataSource, Driver.IVariable)
        Select Case e.Col
            ' Every "Property." occurrence is removed, e.g. "Property.Status" is shown as
            ' "Status".
            Case grdCols.Name
                Dim s As String = uv.Name
                s = s.Replace("Property.", String.Empty)
                e.Value = s
            Case grdCols.Indirizzo
                ' Only Variabile has an address; for other IVariable rows the cell value is left
                ' unset.
                If TypeOf uv Is Driver.Variabile Then
                    Dim v As Driver.Variabile = CType(uv, Driver.Variabile)
                    e.Value = v.Indirizzo

                End If
            Case Else
        End Select
    End Sub

#End Region


    Private Sub ctl_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Skipped in the designer, where the renderer and grid rows may not be set up.
        If Me.DesignMode Then Return
        init()
        rendering()
    End Sub
    Private Sub rendering()
        ' Requires the toolstrip renderer to be an Office2007Renderer, otherwise CType throws
        ' InvalidCastException. The splitter is darkened by 30 from that background.
        Dim backColor As Color = CType(ToolStripManager.Renderer, Controlli.Renderer.Office2007Renderer).Toolstrip.BackgroundTop
        Dim color1 As Color = Controlli.Drawing.Colors.DarkColor(backColor, 15)
        Dim color As Color = Controlli.Drawing.Colors.DarkColor(backColor, 30)
        VSplitter.BackColor = color
        grd.Styles.EmptyArea.backColor = System.Drawing.SystemColors.Window
    End Sub

    Private Sub init()
        ' Makes the header row 1.2 times taller, e.g. 20 pixels become 24, with CInt rounding the
        ' result.
        Dim size As Integer = CInt(grd.Rows(0).HeightDisplay * 1.2)
        grd.Rows(0).HeightDisplay = size
    End Sub

End Class
