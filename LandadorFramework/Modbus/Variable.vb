Imports System.Xml.Serialization

Namespace Modbus

	''' <summary>
	''' Variabile di un'area di memoria: AddressBase1 è l'indirizzo Modbus (1 = indirizzo 0 nel
	''' protocollo); Bit -1 = valore intero, 0..15 = bit di un registro.
	''' </summary>
	Public Class Variable

		Public Property Name As String = String.Empty
		Public Property AddressBase1 As UShort
		Public Property DataType As ModbusSlaveDataType
		''' <summary>
		''' Counts only for array types; NumElements and GetValue ignore it for scalars.
		''' </summary>
		Public Property Length As Integer = 1
		''' <summary>
		''' Used only for TypeBoolean variables in register areas; in coil areas the whole element
		''' is the coil.
		''' </summary>
		Public Property Bit As Integer = -1

		''' <summary>Area che contiene la variabile (impostata da VariableCollection.Add).</summary>
		<XmlIgnore()>
		Public Property MemoryArea As MemoryArea

		''' <summary>Lato Modbus del Mapping della variabile (impostato da ModbusSlaveMap).</summary>
		<XmlIgnore()>
		Friend Property Map As ModbusSlaveMap

		''' <summary>Registri (o coil) occupati: gli array contano Length elementi.</summary>
		Public ReadOnly Property NumElements As Integer
			Get
				' An ArrayFloat64 with Length 3 occupies 4*3 = 12 registers; a TypeBoolean
				' occupies 1.
				Dim n As Integer = WordsPerElement(DataType)
				If IsArray(DataType) Then n *= Length
				Return n
			End Get
		End Property

		Friend Shared Function IsArray(ByVal t As ModbusSlaveDataType) As Boolean
			' Relies on every array member coming after ArrayInteger16 in the enum.
			Return t >= ModbusSlaveDataType.ArrayInteger16
		End Function

		Friend Shared Function WordsPerElement(ByVal t As ModbusSlaveDataType) As Integer
			Select Case t
				Case ModbusSlaveDataType.TypeInteger32, ModbusSlaveDataType.TypeUnsigned32, ModbusSlaveDataType.TypeFloat32,
					 ModbusSlaveDataType.ArrayInteger32, ModbusSlaveDataType.ArrayUnsigned32, ModbusSlaveDataType.ArrayFloat32
					Return 2
				Case ModbusSlaveDataType.TypeInteger64, ModbusSlaveDataType.TypeUnsigned64, ModbusSlaveDataType.TypeFloat64,
					 ModbusSlaveDataType.ArrayInteger64, ModbusSlaveDataType.ArrayUnsigned64, ModbusSlaveDataType.ArrayFloat64
					Return 4
				Case Else
					' 16-bit types and Boolean take one register.
					Return 1
			End Select
		End Function

	End Class

	''' <summary>
	''' Variabili di un'area, cercate per nome.
	''' </summary>
	Public Class VariableCollection
		Implements IEnumerable(Of Variable)

		Private ReadOnly mList As New List(Of Variable)
		Private ReadOnly mArea As MemoryArea

		Friend Sub New(ByVal area As MemoryArea)
			mArea = area
		End Sub

		Public ReadOnly Property Count As Integer
			Get
				Return mList.Count
			End Get
		End Property

		Public Sub Add(ByVal v As Variable)
			' Add does not check names, so GetVariable returns the first variable with a given
			' name.
			v.MemoryArea = mArea
			mList.Add(v)
		End Sub

		Public Function Remove(ByVal v As Variable) As Boolean
			If Not mList.Remove(v) Then Return False
			' A removed variable loses its area, so its map's Write does nothing and GetQuality
			' reports NotValid.
			v.MemoryArea = Nothing
			Return True
		End Function

		Public Function Contains(ByVal name As String) As Boolean
			Return GetVariable(name) IsNot Nothing
		End Function

		Public Function GetVariable(ByVal name As String) As Variable
			For Each v In mList
				If v.Name = name Then Return v
			Next
			Return Nothing
		End Function

		Public Function GetEnumerator() As IEnumerator(Of Variable) Implements IEnumerable(Of Variable).GetEnumerator
			Return mList.GetEnumerator()
		End Function

		Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
			Return mList.GetEnumerator()
		End Function
	End Class

End Namespace
