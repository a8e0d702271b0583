' Friend byte-sized set-request kinds numbered from 1: Normal 1 up to
' WithListAndWithFirstDatablock 5.
Namespace Driver.Cosem
	Friend Enum SetTypeEnum As Byte
		Normal = 1
		WithFirstDataBlock
		WithDataBlock
		NormalWithList
		WithListAndWithFirstDatablock
	End Enum
End Namespace
