Imports System.Globalization
Imports System.Reflection

''' <summary>The language of this library's own texts.</summary>
Public NotInheritable Class Language

	Private Sub New()
	End Sub

	''' <summary>
	''' Sets the culture of every resource class of this library (a type with a Shared Culture
	''' property and a Shared ResourceManager, as the resource designer makes them).
	''' </summary>
	Public Shared Sub SetUtilityLanguage(ByVal culture As CultureInfo)
		Dim types() As Type
		Try
			types = GetType(Language).Assembly.GetTypes()
		Catch ex As ReflectionTypeLoadException
			types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray
		End Try
		Const flags As BindingFlags = BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
		For Each t As Type In types
			Dim cultureProperty As PropertyInfo = t.GetProperty("Culture", flags)
			If cultureProperty IsNot Nothing AndAlso cultureProperty.PropertyType Is GetType(CultureInfo) AndAlso cultureProperty.CanWrite AndAlso
				t.GetProperty("ResourceManager", flags) IsNot Nothing Then
				cultureProperty.SetValue(Nothing, culture)
			End If
		Next
	End Sub

End Class
