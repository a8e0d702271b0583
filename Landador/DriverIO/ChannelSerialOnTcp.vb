Option Explicit On
Option Strict On
Option Infer Off

Imports System.Net.Sockets

Namespace DriverIO

	''' <summary>
	''' A serial byte stream carried by a TCP connection (a serial server or a meter's TCP port).
	''' A connection closed by the peer is reported as "Socket Disconnected".
	''' </summary>
	Public Class ChannelSerialOnTcp
		Inherits ChannelPh

		Private Const SocketDisconnected As String = "Socket Disconnected"

		Private ReadOnly mParameters As TCPParameters
		Private mSocket As Socket

		Public Sub New(ByVal parameters As TCPParameters)
			mParameters = parameters
		End Sub

		Public Function SocketConnected() As Boolean
			Dim s As Socket = mSocket
			If s Is Nothing Then Return False
			Try
				' Readable with nothing to read means the peer has closed.
				Return s.Connected AndAlso Not (s.Poll(0, SelectMode.SelectRead) AndAlso s.Available = 0)
			Catch ex As Exception
				Return False
			End Try
		End Function

		Protected Overrides Sub OpenChannel()
			Dim client As New TcpClient()
			client.Connect(mParameters.Host, mParameters.Port)
			mSocket = client.Client
		End Sub

		Protected Overrides Sub CloseChannel()
			Dim s As Socket = mSocket
			mSocket = Nothing
			If s IsNot Nothing Then s.Close()
		End Sub

		Protected Overrides Sub WriteChannel(ByVal bytes() As Byte)
			Dim s As Socket = mSocket
			If s Is Nothing Then Throw New InvalidOperationException(SocketDisconnected)
			s.Send(bytes)
		End Sub

		Protected Overrides Function ReadChannel(ByVal buffer() As Byte, ByVal timeout As Integer) As Integer
			Dim s As Socket = mSocket
			If s Is Nothing Then Throw New InvalidOperationException(SocketDisconnected)
			If Not s.Poll(timeout * 1000, SelectMode.SelectRead) Then Return 0
			Dim count As Integer = s.Receive(buffer)
			If count = 0 Then Throw New InvalidOperationException(SocketDisconnected)
			Return count
		End Function

	End Class

End Namespace
