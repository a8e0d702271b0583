' Holds one connection's devices. Each added device gets that connection and its tags. Removing a
' device first removes its variables, then its tags.
Namespace Driver
Public Class Dispositivi : Inherits System.Collections.Generic.List(Of Dispositivo)
	Private mConnessione As Connessione

	Sub New(ByVal conn As Connessione)
		mConnessione = conn
	End Sub

	Public Overloads Sub Add(ByVal item As Dispositivo)
		MyBase.Add(item)
		item.Connessione = mConnessione
		item.AddTags()
	End Sub
	Public Overloads Sub Insert(ByVal index As Integer, ByVal item As Dispositivo)
		MyBase.Insert(index, item)
		item.Connessione = mConnessione
		item.AddTags()
	End Sub

	Public Overloads Sub Remove(ByVal item As Dispositivo)
		If Me.Contains(item) Then
			'rimuove anche tutte le Variabili contenute
			For i As Integer = item.Variabili.Count - 1 To 0 Step -1
				item.Variabili.Remove(item.Variabili.Item(i))
			Next

			item.RemoveTags()
			MyBase.Remove(item)
		End If
	End Sub
End Class
End Namespace
