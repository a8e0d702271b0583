Namespace Driver

	''' <summary>Name, type and length as the mapping code reads them through IVariable.</summary>
	Partial Public Class Variabile

		Private ReadOnly Property IVariable_Name As String Implements IVariable.Name
			Get
				Return Name
			End Get
		End Property

		Private ReadOnly Property IVariable_Datatype As ProtocolDataType Implements IVariable.Datatype
			Get
				Return Datatype
			End Get
		End Property

		Private ReadOnly Property IVariable_Length As Integer Implements IVariable.Length
			Get
				Return Length
			End Get
		End Property

	End Class

End Namespace
