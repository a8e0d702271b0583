Namespace Driver
	Public NotInheritable Class VariableDataType
		''' <summary>
		''' Types of the profile variables, as ProtocolDataType codes; Undefined is none of them.
		''' </summary>
		Public Enum VariableDataTypes
			Undefined = 0
			[Double] = ProtocolDataType.TypeFloat64
			[Date] = ProtocolDataType.TypeDate
			Time = ProtocolDataType.TypeTime
		End Enum
	End Class
End Namespace
