Imports Landador.Database.Driver
Imports Landador.Database.Finestre

''' <summary>
''' The database side of the mapping form: connections and tables on the left, the columns of the
''' selected table on the right with the meter variable mapped to each. Variables dropped on the
''' grid are handed to the form through this control's DragDrop event; they map from the selected
''' row down (GetVar). Del removes the mapping of the selected rows.
''' </summary>
Public Class DatabaseControl
    Inherits UserControl

    ''' <summary>
    ''' The tree holds connection nodes with one table node per device. The grid lists the selected
    ''' table's variables, one row each and in the same order, so a row index is also an index into
    ''' Variabili.
    ''' </summary>
    Private WithEvents TV As New TreeView
    Private ReadOnly VSplitter As New Splitter
    Private WithEvents grd As New DataGridView
    ''' <summary>
    ''' UpdateTV sets both fields. removeMapping edits the project dictionary and this list together
    ''' so they stay in step, and it needs mProject to be set.
    ''' </summary>
    Private mProject As DatabaseProject
    Private mMappings As List(Of Mapping.Mapping)

    Public Sub New()
        TV.Dock = DockStyle.Left
        TV.Width = 180
        TV.HideSelection = False
        VSplitter.Dock = DockStyle.Left
        With grd
            .Dock = DockStyle.Fill
            .AllowDrop = True
            .ReadOnly = True
            .AllowUserToAddRows = False
            .AllowUserToDeleteRows = False
            .RowHeadersVisible = False
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .Columns.Add("Name", Risorse.TestiComuni.Nome)
            .Columns.Add("TipoDati", Risorse.TestiComuni.TipoDato)
            .Columns.Add("Map", Risorse.TestiDatabase.VariabileMappata)
            .Columns(2).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With
        ' Docking lays out the last-added control first. So TV takes the left edge, the splitter
        ' sits to its right, and grd fills what remains.
        Controls.Add(grd)
        Controls.Add(VSplitter)
        Controls.Add(TV)
        Size = New Size(400, 300)
    End Sub

    Public Property SplitPosition As Integer
        Get
            Return VSplitter.SplitPosition
        End Get
        Set(ByVal value As Integer)
            VSplitter.SplitPosition = value
        End Set
    End Property

    Public Property GrdColumnsWidth As List(Of Integer)
        Get
            Return grd.Columns.Cast(Of DataGridViewColumn)().Select(Function(c) c.Width).ToList()
        End Get
        Set(ByVal value As List(Of Integer))
            ' A Nothing list changes nothing. Extra entries, and widths of zero or less, are
            ' skipped. For example, {120, 0} widens only the first column.
            If value Is Nothing Then Return
            For i As Integer = 0 To Math.Min(grd.Columns.Count, value.Count) - 1
                If value(i) > 0 Then grd.Columns(i).Width = value(i)
            Next
        End Set
    End Property

    ''' <summary>The table selected in the tree, or Nothing.</summary>
    Public ReadOnly Property Dispositivo As Dispositivo
        Get
            ' Connection nodes are not NodoDispositivo, so selecting a connection gives Nothing.
            Dim n As NodoDispositivo = TryCast(TV.SelectedNode, NodoDispositivo)
            Return If(n Is Nothing, Nothing, n.Dispositivo)
        End Get
    End Property

    Public Sub UpdateTV(ByVal project As DatabaseProject, ByVal mappings As List(Of Mapping.Mapping))
        mProject = project
        mMappings = mappings
        TV.BeginUpdate()
        TV.Nodes.Clear()
        For Each conn As Connessione In project.Connessioni
            Dim nc As New NodoConnessione(conn)
            For Each disp As Dispositivo In conn.Dispositivi
                nc.Nodes.Add(New NodoDispositivo(FindForm(), disp))
            Next
            TV.Nodes.Add(nc)
        Next
        TV.EndUpdate()
        TV.ExpandAll()
        If TV.Nodes.Count > 0 Then
            ' Selects the first table of the first connection, or the connection itself if it has
            ' no tables.
            TV.SelectedNode = If(TV.Nodes(0).Nodes.Count > 0, TV.Nodes(0).Nodes(0), TV.Nodes(0))
        End If
        ' When the tree is empty, no AfterSelect is raised, so this call is what clears the grid.
        UpdateGrid()
    End Sub

    ''' <summary>Index of the first column a variable can map to (after Timestamp when sampled).</summary>
    Private Function firstRow(ByVal disp As Dispositivo) As Integer
        ' Without BidirectionalUpdate, variable 0 gets no column in the table, so mapping starts
        ' at row 1.
        Return If(disp.BidirectionalUpdate, 0, 1)
    End Function

    Private ReadOnly Property startingRow As Integer
        Get
            Return If(grd.CurrentRow Is Nothing, -1, grd.CurrentRow.Index)
        End Get
    End Property

    Public Function IsStartingRowOK() As Boolean
        Dim disp As Dispositivo = Dispositivo
        ' For a sampled table with five variables, rows 1 to 4 pass and row 0 fails.
        Return disp IsNot Nothing AndAlso startingRow >= firstRow(disp) AndAlso startingRow < disp.Variabili.Count
    End Function

    ''' <summary>The column i rows below the selected one, or Nothing past the last.</summary>
    Public Function GetVar(ByVal i As Integer) As Variabile
        Dim disp As Dispositivo = Dispositivo
        ' GetVar does not apply firstRow. With the current row at 3 and five variables, GetVar(1)
        ' returns variable 4 and GetVar(2) returns Nothing.
        If disp Is Nothing OrElse startingRow < 0 Then Return Nothing
        Dim index As Integer = startingRow + i
        If index < disp.Variabili.Count Then Return disp.Variabili(index)
        Return Nothing
    End Function

    ''' <summary>Removes the mappings of count columns from the selected row down.</summary>
    Public Sub EliminaVariabili(ByVal count As Integer)
        ' The loop stops at the first row past the end, so a count larger than the table is
        ' harmless. The grid is not refreshed here.
        For i As Integer = 0 To count - 1
            Dim var As Variabile = GetVar(i)
            If var Is Nothing Then Exit For
            removeMapping(var)
        Next
    End Sub

    Private Sub removeMapping(ByVal var As Variabile)
        Dim m As Mapping.Mapping = Nothing
        ' Unmapped variables are ignored. For a mapped one, the link from Map1 back to it is
        ' cleared before the mapping is dropped from both collections.
        If mProject.DictionaryVars.TryGetValue(var, m) Then
            If m.Map1 IsNot Nothing Then m.Map1.MappedVar = Nothing
            mProject.DictionaryVars.Remove(var)
            mMappings.Remove(m)
        End If
    End Sub

    Public Sub UpdateGrid()
        ' The current row is restored after the rebuild only if it still exists, for example after
        ' switching to a shorter table.
        Dim current As Integer = startingRow
        grd.Rows.Clear()
        Dim disp As Dispositivo = Dispositivo
        If disp Is Nothing Then Return
        For Each v As Variabile In disp.Variabili
            Dim m As Mapping.Mapping = Nothing
            Dim mapped As String = String.Empty
            ' ParametersMap1 is joined with dots, so {"A", "B"} shows as "A.B".
            If mProject.DictionaryVars.TryGetValue(v, m) Then mapped = String.Join(".", m.ParametersMap1)
            grd.Rows.Add(v.Name, v.TipoDati.ToString(), mapped)
        Next
        If current >= 0 AndAlso current < grd.Rows.Count Then grd.CurrentCell = grd.Rows(current).Cells(0)
    End Sub

    Private Sub TV_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles TV.AfterSelect
        UpdateGrid()
    End Sub

    Private Sub grd_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles grd.DragOver, grd.DragEnter
        e.Effect = DragDropEffects.Move
        ' Drag coordinates are in screen space and must be converted for HitTest. Moving the
        ' current row under the cursor means that, on drop, GetVar(0) is the row being hovered.
        Dim p As Point = grd.PointToClient(New Point(e.X, e.Y))
        Dim hit As DataGridView.HitTestInfo = grd.HitTest(p.X, p.Y)
        If hit.RowIndex >= 0 Then grd.CurrentCell = grd.Rows(hit.RowIndex).Cells(0)
    End Sub

    Private Sub grd_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles grd.DragDrop
        ' Raises the grid's drop as this control's own DragDrop event, so the form handles it.
        OnDragDrop(e)
    End Sub

    Private Sub grd_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles grd.KeyDown
        Dim disp As Dispositivo = Dispositivo
        If e.KeyCode <> Keys.Delete OrElse disp Is Nothing Then Return
        For Each r As DataGridViewRow In grd.SelectedRows
            ' Row index maps directly to variable index because the grid is built in Variabili
            ' order.
            removeMapping(disp.Variabili(r.Index))
        Next
        UpdateGrid()
        ' TextChanged tells the host that mappings changed.
        OnTextChanged(EventArgs.Empty)
    End Sub

End Class
