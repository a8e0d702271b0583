Namespace Utils

	Public NotInheritable Class FileUtils

		Private Sub New()
		End Sub

		Public Shared Function ReadFromFile(ByVal path As String) As String
			Return IO.File.ReadAllText(path)
		End Function

		''' <summary>Writes text to the file: replaces its content when overwrite is True, appends otherwise.</summary>
		Public Shared Sub WriteToFile(ByVal text As String, ByVal path As String, ByVal overwrite As Boolean)
			If overwrite Then
				IO.File.WriteAllText(path, text)
			Else
				IO.File.AppendAllText(path, text)
			End If
		End Sub

	End Class

End Namespace
