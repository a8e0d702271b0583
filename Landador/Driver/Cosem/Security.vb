' Byte security flags; AuthenticationEncryption ORs &H10 and &H20 into &H30.
Namespace Driver.Cosem
	Public Enum Security As Byte
		None = 0
		Authentication = &H10
		Encryption = &H20
		AuthenticationEncryption = Authentication Or Encryption
	End Enum
End Namespace
