Imports System.Reflection

Namespace Configurazione

	''' <summary>
	''' The application's name, description, version, company and copyright, read from the
	''' attributes of the entry assembly (this library's when there is none).
	''' </summary>
	Public NotInheritable Class App

		Private Shared ReadOnly mAssembly As Assembly = If(Assembly.GetEntryAssembly(), GetType(App).Assembly)

		Private Sub New()
		End Sub

		Public Shared ReadOnly Property Nome As String
			Get
				Return If(text(Of AssemblyTitleAttribute)(Function(a) a.Title), mAssembly.GetName().Name)
			End Get
		End Property

		Public Shared ReadOnly Property Descrizione As String
			Get
				Return If(text(Of AssemblyDescriptionAttribute)(Function(a) a.Description), Nome)
			End Get
		End Property

		''' <summary>Major.Minor.Build</summary>
		Public Shared ReadOnly Property Versione As String
			Get
				Return mAssembly.GetName().Version.ToString(3)
			End Get
		End Property

		''' <summary>Major.Minor.Build.Revision</summary>
		Public Shared ReadOnly Property VersioneConRevisione As String
			Get
				Return mAssembly.GetName().Version.ToString(4)
			End Get
		End Property

		''' <summary>The version as shown in the status bar: "v. Major.Minor.Build".</summary>
		Public Shared ReadOnly Property VersioneFormattata As String
			Get
				Return "v. " & Versione
			End Get
		End Property

		Public Shared ReadOnly Property Azienda As String
			Get
				Return If(text(Of AssemblyCompanyAttribute)(Function(a) a.Company), String.Empty)
			End Get
		End Property

		Public Shared ReadOnly Property Copyright As String
			Get
				Return If(text(Of AssemblyCopyrightAttribute)(Function(a) a.Copyright), String.Empty)
			End Get
		End Property

		''' <summary>The attribute's text, or Nothing when the attribute is missing or empty.</summary>
		Private Shared Function text(Of T As Attribute)(ByVal value As Func(Of T, String)) As String
			Dim a = DirectCast(Attribute.GetCustomAttribute(mAssembly, GetType(T)), T)
			Dim s As String = If(a Is Nothing, Nothing, value(a))
			Return If(String.IsNullOrEmpty(s), Nothing, s)
		End Function

	End Class

End Namespace
