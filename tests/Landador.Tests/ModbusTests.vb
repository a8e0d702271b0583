Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Landador.Modbus
Imports Landador.ModbusUI

Public Class ModbusTests

	' A Modbus TCP master in a few lines: sends one PDU, returns the response PDU.
	Friend Shared Function ask(ByVal s As NetworkStream, ByVal pdu As Byte()) As Byte()
		' Builds the MBAP header: transaction ID 0x0007, protocol ID 0, a length equal to the PDU
		' plus the unit ID byte (high byte fixed at 0), and unit ID 1.
		Dim frame As New List(Of Byte)({0, 7, 0, 0, 0, CByte(pdu.Length + 1), 1})
		frame.AddRange(pdu)
		s.Write(frame.ToArray(), 0, frame.Count)
		Dim head(6) As Byte
		readAll(s, head)
		' The low byte of the transaction ID must come back as 7.
		Assert.Equal(7, CInt(head(1)))
		' head(5) counts the unit ID plus the PDU, so the PDU has head(5)-1 bytes and an upper
		' bound of head(5)-2. A read of 10 registers gives length 23 and a 22-byte body.
		Dim body(head(5) - 2) As Byte
		readAll(s, body)
		Return body
	End Function

	Private Shared Sub readAll(ByVal s As NetworkStream, ByVal buf As Byte())
		Dim n = 0
		While n < buf.Length
			' Read may return fewer bytes than asked for, hence the loop; a return of 0 means the
			' other side closed.
			Dim r = s.Read(buf, n, buf.Length - n)
			If r <= 0 Then Throw New IO.EndOfStreamException()
			n += r
		End While
	End Sub

	Private Shared Function reg(ByVal b As Byte(), ByVal i As Integer) As Integer
		' Register i of a read response, big-endian, after the function code and byte count: i = 0
		' is bytes 2 and 3.
		Return b(2 + i * 2) * 256 + b(3 + i * 2)
	End Function

	Private Shared Function newSlave(ByVal slaves As ModbusSlaves, ByVal area As MemoryArea) As ModbusSlave
		Dim s As New ModbusSlave With {.Name = "S1", .Port = TestHost.FreePort()}
		s.MemoryAreas.Add(area)
		slaves.Add(s)
		Return s
	End Function

	Private Shared Function mapped(ByVal area As MemoryArea, ByVal addr As UShort, ByVal t As ModbusSlaveDataType, ByVal value As Object, Optional ByVal bit As Integer = -1) As ModbusSlaveMap
		' Each variable is named by its position in the area, which is why Parameters below ends
		' in "3".
		Dim v As New Variable With {.Name = CStr(area.Variables.Count), .AddressBase1 = addr, .DataType = t, .Bit = bit}
		area.Variables.Add(v)
		Dim m As New ModbusSlaveMap(v)
		m.Write(value)
		Return m
	End Function

	<Fact>
	Public Sub MasterReadsTheValuesTheMapsWrote()
		Dim slaves As New ModbusSlaves
		Dim area As New MemoryArea With {.Name = "A", .Start = 1, .Size = 20}
		Dim s = newSlave(slaves, area)
		Dim changes = 0
		AddHandler slaves.ConnectedChanged, Sub(o, e) changes += 1
		mapped(area, 1, ModbusSlaveDataType.TypeInteger16, CShort(-1234))
		mapped(area, 2, ModbusSlaveDataType.TypeInteger32, 123456789)
		mapped(area, 4, ModbusSlaveDataType.TypeFloat32, 1.5F)
		' DateTime as DlmsMap sends it: YYMMDD << 32 | hhmmss
		Dim m = mapped(area, 6, ModbusSlaveDataType.TypeUnsigned64, (CULng(240315) << 32) Or 143005UL)
		mapped(area, 10, ModbusSlaveDataType.TypeBoolean, True, 3)
		mapped(area, 10, ModbusSlaveDataType.TypeBoolean, 1, 15)
		Assert.Equal({"S1", "A", "3"}, m.Parameters)
		slaves.ConnectAll()
		Try
			Assert.True(s.IsConnected)
			Using c As New TcpClient("127.0.0.1", s.Port)
				' Function 3 from zero-based address 0 for 10 registers covers the 1-based
				' addresses 1 to 10 used above.
				Dim r = ask(c.GetStream(), {3, 0, 0, 0, 10})
				Assert.Equal(3, CInt(r(0)))
				Assert.Equal(20, CInt(r(1)))
				' -1234 in 16-bit two's complement is &HFB2E.
				Assert.Equal(&HFB2E, reg(r, 0))
				' 123456789 is &H075BCD15, sent high word first, and so is 1.5F at &H3FC00000.
				Assert.Equal({&H75B, &HCD15}, {reg(r, 1), reg(r, 2)})
				Assert.Equal({&H3FC0, 0}, {reg(r, 3), reg(r, 4)})
				Assert.Equal({240315 >> 16, 240315 And &HFFFF, 143005 >> 16, 143005 And &HFFFF}, {reg(r, 5), reg(r, 6), reg(r, 7), reg(r, 8)})
				' Bits 15 and 3 of register 10 give &H8008; the integer 1 sets its bit just as
				' True does.
				Assert.Equal(&H8008, reg(r, 9))
			End Using
		Finally
			slaves.DisconnectAll()
		End Try
		Assert.False(s.IsConnected)
		' One ConnectedChanged is raised for ConnectAll and one for DisconnectAll.
		Assert.Equal(2, changes)
	End Sub

	<Fact>
	Public Sub AddressOutsideTheAreaGivesException02()
		Dim slaves As New ModbusSlaves
		Dim s = newSlave(slaves, New MemoryArea With {.Name = "A", .Start = 101, .Size = 10})
		slaves.ConnectAll()
		Try
			Using c As New TcpClient("127.0.0.1", s.Port)
				Dim st = c.GetStream()
				Assert.Equal({&H83, 2}, ask(st, {3, 0, 105, 0, 6}).Select(Function(b) CInt(b)))  ' 106..111, the area ends at 110
				Assert.Equal({&H81, 2}, ask(st, {1, 0, 100, 0, 1}).Select(Function(b) CInt(b)))  ' no coil area
				' Start 100 with count 5 covers 101 to 105, inside the area: the function code,
				' byte count and 10 data bytes make 12.
				Assert.Equal(12, ask(st, {3, 0, 100, 0, 5}).Length)
			End Using
		Finally
			slaves.DisconnectAll()
		End Try
	End Sub

	<Fact>
	Public Sub MasterWritesRegistersAndCoilsAndReadsThemBack()
		Dim slaves As New ModbusSlaves
		Dim regs As New MemoryArea With {.Name = "R", .Start = 1, .Size = 10}
		Dim s = newSlave(slaves, regs)
		s.MemoryAreas.Add(New MemoryArea With {.Name = "C", .IsRegisterArea = False, .Start = 1, .Size = 16})
		slaves.ConnectAll()
		Try
			Using c As New TcpClient("127.0.0.1", s.Port)
				Dim st = c.GetStream()
				' Function 16 writes the 1-based registers 3 and 4, and its reply echoes the start
				' and the count.
				Assert.Equal({16, 0, 2, 0, 2}, ask(st, {16, 0, 2, 0, 2, 4, &H12, &H34, &HAB, &HCD}).Select(Function(b) CInt(b)))
				Assert.Equal({6, 0, 0, 0, 9}, ask(st, {6, 0, 0, 0, 9}).Select(Function(b) CInt(b)))
				' Function 4 reads the same register area that functions 16 and 6 wrote.
				Dim r = ask(st, {4, 0, 0, 0, 4})
				Assert.Equal({9, 0, &H1234, &HABCD}, {reg(r, 0), reg(r, 1), reg(r, 2), reg(r, 3)})
				ask(st, {5, 0, 9, &HFF, 0})
				' Function 15 writes coils 0 to 2 from the value 5 (binary 101), setting coils 0
				' and 2, after function 5 set coil 9 with &HFF00.
				ask(st, {15, 0, 0, 0, 3, 1, 5})
				' Ten coils fit in 2 bytes: 5 for coils 0 and 2, and 2 for coil 9, which is bit 1
				' of the second byte.
				Assert.Equal({1, 2, 5, 2}, ask(st, {1, 0, 0, 0, 10}).Select(Function(b) CInt(b)))
				' A coil value other than &HFF00 or 0 gets exception 3; the unsupported function 7
				' below gets exception 1.
				Assert.Equal({&H85, 3}, ask(st, {5, 0, 0, &H12, &H34}).Select(Function(b) CInt(b)))
				Assert.Equal({&H87, 1}, ask(st, {7}).Select(Function(b) CInt(b)))
			End Using
		Finally
			slaves.DisconnectAll()
		End Try
	End Sub

	<Fact>
	Public Sub DropOverMappedRegistersRemovesThoseVariablesAndTheirMappings()
		Dim slaves As New ModbusSlaves
		Dim area As New MemoryArea With {.Name = "A", .Start = 1, .Size = 10}
		newSlave(slaves, area)
		Dim dict As New Dictionary(Of Variable, Mapping.Mapping)
		Dim maps As New List(Of Mapping.Mapping)
		' Two booleans share register 1, the Int32 takes registers 2 and 3, and the Int16 takes 4;
		' each variable gets one Mapping, held in both maps and dict.
		For Each v In {New Variable With {.Name = "0", .AddressBase1 = 1, .DataType = ModbusSlaveDataType.TypeBoolean, .Bit = 0},
					   New Variable With {.Name = "1", .AddressBase1 = 1, .DataType = ModbusSlaveDataType.TypeBoolean, .Bit = 5},
					   New Variable With {.Name = "2", .AddressBase1 = 2, .DataType = ModbusSlaveDataType.TypeInteger32},
					   New Variable With {.Name = "3", .AddressBase1 = 4, .DataType = ModbusSlaveDataType.TypeInteger16}}
			area.Variables.Add(v)
			Dim m As New Mapping.Mapping(New ModbusSlaveMap(v), New ModbusSlaveMap(v))
			maps.Add(m)
			dict.Add(v, m)
		Next
		Using f As New Form, ctl As New ModbusSlaveControl With {.Dock = DockStyle.Fill}
			f.Controls.Add(ctl)
			f.Show()
			ctl.UpdateTV(slaves, dict, maps)
			Assert.Same(area, ctl.MemoryArea)
			Dim g = ctl.Controls.OfType(Of DataGridView)().Single()
			Assert.Equal(10, g.Rows.Count)   ' bits 0 and 5 of 1, the Int32 at 2-3, 4, free 5..10
			' Row 1 is the second boolean, so the starting row reads as register 1, bit 5.
			g.CurrentCell = g.Rows(1).Cells(0)
			Dim address As UShort, bit As Integer
			Assert.True(ctl.GetStartingRow(address, bit))
			Assert.Equal({1, 5}, {CInt(address), bit})
			' booleans from bit 5 of register 1 on, past one full register: bit 0 stays
			ctl.EliminaVariabili(True, 1, 1)
			Assert.Equal({"0", "3"}, area.Variables.Select(Function(v) v.Name))
			' The removal also takes the two mappings out of both the list and the dictionary,
			' bringing each from 4 to 2.
			Assert.Equal(2, maps.Count)
			Assert.Equal(2, dict.Count)
		End Using
	End Sub

End Class
