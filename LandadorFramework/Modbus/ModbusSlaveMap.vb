Imports Landador.Mapping

Namespace Modbus

	''' <summary>
	''' Lato Modbus di un Mapping: Write mette il valore nell'immagine dell'area con il tipo della
	''' variabile. I valori a 32 e 64 bit vanno in registri consecutivi, parola alta per prima
	''' (big-endian, come i byte di ogni registro); i booleani di un'area di registri vanno nel
	''' bit Bit del registro; in un'area di coil ogni elemento è un coil (valore diverso da 0 = 1).
	''' </summary>
	Public Class ModbusSlaveMap
		Inherits Map

		Private ReadOnly mVariable As Variable

		Public Sub New(ByVal v As Variable)
			mVariable = v
			' Links the variable back to this map so that ModbusSlave.passaScritti can find it
			' when a master writes.
			v.Map = Me
		End Sub

		''' <summary>{slave, area, variabile}; vuota se la variabile non è più in uno slave.</summary>
		Public Overrides ReadOnly Property Parameters As List(Of String)
			Get
				Dim l As New List(Of String)
				Dim a = mVariable.MemoryArea
				' The list is filled only when the variable's area belongs to a slave that is
				' itself inside a ModbusSlaves collection.
				If a IsNot Nothing AndAlso a.Slave IsNot Nothing AndAlso a.Slave.Owner IsNot Nothing Then
					l.Add(a.Slave.Name)
					l.Add(a.Name)
					l.Add(mVariable.Name)
				End If
				Return l
			End Get
		End Property

		Public Overrides Sub Write(ByVal o As Object)
			Dim a = mVariable.MemoryArea
			If a Is Nothing OrElse o Is Nothing Then Return
			' Arrays other than strings are cut to Length elements; a scalar becomes a one-element
			' array.
			Dim valori As Object() = If(TypeOf o Is Array AndAlso Not TypeOf o Is String,
										DirectCast(o, Array).Cast(Of Object)().Take(mVariable.Length).ToArray(), New Object() {o})
			Dim addr As Integer = mVariable.AddressBase1
			If Not a.IsRegisterArea Then
				' In a coil area, each element goes to one consecutive coil as 1 if non-zero, else
				' 0.
				a.Write(addr, valori.Select(Function(x) CUShort(If(Convert.ToDouble(x) <> 0, 1, 0))).ToArray())
			ElseIf mVariable.DataType = ModbusSlaveDataType.TypeBoolean AndAlso mVariable.Bit >= 0 Then
				' Only the variable's bit changes; the other bits of the register keep their
				' values. The whole o is converted here, not valori.
				a.WriteBit(addr, mVariable.Bit, Convert.ToDouble(o) <> 0)
			Else
				Dim words As New List(Of UShort)
				For Each x In valori
					' The words of each element are appended in turn, so an ArrayInteger32 of 2
					' elements fills 4 registers.
					words.AddRange(ToWords(mVariable.DataType, x))
				Next
				a.Write(addr, words.ToArray())
			End If
		End Sub

		''' <summary>Registri di un elemento, parola alta per prima.</summary>
		Friend Shared Function ToWords(ByVal t As ModbusSlaveDataType, ByVal x As Object) As UShort()
			Dim b As Byte() ' little-endian
			Select Case t
				Case ModbusSlaveDataType.TypeInteger32, ModbusSlaveDataType.ArrayInteger32 : b = BitConverter.GetBytes(CInt(x))
				Case ModbusSlaveDataType.TypeUnsigned32, ModbusSlaveDataType.ArrayUnsigned32 : b = BitConverter.GetBytes(CUInt(x))
				Case ModbusSlaveDataType.TypeInteger64, ModbusSlaveDataType.ArrayInteger64 : b = BitConverter.GetBytes(CLng(x))
				Case ModbusSlaveDataType.TypeUnsigned64, ModbusSlaveDataType.ArrayUnsigned64 : b = BitConverter.GetBytes(CULng(x))
				Case ModbusSlaveDataType.TypeFloat32, ModbusSlaveDataType.ArrayFloat32 : b = BitConverter.GetBytes(CSng(x))
				Case ModbusSlaveDataType.TypeFloat64, ModbusSlaveDataType.ArrayFloat64 : b = BitConverter.GetBytes(CDbl(x))
				Case ModbusSlaveDataType.TypeUnsigned16, ModbusSlaveDataType.ArrayUnsigned16 : b = BitConverter.GetBytes(CUShort(x))
				Case ModbusSlaveDataType.TypeBoolean : b = BitConverter.GetBytes(CUShort(If(Convert.ToDouble(x) <> 0, 1, 0)))
				' Covers TypeInteger16 and ArrayInteger16.
				Case Else : b = BitConverter.GetBytes(CShort(x))
			End Select
			Dim n As Integer = b.Length \ 2
			Dim w(n - 1) As UShort
			For k As Integer = 0 To n - 1
				' Reverses the word order of the little-endian bytes. For Int32 0x12345678, b is
				' 78 56 34 12, so w(0) = 0x1234 and w(1) = 0x5678.
				w(k) = BitConverter.ToUInt16(b, (n - 1 - k) * 2)
			Next
			Return w
		End Function

		Public Overrides ReadOnly Property IsWritable As Boolean
			Get
				Return True
			End Get
		End Property

		''' <summary>Il valore ora nell'immagine (array per i tipi array).</summary>
		Public Overrides Function GetValue() As Object
			Dim a = mVariable.MemoryArea
			' Returns Nothing when the variable's first address lies outside its area.
			If a Is Nothing OrElse Not a.Contains(mVariable.AddressBase1, 1) Then Return Nothing
			Dim t = mVariable.DataType
			If Not a.IsRegisterArea OrElse (t = ModbusSlaveDataType.TypeBoolean AndAlso mVariable.Bit >= 0) Then
				Dim v = a.Read(mVariable.AddressBase1, 1)(0)
				Return If(a.IsRegisterArea, ((v >> mVariable.Bit) And 1) = 1, v <> 0)
			End If
			Dim per As Integer = Variable.WordsPerElement(t)
			Dim n As Integer = If(Variable.IsArray(t), mVariable.Length, 1)
			' Only elements that fit whole in the area are read. A Float32 at 99 in an area ending
			' at 100 gives (100-99+1)\2 = 1 element.
			n = Math.Min(n, (a.LastAddress - mVariable.AddressBase1 + 1) \ per)
			Dim words = a.Read(mVariable.AddressBase1, n * per)
			Dim valori(n - 1) As Object
			For i As Integer = 0 To n - 1
				Dim b(per * 2 - 1) As Byte
				For k As Integer = 0 To per - 1
					' Word k is put back at byte offset (per-1-k)*2, undoing ToWords, so the
					' BitConverter readers below see the original byte order.
					Array.Copy(BitConverter.GetBytes(words(i * per + k)), 0, b, (per - 1 - k) * 2, 2)
				Next
				Select Case t
					Case ModbusSlaveDataType.TypeInteger32, ModbusSlaveDataType.ArrayInteger32 : valori(i) = BitConverter.ToInt32(b, 0)
					Case ModbusSlaveDataType.TypeUnsigned32, ModbusSlaveDataType.ArrayUnsigned32 : valori(i) = BitConverter.ToUInt32(b, 0)
					Case ModbusSlaveDataType.TypeInteger64, ModbusSlaveDataType.ArrayInteger64 : valori(i) = BitConverter.ToInt64(b, 0)
					Case ModbusSlaveDataType.TypeUnsigned64, ModbusSlaveDataType.ArrayUnsigned64 : valori(i) = BitConverter.ToUInt64(b, 0)
					Case ModbusSlaveDataType.TypeFloat32, ModbusSlaveDataType.ArrayFloat32 : valori(i) = BitConverter.ToSingle(b, 0)
					Case ModbusSlaveDataType.TypeFloat64, ModbusSlaveDataType.ArrayFloat64 : valori(i) = BitConverter.ToDouble(b, 0)
					' A Boolean without a bit comes back as the raw UShort of its register.
					Case ModbusSlaveDataType.TypeUnsigned16, ModbusSlaveDataType.ArrayUnsigned16, ModbusSlaveDataType.TypeBoolean : valori(i) = BitConverter.ToUInt16(b, 0)
					Case Else : valori(i) = BitConverter.ToInt16(b, 0)
				End Select
			Next
			' Array types return an Object() array; scalars return their single value.
			If Variable.IsArray(t) Then Return valori
			Return valori(0)
		End Function

		Public Overrides Function GetQuality() As Communication.Quality
			' Quality depends only on whether the variable still belongs to an area.
			If mVariable.MemoryArea Is Nothing Then Return Communication.Quality.NotValid
			Return Communication.Quality.Valid
		End Function

	End Class

End Namespace
