Namespace Mapping

	''' <summary>
	''' One side of a Mapping: a variable of the meter, of a Modbus slave or of a database table.
	''' MappedVar is the other side; a new value on one side is written to it.
	''' </summary>
	Public MustInherit Class Map

		''' <summary>The names that find the variable again when the project is loaded.</summary>
		Public MustOverride ReadOnly Property Parameters As List(Of String)

		Public MustOverride Sub Write(ByVal o As Object)

		Public MustOverride ReadOnly Property IsWritable As Boolean

		Public MustOverride Function GetValue() As Object

		Public MustOverride Function GetQuality() As Communication.Quality

		Public Property MappedVar As Map

	End Class

End Namespace

Namespace Communication

	''' <summary>Quality of the value a Map holds.</summary>
	Public Enum Quality
		NotValid
		Valid
	End Enum

End Namespace
