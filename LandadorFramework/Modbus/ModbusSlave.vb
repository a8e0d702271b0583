Imports System.Net
Imports System.Net.Sockets
Imports System.Threading
Imports System.Xml.Serialization
Imports Landador.McLog

Namespace Modbus

	''' <summary>
	''' Slave Modbus TCP: serve sulla porta Port, su tutti gli indirizzi della macchina, le aree di
	''' memoria con FC 1, 2 (coil), 3, 4 (registri), 5, 15 (scrittura coil), 6, 16 (scrittura
	''' registri). Un indirizzo fuori da ogni area dà l'eccezione 02.
	''' </summary>
	Public Class ModbusSlave

		''' <summary>
		''' Created with Me so that every area added through the collection gets this slave as its
		''' Slave.
		''' </summary>
		Private ReadOnly mMemoryAreas As MemoryAreaCollection
		''' <summary>
		''' Non-Nothing only while listening. Connect and Disconnect use it as the state, and each
		''' accept thread compares it with its own listener to find out whether it was stopped.
		''' </summary>
		Private mListener As TcpListener
		''' <summary>
		''' Also serves as the lock for the client list, which the accept thread, every serving
		''' thread and Disconnect all touch.
		''' </summary>
		Private ReadOnly mClients As New List(Of TcpClient)
		Private mIsConnected As Boolean

		Public Event Log(ByVal sender As Object, ByVal e As LogEventArgs)
		Public Event ConnectedChanged(ByVal sender As Object, ByVal e As EventArgs)

		Public Sub New()
			mMemoryAreas = New MemoryAreaCollection(Me)
		End Sub

		Public Property Name As String = String.Empty
		Public Property Port As Integer = 502

		Public ReadOnly Property MemoryAreas As MemoryAreaCollection
			Get
				Return mMemoryAreas
			End Get
		End Property

		''' <summary>Collezione che contiene lo slave (impostata da ModbusSlaves.Add).</summary>
		<XmlIgnore()>
		Public Property Owner As ModbusSlaves

		''' <summary>True mentre lo slave è in ascolto.</summary>
		Public ReadOnly Property IsConnected As Boolean
			Get
				Return mIsConnected
			End Get
		End Property

		Public Sub Connect()
			' Calling Connect while already listening does nothing. A bind failure, for example on
			' a port in use, is only logged and leaves the slave disconnected.
			If mListener IsNot Nothing Then Return
			Try
				Dim l As New TcpListener(IPAddress.Any, Port)
				l.Start()
				mListener = l
			Catch ex As Exception
				scriviLog(ex.Message, TipoLog.Errore)
				Return
			End Try
			' The thread receives this listener instance, not the field, so it can later detect
			' that Disconnect or a new Connect has replaced it.
			Dim t As New Thread(AddressOf accetta) With {.IsBackground = True, .Name = "Modbus slave " & Name}
			t.Start(mListener)
			setConnected(True)
		End Sub

		Public Sub Disconnect()
			Dim l = mListener
			If l Is Nothing Then Return
			' The field is cleared before Stop: AcceptTcpClient then throws and ends accetta, and
			' a client accepted at that moment fails the check inside the lock.
			mListener = Nothing
			l.Stop()
			SyncLock mClients
				For Each c In mClients
					c.Close()
				Next
				mClients.Clear()
			End SyncLock
			setConnected(False)
		End Sub

		Private Sub setConnected(ByVal value As Boolean)
			If mIsConnected = value Then Return
			mIsConnected = value
			RaiseEvent ConnectedChanged(Me, EventArgs.Empty)
		End Sub

		Private Sub scriviLog(ByVal msg As String, ByVal tipo As TipoLog)
			RaiseEvent Log(Me, New LogEventArgs("Slave " & Name & ": " & msg, tipo))
		End Sub

		Private Sub accetta(ByVal o As Object)
			Dim l = DirectCast(o, TcpListener)
			Do
				Dim c As TcpClient
				Try
					c = l.AcceptTcpClient()
				Catch ex As Exception
					Return ' listener fermato
				End Try
				SyncLock mClients
					' This check runs under the same lock that Disconnect uses, so a client
					' accepted during Disconnect is closed instead of being added after the list
					' was cleared.
					If mListener IsNot l Then c.Close() : Return
					mClients.Add(c)
				End SyncLock
				Dim t As New Thread(AddressOf servi) With {.IsBackground = True}
				t.Start(c)
			Loop
		End Sub

		Private Sub servi(ByVal o As Object)
			Dim c = DirectCast(o, TcpClient)
			' The endpoint is kept as a string so the disconnect message can still name it after
			' the socket is closed.
			Dim remoto As String = c.Client.RemoteEndPoint.ToString()
			scriviLog("master " & remoto & " connected", TipoLog.Info)
			Try
				Dim s = c.GetStream()
				' Holds the 7-byte MBAP header: transaction id in bytes 0-1, protocol id in 2-3,
				' length in 4-5, unit id in 6. The length counts the unit id plus the PDU.
				Dim header(6) As Byte
				Do
					If Not leggi(s, header, 7) Then Exit Do
					Dim len As Integer = header(4) * 256 + header(5)
					' An out-of-range length closes the connection without a reply. Length 6 means
					' a 5-byte PDU, because the unit id is already read.
					If len < 2 OrElse len > 254 Then Exit Do
					Dim pdu(len - 2) As Byte
					If Not leggi(s, pdu, pdu.Length) Then Exit Do
					Dim risposta = Elabora(pdu)
					' The reply frame copies the transaction and protocol ids, echoes the unit id,
					' and sets the length to the response size plus one for the unit id.
					Dim frame(6 + risposta.Length) As Byte
					Array.Copy(header, frame, 4)
					frame(4) = CByte((risposta.Length + 1) >> 8)
					frame(5) = CByte((risposta.Length + 1) And &HFF)
					frame(6) = header(6)
					Array.Copy(risposta, 0, frame, 7, risposta.Length)
					s.Write(frame, 0, frame.Length)
				Loop
			Catch ex As Exception
				' connessione chiusa
			End Try
			SyncLock mClients
				mClients.Remove(c)
			End SyncLock
			c.Close()
			scriviLog("master " & remoto & " disconnected", TipoLog.Info)
		End Sub

		''' <summary>
		''' Loops because Read can return fewer bytes than asked. It returns False when the stream
		''' ends before n bytes arrive.
		''' </summary>
		Private Shared Function leggi(ByVal s As IO.Stream, ByVal buf As Byte(), ByVal n As Integer) As Boolean
			Dim letti As Integer = 0
			While letti < n
				Dim r = s.Read(buf, letti, n - letti)
				If r <= 0 Then Return False
				letti += r
			End While
			Return True
		End Function

		''' <summary>Prima area del tipo richiesto che contiene tutti gli indirizzi.</summary>
		Friend Function FindArea(ByVal isRegister As Boolean, ByVal addressBase1 As Integer, ByVal count As Integer) As MemoryArea
			' The first matching area in list order wins, so when areas overlap, the one added
			' earlier serves the request.
			For Each a In mMemoryAreas
				If a.IsRegisterArea = isRegister AndAlso a.Contains(addressBase1, count) Then Return a
			Next
			Return Nothing
		End Function

		''' <summary>Risponde a una PDU Modbus (codice funzione e dati).</summary>
		Friend Function Elabora(ByVal pdu As Byte()) As Byte()
			Dim fc As Byte = pdu(0)
			' An unsupported function code gives exception 01. A PDU too short for address and
			' quantity gives 03.
			If Array.IndexOf(New Byte() {1, 2, 3, 4, 5, 6, 15, 16}, fc) < 0 Then Return eccezione(fc, 1)
			If pdu.Length < 5 Then Return eccezione(fc, 3)
			' Converts the protocol's zero-based address to base 1, so protocol address 0 matches
			' Start 1.
			Dim addr As Integer = pdu(1) * 256 + pdu(2) + 1
			Dim qty As Integer = pdu(3) * 256 + pdu(4)
			Select Case fc
				Case 1, 2, 3, 4
					Dim isReg As Boolean = fc >= 3
					If qty < 1 OrElse qty > If(isReg, 125, 2000) Then Return eccezione(fc, 3)
					Dim a = FindArea(isReg, addr, qty)
					If a Is Nothing Then Return eccezione(fc, 2)
					Dim v = a.Read(addr, qty)
					Dim r As Byte()
					If isReg Then
						' Layout is fc, byte count, then big-endian registers. With qty 3 the
						' array has 8 bytes and r(1) = 6.
						r = New Byte(1 + qty * 2) {}
						For i As Integer = 0 To qty - 1
							r(2 + i * 2) = CByte(v(i) >> 8)
							r(3 + i * 2) = CByte(v(i) And &HFF)
						Next
					Else
						' Coils are packed low bit first. With qty 10 there are 2 data bytes, and
						' coil 9 is bit 1 of the second byte.
						r = New Byte(1 + (qty + 7) \ 8) {}
						For i As Integer = 0 To qty - 1
							If v(i) <> 0 Then r(2 + i \ 8) = CByte(r(2 + i \ 8) Or (1 << (i Mod 8)))
						Next
					End If
					r(0) = fc
					r(1) = CByte(r.Length - 2)
					Return r
				Case 5, 6
					' qty è il valore da scrivere
					If fc = 5 AndAlso qty <> &HFF00 AndAlso qty <> 0 Then Return eccezione(fc, 3)
					Dim a = FindArea(fc = 6, addr, 1)
					If a Is Nothing Then Return eccezione(fc, 2)
					a.Write(addr, {CUShort(If(fc = 5, If(qty = 0, 0, 1), qty))})
					passaScritti(a, addr, 1)
					Return CType(pdu.Clone(), Byte())
				Case 15, 16
					Dim isReg As Boolean = fc = 16
					Dim nb As Integer = If(isReg, qty * 2, (qty + 7) \ 8)
					' Also checks that the declared byte count matches the quantity and that the
					' data is present. FC 16 with qty 2 needs nb = 4 and at least 10 PDU bytes.
					If qty < 1 OrElse qty > If(isReg, 123, 1968) OrElse pdu.Length < 6 + nb OrElse pdu(5) <> nb Then Return eccezione(fc, 3)
					Dim a = FindArea(isReg, addr, qty)
					If a Is Nothing Then Return eccezione(fc, 2)
					Dim v(qty - 1) As UShort
					For i As Integer = 0 To qty - 1
						If isReg Then
							v(i) = CUShort(pdu(6 + i * 2) * 256 + pdu(7 + i * 2))
						Else
							' Coil i is taken from bit i Mod 8 of data byte i \ 8, the same
							' packing used for reads.
							v(i) = CUShort((pdu(6 + i \ 8) >> (i Mod 8)) And 1)
						End If
					Next
					a.Write(addr, v)
					passaScritti(a, addr, qty)
					Return New Byte() {fc, pdu(1), pdu(2), pdu(3), pdu(4)}
			End Select
			Return Nothing
		End Function

		''' <summary>
		''' Passa all'altro lato del Mapping, se accetta scritture, il valore ora nell'immagine di
		''' ogni variabile dell'area di cui il master ha scritto un registro (o coil).
		''' </summary>
		Private Shared Sub passaScritti(ByVal a As MemoryArea, ByVal addr As Integer, ByVal qty As Integer)
			' A variable is passed on when its span overlaps the written range. A variable at 10
			' with NumElements 2 spans 10..11, so a write to 11 alone includes it.
			For Each v In a.Variables
				Dim m = v.Map
				If m Is Nothing OrElse m.MappedVar Is Nothing OrElse Not m.MappedVar.IsWritable Then Continue For
				If v.AddressBase1 > addr + qty - 1 OrElse v.AddressBase1 + v.NumElements - 1 < addr Then Continue For
				' The value is read back from the whole image, so writing one word of a 32-bit
				' variable passes on that word combined with the other, unchanged word.
				m.MappedVar.Write(m.GetValue())
			Next
		End Sub

		Private Shared Function eccezione(ByVal fc As Byte, ByVal codice As Byte) As Byte()
			' The exception reply sets the high bit of the function code, so FC 3 becomes 0x83.
			Return New Byte() {CByte(fc Or &H80), codice}
		End Function

	End Class

End Namespace
