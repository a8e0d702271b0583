' Carries serial-style traffic over TCP inside Consereth frames: a Message_ID byte, a two-byte
' length with its high byte first, then the payload. Send adds this header, and OnData checks it
' and strips it before passing the payload to the base class.
Option Explicit On
Option Strict On
Option Infer Off

Imports Landador.Utils
Imports Landador.Extensions

Namespace DriverIO

	Friend Class ChannelConserethOnTcp
		Inherits ChannelSerialOnTcp

		' gestione protocollo Consereth: vedi pag.16
		Const MESSAGE_ID_DATA As Byte = &H3

		Public Sub New(ByVal parameters As TCPParameters)
			MyBase.New(parameters)
			' This check is installed after the base constructor has run. From then on, every
			' received buffer is judged by checkIncomingDataFunction.
			MyBase.CheckIncomingData = AddressOf checkIncomingDataFunction
		End Sub

		Protected Overrides Sub OnData(ByVal bytes() As Byte)
			If bytes.Length < 4 Then
				OnError("Illegal length " & bytes.Length.ToString)
				Return
			End If
			' notificare l'errore solo al pacchetto successivo
			' senza interrompere il riconoscimento dei protocolli
			If bytes(0) <> MESSAGE_ID_DATA Then         ' 1 byte Message_ID
				OnError("Illegal Consereth Message_ID {0}".FormatWith(bytes(0)))
			End If
			Dim length As UShort = Converter.Bytes_To_UShort(bytes(2), bytes(1))    ' 2 byte Length
			If length <> bytes.Length - 3 Then
				OnError("Illegal Consereth length " & length.ToString)
				' A declared length shorter than the payload is reported but still delivered, cut
				' to that length. A longer one means bytes are missing, so nothing is passed on.
				If length > bytes.Length - 3 Then Return
			End If
			Dim databuffer(0 To length - 1) As Byte
			Array.Copy(bytes, 3, databuffer, 0, length)
			MyBase.OnData(databuffer)
		End Sub

		Public Overrides Function Send(ByVal bytes() As Byte) As Boolean
			Dim datalist As New List(Of Byte)
			datalist.Add(MESSAGE_ID_DATA)
			' Payloads over 65535 bytes fail this conversion. For example, 300 bytes give the
			' header 03 01 2C.
			Dim length As UShort = CType(bytes.Length, UShort)
			datalist.Add(length.HiByte)     ' 2 byte Length
			datalist.Add(length.LoByte)
			datalist.AddRange(bytes)
			Return MyBase.Send(datalist.ToArray)
		End Function

		Private Function checkIncomingDataFunction(ByVal bytes() As Byte) As Integer
			If bytes.Length < 4 Then Return -3
			Dim length As UShort = Converter.Bytes_To_UShort(bytes(2), bytes(1))    ' 2 byte Length
			If length > bytes.Length - 3 Then Return -1
			Return -2
		End Function

	End Class

End Namespace
