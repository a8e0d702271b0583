Namespace Driver

	Public Enum MeterTask
		None
		Readout
		ReadVariables
		ReadLoadProfile1
		ReadLoadProfile2
	End Enum

	Public Enum ProtocolType
		IEC
		DLMS
	End Enum

	Public Enum DownloadType
		LoadProfile_1
		LoadProfile_2
		LoadProfile_1_2
	End Enum

	''' <summary>
	''' The values up to 27 match the DLMS data-type tags. The array members start at 200, so they
	''' collide with none of those tags.
	''' </summary>
	Public Enum ProtocolDataType
		TypeBoolean = 3
		BitString = 4
		TypeInteger32 = 5
		TypeUnsigned32 = 6
		OctetString = 9
		VisibleString = 10
		TypeInteger8 = 15
		TypeInteger16 = 16
		TypeUnsigned8 = 17
		TypeUnsigned16 = 18
		TypeInteger64 = 20
		TypeUnsigned64 = 21
		TypeFloat32 = 23
		TypeFloat64 = 24
		TypeDateTime = 25
		TypeDate = 26
		TypeTime = 27

		ArrayUnsigned8 = 200
		ArrayUnsigned16 = 201
		ArrayUnsigned32 = 202
		ArrayUnsigned64 = 203
		ArrayInteger8 = 204
		ArrayInteger16 = 205
		ArrayInteger32 = 206
		ArrayInteger64 = 207
		ArrayFloat32 = 208
		ArrayFloat64 = 209
	End Enum

	Enum ProtocolMode
		A
		B
		C
		E
	End Enum

	Enum ModeControl
		Readout
		Programming
		HDLC
	End Enum

	Enum ProtocolControl
		Normal
		Secondary
		HDLC
	End Enum

	''' <summary>
	''' Bad is -1, so hhmmss is 0 and an uninitialised DateTimeFormat reads as hhmmss, not Bad.
	''' </summary>
	Enum DateTimeFormat
		Bad = -1
		hhmmss
		YYMMDD
		YYMMDDhhmm
		zYYMMDD
		zhhmmss
		zYYMMDDhhmmss
	End Enum


	''' <summary>
	''' Itron and ItronSL7000 are both 2, so they compare equal. The members after them continue
	''' from 3, EMH being 3.
	''' </summary>
	Public Enum MeterType
		Generic
		ElsterA1700i
		Itron
		ItronSL7000 = 2
		EMH
		CewePrometer
		Iskra
		Landis
		MetCom
		HoneywellAS3x00
		Pozyton
		Landis2
		DPEE
	End Enum

	Enum MessageDefinitions
		Request
		Identification
		AckOptionSelect
		Data
		Ack
		Nak
		ProgrammingCmd
		ProgrammingCmdPartialBlock
		ProgrammingData
		ProgrammingDataPartialBlock
		[Error]
		[Break]
		Block
		PozytonIdentification
		None
	End Enum

	''' <summary>
	''' Each value equals its speed in bits per second, so casting to Integer gives the serial
	''' speed.
	''' </summary>
	Enum Baudrate
		BD_300 = 300
		BD_600 = 600
		BD_1200 = 1200
		BD_2400 = 2400
		BD_4800 = 4800
		BD_9600 = 9600
		BD_19200 = 19200
		BD_38400 = 38400
		BD_57600 = 57600
		BD_115200 = 115200
	End Enum

	Enum Fase
		''' <summary>
		''' <ul>
		'''	<li>Wait</li>
		''' <li>Enable Reading Timer</li>
		''' <li>Execute – if Execute Test Mode – Close Relay</li>
		''' <li>Disable all interrupt</li>
		''' </ul>
		''' </summary>
		Start
		''' <summary>
		''' Start a communication phase
		''' </summary>
		StartCom
		''' <summary>
		''' Send a NULL string
		''' </summary>
		SendNullString
		''' <summary>
		''' Send required identification
		''' </summary>
		RequestIdentification
		''' <summary>
		''' Send set mode
		''' </summary>
		SetMode
		''' <summary>
		''' Readout phase
		''' </summary>
		Readout
		''' <summary>
		''' DataExchange phase
		''' </summary>
		DataExchange
		''' <summary>
		''' Stop a communication phase
		''' </summary>
		StopCom
		SendPasswordW5
		SendLoginPassword
		W5
		DlmsProtocol
		PozytonIdentification
	End Enum

	''' <summary>
	''' None is -1, so an uninitialised Command reads as Password, which is 0.
	''' </summary>
	Enum Command
		None = -1
		Password
		Write
		Read
		Execute
		[Break]
	End Enum

End Namespace
