' Byte-sized action-request kinds numbered from 1: Normal 1 up to WithBlock 6.
Namespace Driver.Cosem
	Public Enum ActionTypeEnum As Byte
		[Normal] = 1
		[Next]
		WithList
		WithFirstBlock
		WithListAndFirstBlock
		WithBlock
	End Enum
End Namespace
