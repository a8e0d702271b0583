' Translates the program's protocol data types for two targets: Modbus slave mapping and database
' storage. On the Modbus side, each type maps to a slave data type, each variable gets a count of
' the 16-bit registers it occupies, and unused numeric variable names are picked for a memory
' area. On the database side, each type maps to a column data type. Both converters return -1 cast
' to their enum for unhandled types, so callers must check for that value.
Option Explicit On
Option Strict On
Option Infer Off

Imports Landador.Driver
Imports Landador.Modbus

Namespace Mapping

	Friend Module mapUtilsModbusSlave

		''' <summary>
		''' The Static counter is shared by every call and every memory area and is never reset. The
		''' loop scans upward from the last number returned until it finds a name the area does not
		''' hold. If an area holds "0", "1" and "2", the result is "3". The name is not added to the
		''' area, so calling again without adding it returns "3" again. A later area starts from the
		''' current count rather than from zero.
		''' </summary>
		Public Function GetVarName(ByVal ma As MemoryArea) As String
			Static count As Integer = 0
			Do While ma.Variables.Contains(count.ToString)
				count += 1
			Loop
			Return count.ToString
		End Function

		Public Function ConvertDataType(ByVal t As ProtocolDataType) As ModbusSlaveDataType
			Select Case t
				Case ProtocolDataType.TypeBoolean
					Return ModbusSlaveDataType.TypeBoolean
				Case ProtocolDataType.TypeInteger8, ProtocolDataType.TypeInteger16
					Return ModbusSlaveDataType.TypeInteger16
				Case ProtocolDataType.TypeUnsigned8, ProtocolDataType.TypeUnsigned16
					Return ModbusSlaveDataType.TypeUnsigned16
				Case ProtocolDataType.TypeInteger32
					Return ModbusSlaveDataType.TypeInteger32
				Case ProtocolDataType.TypeUnsigned32
					Return ModbusSlaveDataType.TypeUnsigned32
				Case ProtocolDataType.TypeFloat32
					Return ModbusSlaveDataType.TypeFloat32
				Case ProtocolDataType.TypeFloat64
					Return ModbusSlaveDataType.TypeFloat64
				Case ProtocolDataType.TypeInteger64
					Return ModbusSlaveDataType.TypeInteger64
				Case ProtocolDataType.TypeUnsigned64
					Return ModbusSlaveDataType.TypeUnsigned64
				' Date-time values map to a 64-bit unsigned type, and dates or times to a 32-bit
				' unsigned type. This matches the 4 and 2 registers that GetNumElements gives
				' them.
				Case ProtocolDataType.TypeDateTime
					Return ModbusSlaveDataType.TypeUnsigned64
				Case ProtocolDataType.TypeDate, ProtocolDataType.TypeTime
					Return ModbusSlaveDataType.TypeUnsigned32
				Case ProtocolDataType.ArrayInteger8, ProtocolDataType.ArrayInteger16
					Return ModbusSlaveDataType.ArrayInteger16
				Case ProtocolDataType.ArrayUnsigned8, ProtocolDataType.ArrayUnsigned16
					Return ModbusSlaveDataType.ArrayUnsigned16
				Case ProtocolDataType.ArrayInteger32
					Return ModbusSlaveDataType.ArrayInteger32
				Case ProtocolDataType.ArrayUnsigned32
					Return ModbusSlaveDataType.ArrayUnsigned32
				Case ProtocolDataType.ArrayFloat32
					Return ModbusSlaveDataType.ArrayFloat32
				Case ProtocolDataType.ArrayFloat64
					Return ModbusSlaveDataType.ArrayFloat64
				Case ProtocolDataType.ArrayInteger64
					Return ModbusSlaveDataType.ArrayInteger64
				Case ProtocolDataType.ArrayUnsigned64
					Return ModbusSlaveDataType.ArrayUnsigned64
				' Types with no slave counterpart fall through to here, for example VisibleString,
				' which GetDataType produces for strings.
				Case Else
					Return CType(-1, ModbusSlaveDataType)
			End Select
		End Function

		''' <summary>
		''' Counts are in 16-bit registers. An 8-bit array takes one whole register per element, not
		''' one per two elements. So ArrayUnsigned8 with Length 10 gives 10, ArrayFloat32 with
		''' Length 10 gives 20, and ArrayFloat64 with Length 10 gives 40. A Boolean counts as one
		''' register, and unlisted types give 0.
		''' </summary>
		Public Function GetNumElements(ByVal iVar As IVariable) As Integer
			' 1 register = 16 bit
			Select Case iVar.Datatype
				Case ProtocolDataType.TypeBoolean, ProtocolDataType.TypeInteger8, ProtocolDataType.TypeInteger16, ProtocolDataType.TypeUnsigned8, ProtocolDataType.TypeUnsigned16
					Return 1
				Case ProtocolDataType.ArrayUnsigned8, ProtocolDataType.ArrayUnsigned16, ProtocolDataType.ArrayInteger8, ProtocolDataType.ArrayInteger16
					Return iVar.Length
				Case ProtocolDataType.TypeInteger32, ProtocolDataType.TypeUnsigned32, ProtocolDataType.TypeFloat32
					Return 2
				Case ProtocolDataType.ArrayUnsigned32, ProtocolDataType.ArrayInteger32, ProtocolDataType.ArrayFloat32
					Return iVar.Length * 2
				Case ProtocolDataType.TypeDate, ProtocolDataType.TypeTime
					Return 2
				Case ProtocolDataType.TypeInteger64, ProtocolDataType.TypeUnsigned64, ProtocolDataType.TypeFloat64
					Return 4
				Case ProtocolDataType.ArrayUnsigned64, ProtocolDataType.ArrayInteger64, ProtocolDataType.ArrayFloat64
					Return iVar.Length * 4
				Case ProtocolDataType.TypeDateTime
					Return 4
				Case Else
					Return 0
			End Select
		End Function

	End Module

	Friend Module mapUtilsDatabase

		''' <summary>
		''' Unsigned16 goes to Integer32 because Integer16 cannot hold values above 32767, and
		''' Unsigned64 to Integer128 because Integer64 stops at 2^63 - 1. Unlisted types give -1.
		''' </summary>
		Public Function ConvertDataType(ByVal t As ProtocolDataType) As Landador.Data.DatabaseDataType
			Select Case t
				Case ProtocolDataType.TypeBoolean
					Return Landador.Data.DatabaseDataType.TypeBoolean
				Case ProtocolDataType.TypeFloat32
					Return Landador.Data.DatabaseDataType.TypeFloat32
				Case ProtocolDataType.TypeFloat64
					Return Landador.Data.DatabaseDataType.TypeFloat64
				' Signed 8-bit widens to Integer16, while unsigned 8-bit keeps a type of its own.
				Case ProtocolDataType.TypeInteger8, ProtocolDataType.TypeInteger16
					Return Landador.Data.DatabaseDataType.TypeInteger16
				Case ProtocolDataType.TypeUnsigned8
					Return Landador.Data.DatabaseDataType.TypeUnsigned8
				Case ProtocolDataType.TypeInteger32, ProtocolDataType.TypeUnsigned16
					Return Landador.Data.DatabaseDataType.TypeInteger32
				Case ProtocolDataType.TypeUnsigned32
					Return Landador.Data.DatabaseDataType.TypeUnsigned32
				Case ProtocolDataType.TypeInteger64
					Return Landador.Data.DatabaseDataType.TypeInteger64
				Case ProtocolDataType.TypeUnsigned64
					Return Landador.Data.DatabaseDataType.TypeInteger128
				Case ProtocolDataType.TypeDateTime
					Return Landador.Data.DatabaseDataType.TypeDateTime
				' Date-only and time-only values share the DateTime column type. No array or
				' string type is listed, so those return -1.
				Case ProtocolDataType.TypeDate, ProtocolDataType.TypeTime
					Return Landador.Data.DatabaseDataType.TypeDateTime
				Case Else
					Return CType(-1, Landador.Data.DatabaseDataType)
			End Select
		End Function

	End Module

End Namespace
