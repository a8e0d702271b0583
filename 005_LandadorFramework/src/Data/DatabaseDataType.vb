Namespace Data

	''' <summary>
	''' Data type of a database column; DataLayer.GetSqlDatatype gives each database's SQL type.
	''' Varchar takes the column length, String is text of any length. The short names are the
	''' same types as the Type* ones.
	''' </summary>
	Public Enum DatabaseDataType
		TypeBoolean
		TypeUnsigned8
		TypeInteger16
		TypeInteger32
		TypeUnsigned32
		TypeInteger64
		TypeInteger128
		TypeFloat32
		TypeFloat64
		TypeDateTime
		TypeString
		Varchar
		Int16 = TypeInteger16
		Int32 = TypeInteger32
		Float = TypeFloat64
		DateTime = TypeDateTime
		[String] = TypeString
	End Enum

End Namespace
