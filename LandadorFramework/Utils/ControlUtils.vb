Imports System.Text.RegularExpressions

Namespace Utils

	Public NotInheritable Class ControlUtils

		Private Sub New()
		End Sub

		''' <summary>
		''' Binds the combo to the table: value = column 0, text = column 1 (column 0 when it is the
		''' only one). Each combo gets its own view, so combos bound to one table select apart.
		''' </summary>
		Public Shared Sub SetDataSourceCombo(ByVal cmb As ComboBox, ByVal table As DataTable)
			cmb.DataSource = Nothing
			cmb.DisplayMember = table.Columns(Math.Min(1, table.Columns.Count - 1)).ColumnName
			cmb.ValueMember = table.Columns(0).ColumnName
			cmb.DataSource = New DataView(table)
		End Sub

		''' <summary>Fills the combo's items with the text of one column (column 1 by default).</summary>
		Public Shared Sub LoadComboBox(ByVal cmb As ComboBox, ByVal table As DataTable, Optional ByVal column As Integer = 1)
			cmb.Items.Clear()
			For Each row As DataRow In table.Rows
				cmb.Items.Add(row(column).ToString)
			Next
		End Sub

		Public Shared Sub LoadComboBox(ByVal cmb As ComboBox, ByVal items() As Object)
			cmb.Items.Clear()
			cmb.Items.AddRange(items)
		End Sub

		''' <summary>
		''' The controls of type T inside container named as first with another trailing number
		''' (chkBit0, chkBit1, ...), ordered by that number: index i holds the control numbered i when
		''' the numbers run from 0 without gaps.
		''' </summary>
		Public Shared Function GetControlList(Of T As Control)(ByVal container As Control, ByVal first As T) As List(Of T)
			Dim prefix As String = first.Name.TrimEnd("0"c, "1"c, "2"c, "3"c, "4"c, "5"c, "6"c, "7"c, "8"c, "9"c)
			Dim pattern As New Regex("^" & Regex.Escape(prefix) & "(\d+)$")
			Dim found As New List(Of KeyValuePair(Of Integer, T))
			collect(container, pattern, found)
			Return found.OrderBy(Function(p) p.Key).Select(Function(p) p.Value).ToList
		End Function

		Private Shared Sub collect(Of T As Control)(ByVal parent As Control, ByVal pattern As Regex, ByVal found As List(Of KeyValuePair(Of Integer, T)))
			For Each c As Control In parent.Controls
				Dim m As Match = pattern.Match(c.Name)
				If m.Success AndAlso TypeOf c Is T Then found.Add(New KeyValuePair(Of Integer, T)(CInt(m.Groups(1).Value), DirectCast(c, T)))
				collect(c, pattern, found)
			Next
		End Sub

	End Class

End Namespace
