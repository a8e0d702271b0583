Namespace Driver
	Public NotInheritable Class VariableDataType
		''' <summary>
		''' Types of the profile variables, as ProtocolDataType codes; Undefined, the status of a
		''' profile line, is an integer, as ErrorStatus is.
		''' </summary>
		Public Enum VariableDataTypes
			Undefined = ProtocolDataType.TypeInteger32
			[Double] = ProtocolDataType.TypeFloat64
			[Date] = ProtocolDataType.TypeDate
			Time = ProtocolDataType.TypeTime
		End Enum
	End Class
End Namespace
