' Holds a project's connections and links each one back to this list. Adding a connection also
' adds its tags. Removing it first removes its devices and tags, then unlinks it.
Imports Landador.Driver

Namespace Driver
Public Class Connessioni : Inherits System.Collections.Generic.List(Of Connessione)
	Private mProject As Project

	Sub New(ByVal project As Project)
		mProject = project
	End Sub

	''' <summary>
	''' Overloads hides List.Add only for this signature, so a call made through a List(Of
	''' Connessione) reference skips the Parent and tag setup.
	''' </summary>
	Public Overloads Sub Add(ByVal item As Connessione)
		MyBase.Add(item)
		item.Parent = Me
		item.AddTags()
	End Sub
	Public Overloads Sub Insert(ByVal index As Integer, ByVal item As Connessione)
		MyBase.Insert(index, item)
		item.Parent = Me
		item.AddTags()
	End Sub

	Public Overloads Sub Remove(ByVal item As Connessione)
		If Me.Contains(item) Then
			'rimuove anche tutti i Dispositivi contenuti
			For i As Integer = item.Dispositivi.Count - 1 To 0 Step -1
				item.Dispositivi.Remove(item.Dispositivi.Item(i))
			Next

			item.RemoveTags()
			MyBase.Remove(item)
			item.Parent = Nothing
		End If
	End Sub

	''' <summary>
	''' Removes each item through Remove, so every connection also loses its devices and tags.
	''' </summary>
	Public Shadows Sub RemoveAll()
		For i As Integer = Me.Count - 1 To 0 Step -1
			Remove(Me.Item(i))
		Next
	End Sub

	Public ReadOnly Property Project() As Project
		Get
			Return mProject
		End Get
	End Property

End Class
End Namespace
