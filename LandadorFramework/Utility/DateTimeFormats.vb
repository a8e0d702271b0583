Imports System.Xml.Serialization

Namespace Utility

	''' <summary>
	''' The date and time format strings of one row of UtilityConfig's DateTimeFormats table.
	''' Only Index is saved; an index out of the table reads as row 0.
	''' </summary>
	Public Class DateTimeFormats

		Public Property Index As Integer

		<XmlIgnore()>
		Public ReadOnly Property [Date] As String
			Get
				Return pattern(0)
			End Get
		End Property

		<XmlIgnore()>
		Public ReadOnly Property Time As String
			Get
				Return pattern(1)
			End Get
		End Property

		<XmlIgnore()>
		Public ReadOnly Property DateTime As String
			Get
				Return [Date] & " " & Time
			End Get
		End Property

		<XmlIgnore()>
		Public ReadOnly Property DateTimeMs As String
			Get
				Return DateTime & ".fff"
			End Get
		End Property

		<XmlIgnore()>
		Public ReadOnly Property TimeMs As String
			Get
				Return Time & ".fff"
			End Get
		End Property

		<XmlIgnore()>
		Public ReadOnly Property TimeHM As String
			Get
				Return Time.Replace(":ss", String.Empty)
			End Get
		End Property

		Private Function pattern(ByVal part As Integer) As String
			Dim p = UtilityConfig.UtilityConstants.Patterns
			Dim i As Integer = If(Index >= 0 AndAlso Index < p.GetLength(0), Index, 0)
			Return p(i, part)
		End Function

	End Class

End Namespace
