Namespace Data

	''' <summary>
	''' Data type of a database column; DataLayer.GetSqlDatatype gives each database's SQL type.
	''' Varchar takes the column length, String is text of any length. The short names are the
	''' same types as the Type* ones. A program variable's type is a ProtocolDataType code, so the
	''' members of the same name take that code (TypeString that of a visible string); the others
	''' take codes no ProtocolDataType has.
	''' </summary>
	Public Enum DatabaseDataType
		TypeBoolean = 3
		TypeUnsigned8 = 17
		TypeInteger16 = 16
		TypeInteger32 = 5
		TypeUnsigned32 = 6
		TypeInteger64 = 20
		TypeInteger128 = 100
		TypeFloat32 = 23
		TypeFloat64 = 24
		TypeDateTime = 25
		TypeString = 10
		Varchar = 101
		Int16 = TypeInteger16
		Int32 = TypeInteger32
		Float = TypeFloat64
		DateTime = TypeDateTime
		[String] = TypeString
	End Enum

End Namespace
