Namespace UtilityConfig

	''' <summary>The framework's constant tables; Load fills them again.</summary>
	Public NotInheritable Class Config

		Private Shared ReadOnly mConstants As New UtilityConstants

		Private Sub New()
		End Sub

		Public Shared ReadOnly Property Constants As UtilityConstants
			Get
				Return mConstants
			End Get
		End Property

		Public Shared Sub Load()
			mConstants.Fill()
		End Sub

	End Class

	Public Class UtilityConstants
		Inherits DataSet

		''' <summary>
		''' Date and time patterns a user can choose (DateTimeFormats.Index is the row): ID, Name
		''' (the pattern as shown), Date and Time (the .NET format strings).
		''' </summary>
		Friend Shared ReadOnly Patterns(,) As String = {
			{"dd/MM/yyyy", "HH:mm:ss"},
			{"MM/dd/yyyy", "HH:mm:ss"},
			{"yyyy-MM-dd", "HH:mm:ss"},
			{"dd.MM.yyyy", "HH:mm:ss"}}

		Private ReadOnly mDateTimeFormats As DataTable

		Public Sub New()
			DataSetName = "UtilityConstants"
			mDateTimeFormats = Tables.Add("DateTimeFormats")
			mDateTimeFormats.Columns.Add("ID", GetType(Integer))
			mDateTimeFormats.Columns.Add("Name", GetType(String))
			mDateTimeFormats.Columns.Add("Date", GetType(String))
			mDateTimeFormats.Columns.Add("Time", GetType(String))
			Fill()
		End Sub

		Public ReadOnly Property DateTimeFormats As DataTable
			Get
				Return mDateTimeFormats
			End Get
		End Property

		Friend Sub Fill()
			mDateTimeFormats.Rows.Clear()
			For i As Integer = 0 To Patterns.GetLength(0) - 1
				mDateTimeFormats.Rows.Add(i, Patterns(i, 0) & " " & Patterns(i, 1), Patterns(i, 0), Patterns(i, 1))
			Next
		End Sub

	End Class

End Namespace
