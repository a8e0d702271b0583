Namespace Mapping
Module mapUtils
     Public Function IsArray(t As Driver.ProtocolDataType) As Boolean
		Select Case t
			Case Driver.ProtocolDataType.TypeArrayInt8, Driver.ProtocolDataType.TypeArrayInt16, Driver.ProtocolDataType.TypeArrayInt32, Driver.ProtocolDataType.TypeArrayInt64, _
			Driver.ProtocolDataType.TypeArrayReal, Driver.ProtocolDataType.TypeArrayString, Driver.ProtocolDataType.TypeArrayUInt16, _
			Driver.ProtocolDataType.TypeArrayUInt32, Driver.ProtocolDataType.TypeArrayUInt64, Driver.ProtocolDataType.TypeArrayUInt8
				Return True
			Case Else
				Return False
		End Select
	End Function
End Module
End Namespace
