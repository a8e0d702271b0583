' Enumerations used when talking to a meter. Under Driver.Cosem they cover authentication levels
' and referencing kinds. Under Driver.CosemIC they cover numeric object class identifiers, access
' modes, control modes and control states.
Imports Landador.Driver.Cosem

Namespace Driver.Cosem

#Region " Client/Server State "

	Public Enum AuthenticationType
		NO_SECURITY
		LOW_SECURITY
		HIGH_SECURITY
		HIGH_SECURITY_MD5
		HIGH_SECURITY_SHA1
		HIGH_SECURITY_GMAC
		HIGH_SECURITY_SHA256
		HIGH_SECURITY_ECDSA
	End Enum

	Public Enum ReferencingType
		SN
		LN
	End Enum

#End Region

End Namespace

Namespace Driver.CosemIC

	''' <summary>
	''' Values are sparse and stored as UInt16; gaps such as 2, 13 or 16 have no member, so casting
	''' an arbitrary number can give an unnamed value.
	''' </summary>
	Public Enum ClassID As UInt16
		Base = 0
		Data = 1
		Register = 3
		ExtendedRegister = 4
		DemandRegister = 5
		RegisterActivation = 6
		ProfileGeneric = 7
		Clock = 8
		ScriptTable = 9
		Schedule = 10
		SpecialDaysTable = 11
		AssociationSN = 12
		AssociationLN = 15
		SapAssignment = 17
		IecLocalPortSetup = 19
		ActivityCalendar = 20
		RegisterMonitor = 21
		SingleActionSchedule = 22
		IecHdlcSetup = 23
		IecTwistedPairSetup = 24
		UtilityTables = 26
		PstnModemConfiguration = 27
		PstnAutoAnswer = 28
		PstnAutoDial = 29
		TcpUdpSetup = 41
		IPV4Setup = 42
		EthernetSetup = 43
		PPPSetup = 44
		GprsModemSetup = 45
		SmtpSetup = 46
		RegisterTable = 61
		StatusMapping = 63
		DisconnectControl = 70
		Limiter = 71
		''' <summary>
		''' BadClassID takes 65535, the top of the UInt16 range, so it never equals a listed class.
		''' </summary>
		BadClassID = UInt16.MaxValue
	End Enum

	Public Enum AccessMode As Byte
		NoAccess
		[ReadOnly]
		[WriteOnly]
		ReadAndWrite
	End Enum

	Public Enum ControlMode
		None
		Mode1
		Mode2
		Mode3
		Mode4
		Mode5
		Mode6
	End Enum

	Public Enum ControlState
		Disconnected
		Connected
		ReadyForReconnection
	End Enum
End Namespace
