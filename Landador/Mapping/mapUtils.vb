Namespace Mapping
Module mapUtils
     ''' <summary>
     ''' True for the ten array members of ProtocolDataType listed below and False for any other
     ''' value, scalars included, so a new array member must be added here to count.
     ''' </summary>
     Public Function IsArray(t As Driver.ProtocolDataType) As Boolean
		Select Case t
			Case Driver.ProtocolDataType.ArrayInteger8, Driver.ProtocolDataType.ArrayInteger16, Driver.ProtocolDataType.ArrayInteger32, Driver.ProtocolDataType.ArrayInteger64, _
			Driver.ProtocolDataType.ArrayFloat32, Driver.ProtocolDataType.ArrayFloat64, Driver.ProtocolDataType.ArrayUnsigned16, _
			Driver.ProtocolDataType.ArrayUnsigned32, Driver.ProtocolDataType.ArrayUnsigned64, Driver.ProtocolDataType.ArrayUnsigned8
				Return True
			Case Else
				Return False
		End Select
	End Function
End Module
End Namespace
