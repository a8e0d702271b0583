' Byte-sized action-response kinds numbered from 1: Normal 1 up to NextBlock 4.
Namespace Driver.Cosem
	Public Enum ActionResponseTypeEnum As Byte
		[Normal] = 1
		WithBlock
		WithList
		NextBlock
	End Enum
End Namespace
