' Friend byte type codes, each assigned explicitly and not in numeric order.
Namespace Driver.Cosem
	Friend Enum UniversalType As Byte
		ObjectIdentifier = &H6
		OctetString = &H4
		GraphicString = &H80
	End Enum
End Namespace
