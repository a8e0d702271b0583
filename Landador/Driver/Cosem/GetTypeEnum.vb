' Byte-sized get-request kinds numbered from 1: Normal 1, Next 2, WithList 3.
Namespace Driver.Cosem
	Public Enum GetTypeEnum As Byte
		[Normal] = 1
		[Next]
		WithList
	End Enum
End Namespace
