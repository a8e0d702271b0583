Option Explicit On
Option Strict On
Option Infer Off

Namespace DriverIO

	''' <summary>
	''' Settings of one COM line: Port is the COM number (see RS232.PortName).
	''' </summary>
	Public Class SerialParameters

		''' <summary>
		''' Holds the settings of one serial line as values fixed at construction. Every field is
		''' ReadOnly and set only in the constructor, and each property just returns its field, so
		''' an instance never changes once built. Nothing here checks the values, so a zero or
		''' negative port or baud rate is stored as given.
		''' </summary>
		Private ReadOnly mPort As Integer
		Private ReadOnly mBaudRate As Integer
		Private ReadOnly mDataBits As Integer
		Private ReadOnly mStopBits As StopBitEnum
		Private ReadOnly mParity As ParityEnum
		Private ReadOnly mFlowControl As FlowControlEnum

		''' <summary>
		''' When flowControl is left out, the line is stored with FlowControlEnum.None.
		''' </summary>
		Public Sub New(ByVal port As Integer, ByVal baudRate As Integer, ByVal dataBits As Integer, ByVal stopBits As StopBitEnum, ByVal parity As ParityEnum, Optional ByVal flowControl As FlowControlEnum = FlowControlEnum.None)
			mPort = port
			mBaudRate = baudRate
			mDataBits = dataBits
			mStopBits = stopBits
			mParity = parity
			mFlowControl = flowControl
		End Sub

		Public ReadOnly Property Port() As Integer
			Get
				Return mPort
			End Get
		End Property

		Public ReadOnly Property BaudRate() As Integer
			Get
				Return mBaudRate
			End Get
		End Property

		Public ReadOnly Property DataBits() As Integer
			Get
				Return mDataBits
			End Get
		End Property

		Public ReadOnly Property StopBits() As StopBitEnum
			Get
				Return mStopBits
			End Get
		End Property

		Public ReadOnly Property Parity() As ParityEnum
			Get
				Return mParity
			End Get
		End Property

		Public ReadOnly Property FlowControl() As FlowControlEnum
			Get
				Return mFlowControl
			End Get
		End Property

	End Class

End Namespace
