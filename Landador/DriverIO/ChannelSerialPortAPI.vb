Option Explicit On
Option Strict On
Option Infer Off

Imports System.IO.Ports

Namespace DriverIO

	''' <summary>
	''' A local COM line through System.IO.Ports; the COM number becomes a device by
	''' RS232.PortName.
	''' </summary>
	Public Class ChannelSerialPortAPI
		Inherits ChannelPh

		''' <summary>
		''' The port object lives as long as the channel. The constructor applies the settings, and
		''' ChangeSettings can apply them again later, even while the port is open.
		''' </summary>
		Private ReadOnly mSerialPort As New SerialPort()
		' set when the device is a pseudo-terminal that SerialPort could not open
		Private mTerminal As PseudoTerminal

		Public Sub New(ByVal parameters As SerialParameters)
			' The name is set here, but the port is opened only by OpenChannel, on the worker
			' thread that Connect starts.
			mSerialPort.PortName = RS232.PortName(parameters.Port)
			applySettings(parameters)
		End Sub

		Public ReadOnly Property SerialPort As SerialPort
			Get
				Return mSerialPort
			End Get
		End Property

		''' <summary>
		''' Waits sleep ms, so the last message leaves at the old speed, then applies the new
		''' settings to the open port.
		''' </summary>
		Public Sub ChangeSettings(ByVal parameters As SerialParameters, ByVal sleep As Integer)
			If sleep > 0 Then Threading.Thread.Sleep(sleep)
			applySettings(parameters)
		End Sub

		''' <summary>
		''' Discards are skipped on a closed port. For a pseudo-terminal, reads with a 0 ms wait
		''' repeat until one returns nothing, which drains whatever was queued.
		''' </summary>
		Public Sub ClearInputBuffer()
			If mSerialPort.IsOpen Then mSerialPort.DiscardInBuffer()
			If mTerminal IsNot Nothing Then
				Dim buffer(255) As Byte
				While mTerminal.Read(buffer, 0) > 0
				End While
			End If
		End Sub

		''' <summary>
		''' Only Even, Two and RtsCts are mapped as such; every other value falls back to no parity,
		''' one stop bit and no handshake.
		''' </summary>
		Private Sub applySettings(ByVal parameters As SerialParameters)
			With mSerialPort
				.BaudRate = parameters.BaudRate
				.DataBits = parameters.DataBits
				If parameters.Parity = ParityEnum.Even Then
					.Parity = Parity.Even
				Else
					.Parity = Parity.None
				End If
				If parameters.StopBits = StopBitEnum.Two Then
					.StopBits = StopBits.Two
				Else
					.StopBits = StopBits.One
				End If
				If parameters.FlowControl = FlowControlEnum.RtsCts Then
					.Handshake = Handshake.RequestToSend
				Else
					.Handshake = Handshake.None
				End If
			End With
		End Sub

		Protected Overrides Sub OpenChannel()
			Try
				mSerialPort.Open()
			Catch ex As IO.IOException When Environment.OSVersion.Platform = PlatformID.Unix
				mTerminal = New PseudoTerminal(mSerialPort.PortName)
			End Try
		End Sub

		''' <summary>
		''' Clearing mTerminal sends later writes and reads back to the SerialPort.
		''' </summary>
		Protected Overrides Sub CloseChannel()
			If mSerialPort.IsOpen Then mSerialPort.Close()
			If mTerminal IsNot Nothing Then mTerminal.Dispose()
			mTerminal = Nothing
		End Sub

		Protected Overrides Sub WriteChannel(ByVal bytes() As Byte)
			If mTerminal IsNot Nothing Then
				mTerminal.Write(bytes)
			Else
				mSerialPort.Write(bytes, 0, bytes.Length)
			End If
		End Sub

		Protected Overrides Function ReadChannel(ByVal buffer() As Byte, ByVal timeout As Integer) As Integer
			If mTerminal IsNot Nothing Then Return mTerminal.Read(buffer, timeout)
			' The timeout is set on each call, so each wait lasts only as long as the poll
			' interval ChannelPh passes. A TimeoutException becomes 0, the "nothing came" result
			' that the receive loop expects.
			mSerialPort.ReadTimeout = timeout
			Try
				Return mSerialPort.Read(buffer, 0, buffer.Length)
			Catch ex As TimeoutException
				Return 0
			End Try
		End Function

	End Class

End Namespace
