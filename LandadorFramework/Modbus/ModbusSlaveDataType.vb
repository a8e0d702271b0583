Namespace Modbus

	''' <summary>
	''' Tipo di una variabile dello slave; -1 (nessun membro) = tipo non convertibile.
	''' </summary>
	Public Enum ModbusSlaveDataType
		TypeBoolean = 0
		TypeInteger16
		TypeUnsigned16
		TypeInteger32
		TypeUnsigned32
		TypeInteger64
		TypeUnsigned64
		TypeFloat32
		TypeFloat64
		ArrayInteger16
		ArrayUnsigned16
		ArrayInteger32
		ArrayUnsigned32
		ArrayInteger64
		ArrayUnsigned64
		ArrayFloat32
		ArrayFloat64
	End Enum

End Namespace
