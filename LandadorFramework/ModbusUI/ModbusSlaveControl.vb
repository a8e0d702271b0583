Imports Landador.Modbus

Namespace ModbusUI

	''' <summary>
	''' Albero degli slave e delle loro aree, e griglia delle variabili dell'area scelta (una riga
	''' per variabile, una riga vuota per ogni indirizzo libero). Le variabili trascinate sulla
	''' griglia arrivano come DragDrop del controllo, con la riga di arrivo come riga di partenza.
	''' TextChanged segnala che il controllo ha tolto variabili dal progetto.
	''' </summary>
	Public Class ModbusSlaveControl
		Inherits UserControl

		Private ReadOnly tv As New TreeView With {.Dock = DockStyle.Left, .Width = 200, .HideSelection = False}
		Private ReadOnly grd As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
			.AllowUserToDeleteRows = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False,
			.RowHeadersVisible = False, .AutoGenerateColumns = False, .AllowDrop = True}

		Private mSlaves As ModbusSlaves
		Private mDictionary As Dictionary(Of Variable, Mapping.Mapping)
		Private mMappings As List(Of Mapping.Mapping)
		Private mMemoryArea As MemoryArea
		Private mStartBit As Integer
		Private ReadOnly mRighe As New List(Of Riga)

		''' <summary>Riga della griglia: Variable Nothing = indirizzo libero.</summary>
		Friend Class Riga
			Public Property Indirizzo As Integer
			Public Property Bit As String = String.Empty
			Public Property Nome As String = String.Empty
			Public Property Tipo As String = String.Empty
			Public Property Sorgente As String = String.Empty
			Friend Variable As Variable
		End Class

		Public Sub New()
			colonna("Indirizzo", ModbusUIConfig.Testo("Indirizzo", "Address"), 70)
			colonna("Bit", "Bit", 40)
			colonna("Nome", ModbusUIConfig.Testo("Nome", "Name"), 60)
			colonna("Tipo", ModbusUIConfig.Testo("Tipo", "Type"), 110)
			colonna("Sorgente", ModbusUIConfig.Testo("Variabile", "Variable"), 220)
			Controls.Add(grd)
			Controls.Add(New Splitter With {.Dock = DockStyle.Left})
			Controls.Add(tv)
			AddHandler tv.AfterSelect, Sub() selezionaArea()
			AddHandler grd.DragOver, AddressOf grd_DragOver
			AddHandler grd.DragDrop, AddressOf grd_DragDrop
		End Sub

		Private Sub colonna(ByVal proprieta As String, ByVal titolo As String, ByVal larghezza As Integer)
			grd.Columns.Add(New DataGridViewTextBoxColumn With {.DataPropertyName = proprieta, .HeaderText = titolo, .Width = larghezza,
				.SortMode = DataGridViewColumnSortMode.NotSortable})
		End Sub

		Public Property SplitPosizion As Integer
			Get
				Return tv.Width
			End Get
			Set(ByVal value As Integer)
				tv.Width = value
			End Set
		End Property

		''' <summary>L'area scelta nell'albero (Nothing se è scelto uno slave).</summary>
		Public ReadOnly Property MemoryArea As MemoryArea
			Get
				Return mMemoryArea
			End Get
		End Property

		''' <summary>
		''' Mostra gli slave; dictionary e mappings sono quelli del progetto, da cui EliminaVariabili
		''' toglie i mapping delle variabili eliminate.
		''' </summary>
		Public Sub UpdateTV(ByVal slaves As ModbusSlaves, ByVal dictionary As Dictionary(Of Variable, Mapping.Mapping), ByVal mappings As List(Of Mapping.Mapping))
			mSlaves = slaves
			mDictionary = dictionary
			mMappings = mappings
			Dim precedente = mMemoryArea
			tv.BeginUpdate()
			tv.Nodes.Clear()
			Dim nodoSel As TreeNode = Nothing
			For Each s In slaves
				Dim ns = tv.Nodes.Add(s.Name)
				ns.Tag = s
				For Each a In s.MemoryAreas
					Dim na = ns.Nodes.Add(a.Name)
					na.Tag = a
					If nodoSel Is Nothing OrElse a Is precedente Then nodoSel = na
				Next
			Next
			tv.ExpandAll()
			tv.EndUpdate()
			tv.SelectedNode = nodoSel
			selezionaArea()
		End Sub

		Private Sub selezionaArea()
			mMemoryArea = If(tv.SelectedNode Is Nothing, Nothing, TryCast(tv.SelectedNode.Tag, MemoryArea))
			UpdateGrid()
		End Sub

		''' <summary>Ricostruisce le righe dell'area scelta, restando sulla riga corrente.</summary>
		Public Sub UpdateGrid()
			Dim corrente As Integer = If(grd.CurrentRow Is Nothing, 0, grd.CurrentRow.Index)
			mRighe.Clear()
			Dim a = mMemoryArea
			If a IsNot Nothing Then
				Dim perIndirizzo = a.Variables.OrderBy(Function(v) v.Bit).ToLookup(Function(v) CInt(v.AddressBase1))
				Dim occupatoFino As Integer = 0
				For addr As Integer = a.Start To a.Start + a.Size - 1
					Dim vs = perIndirizzo(addr).ToList()
					If vs.Count = 0 Then
						If addr > occupatoFino Then mRighe.Add(New Riga With {.Indirizzo = addr})
						Continue For
					End If
					For Each v In vs
						Dim m As Mapping.Mapping = Nothing
						Dim r As New Riga With {.Indirizzo = addr, .Variable = v, .Nome = v.Name, .Tipo = v.DataType.ToString()}
						If v.Bit >= 0 Then r.Bit = v.Bit.ToString()
						If mDictionary IsNot Nothing AndAlso mDictionary.TryGetValue(v, m) Then r.Sorgente = String.Join(".", m.ParametersMap1)
						mRighe.Add(r)
						occupatoFino = Math.Max(occupatoFino, addr + v.NumElements - 1)
					Next
				Next
			End If
			grd.DataSource = Nothing
			grd.DataSource = mRighe.ToArray()
			If grd.Rows.Count > 0 Then grd.CurrentCell = grd.Rows(Math.Min(corrente, grd.Rows.Count - 1)).Cells(0)
		End Sub

		''' <summary>
		''' Indirizzo e bit della riga corrente (bit 0 se la riga non è un bit di registro);
		''' False senza area o riga.
		''' </summary>
		Public Function GetStartingRow(ByRef address As UShort, ByRef bit As Integer) As Boolean
			If mMemoryArea Is Nothing OrElse grd.CurrentRow Is Nothing OrElse grd.CurrentRow.Index >= mRighe.Count Then Return False
			Dim r = mRighe(grd.CurrentRow.Index)
			address = CUShort(r.Indirizzo)
			bit = If(r.Variable IsNot Nothing AndAlso r.Variable.Bit >= 0, r.Variable.Bit, 0)
			mStartBit = bit
			Return True
		End Function

		''' <summary>
		''' Toglie dall'area (e dai mapping del progetto) le variabili che occupano i registri da
		''' address per numElements registri (almeno uno). Con solo booleani numElements conta i
		''' registri riempiti: si toglie fino al registro seguente, tenendo i bit del primo
		''' registro sotto il bit di partenza.
		''' </summary>
		Public Sub EliminaVariabili(ByVal allBoolean As Boolean, ByVal address As UShort, ByVal numElements As Integer)
			Dim a = mMemoryArea
			If a Is Nothing Then Return
			Dim ultimo As Integer = If(allBoolean, address + numElements, address + Math.Max(numElements, 1) - 1)
			Dim tolte As Boolean = False
			For Each v In a.Variables.ToList()
				Dim fine As Integer = v.AddressBase1 + Math.Max(v.NumElements, 1) - 1
				If v.AddressBase1 > ultimo OrElse fine < address Then Continue For
				If allBoolean AndAlso v.Bit >= 0 AndAlso v.AddressBase1 = address AndAlso v.Bit < mStartBit Then Continue For
				a.Variables.Remove(v)
				Dim m As Mapping.Mapping = Nothing
				If mDictionary IsNot Nothing AndAlso mDictionary.TryGetValue(v, m) Then
					mDictionary.Remove(v)
					If mMappings IsNot Nothing Then mMappings.Remove(m)
				End If
				tolte = True
			Next
			If tolte Then OnTextChanged(EventArgs.Empty)
		End Sub

		Private Sub grd_DragOver(ByVal sender As Object, ByVal e As DragEventArgs)
			e.Effect = If(mMemoryArea IsNot Nothing, DragDropEffects.Move, DragDropEffects.None)
		End Sub

		''' <summary>La riga sotto il puntatore diventa la riga di partenza, poi il drop passa al controllo.</summary>
		Private Sub grd_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs)
			Dim p = grd.PointToClient(New Point(e.X, e.Y))
			Dim hit = grd.HitTest(p.X, p.Y)
			If hit.RowIndex >= 0 Then grd.CurrentCell = grd.Rows(hit.RowIndex).Cells(0)
			OnDragDrop(e)
		End Sub

	End Class

End Namespace
