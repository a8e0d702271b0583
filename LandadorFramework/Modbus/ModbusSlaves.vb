Imports Landador.McLog

Namespace Modbus

	''' <summary>
	''' Slave del progetto, cercati per nome; riporta Log e ConnectedChanged dei suoi slave
	''' (sender = lo slave).
	''' </summary>
	Public Class ModbusSlaves
		Implements IEnumerable(Of ModbusSlave)

		''' <summary>
		''' List order is the order that ConnectAll and DisconnectAll follow.
		''' </summary>
		Private ReadOnly mList As New List(Of ModbusSlave)

		Public Event Log(ByVal sender As Object, ByVal e As LogEventArgs)
		Public Event ConnectedChanged(ByVal sender As Object, ByVal e As EventArgs)

		''' <summary>Nothing se non c'è uno slave con quel nome.</summary>
		Default Public ReadOnly Property Item(ByVal name As String) As ModbusSlave
			Get
				For Each s In mList
					If s.Name = name Then Return s
				Next
				Return Nothing
			End Get
		End Property

		Public ReadOnly Property Count As Integer
			Get
				Return mList.Count
			End Get
		End Property

		''' <summary>
		''' Names are not checked for duplicates; Item returns the first slave with a matching name.
		''' </summary>
		Public Sub Add(ByVal slave As ModbusSlave)
			slave.Owner = Me
			AddHandler slave.Log, AddressOf slave_Log
			AddHandler slave.ConnectedChanged, AddressOf slave_ConnectedChanged
			mList.Add(slave)
		End Sub

		''' <summary>Ferma lo slave e lo toglie.</summary>
		Public Function Remove(ByVal slave As ModbusSlave) As Boolean
			' Disconnect runs before the handlers are removed, so the slave's last
			' ConnectedChanged is still forwarded.
			If Not mList.Remove(slave) Then Return False
			slave.Disconnect()
			RemoveHandler slave.Log, AddressOf slave_Log
			RemoveHandler slave.ConnectedChanged, AddressOf slave_ConnectedChanged
			slave.Owner = Nothing
			Return True
		End Function

		Public Sub Clear()
			' Iterates over a copy because Remove changes mList.
			For Each s In mList.ToArray()
				Remove(s)
			Next
		End Sub

		Public Sub ConnectAll()
			For Each s In mList
				' A slave that fails to bind only logs an error inside Connect, so the loop goes
				' on to the rest.
				s.Connect()
			Next
		End Sub

		Public Sub DisconnectAll()
			For Each s In mList
				s.Disconnect()
			Next
		End Sub

		Private Sub slave_Log(ByVal sender As Object, ByVal e As LogEventArgs)
			' The sender is passed on unchanged, so listeners see the slave, not this collection.
			RaiseEvent Log(sender, e)
		End Sub

		Private Sub slave_ConnectedChanged(ByVal sender As Object, ByVal e As EventArgs)
			RaiseEvent ConnectedChanged(sender, e)
		End Sub

		Public Function GetEnumerator() As IEnumerator(Of ModbusSlave) Implements IEnumerable(Of ModbusSlave).GetEnumerator
			Return mList.GetEnumerator()
		End Function

		Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
			Return mList.GetEnumerator()
		End Function
	End Class

End Namespace
