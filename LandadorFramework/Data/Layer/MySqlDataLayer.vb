Namespace Data.Layer

	''' <summary>MySql and MariaDB through MySqlConnector.</summary>
	Public Class MySqlDataLayer
		Inherits DataLayer

		''' <summary>
		''' The statements are plain ones: the connection takes no part in an ambient (distributed)
		''' transaction that the process may hold, which MariaDB would refuse as an XA transaction.
		''' </summary>
		Public Sub New(ByVal connectionString As String)
			' The builder parses the given string and writes it back with only AutoEnlist changed.
			mConnection = New MySqlConnector.MySqlConnection(New MySqlConnector.MySqlConnectionStringBuilder(connectionString) With {.AutoEnlist = False}.ConnectionString)
		End Sub

		Public Overrides ReadOnly Property DatabaseType As DatabaseTypes
			Get
				Return DatabaseTypes.MySql
			End Get
		End Property

		Protected Overrides ReadOnly Property NameDelimiters As String()
			Get
				' With backticks, ReplaceDelimiters turns [name] into `name`.
				Return {"`", "`"}
			End Get
		End Property

		Protected Overrides Function TablesQuery(ByVal includeViews As Boolean) As String
			If includeViews Then
				' information_schema lists every schema on the server; DATABASE() keeps only the
				' connection's current database.
				Return "SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() AND (TABLE_TYPE = @type OR TABLE_TYPE = 'VIEW')"
			End If
			Return "SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() AND TABLE_TYPE = @type"
		End Function

		Public Overrides Function GetSqlDatatype(ByVal type As DatabaseDataType, ByVal length As Integer) As String
			Select Case type
				Case DatabaseDataType.TypeBoolean
					' TINYINT(1) is MySQL's usual column for a boolean.
					Return "TINYINT(1)"
				Case DatabaseDataType.TypeUnsigned8
					Return "TINYINT UNSIGNED"
				Case DatabaseDataType.TypeInteger16
					Return "SMALLINT"
				Case DatabaseDataType.TypeInteger32
					Return "INT"
				Case DatabaseDataType.TypeUnsigned32
					' UNSIGNED keeps the whole UInteger range in 4 bytes.
					Return "INT UNSIGNED"
				Case DatabaseDataType.TypeInteger64
					Return "BIGINT"
				Case DatabaseDataType.TypeInteger128
					Return "DECIMAL(39,0)"
				Case DatabaseDataType.TypeFloat32
					Return "FLOAT"
				Case DatabaseDataType.TypeFloat64
					Return "DOUBLE"
				Case DatabaseDataType.TypeDateTime
					' DATETIME(3) keeps milliseconds, so values written with DateTimeMsToString's
					' .fff are not truncated.
					Return "DATETIME(3)"
				Case DatabaseDataType.Varchar
					' The length is at least 1 with no upper clamp; String and other types become
					' TEXT.
					Return "VARCHAR(" & Math.Max(length, 1) & ")"
				Case Else
					Return "TEXT"
			End Select
		End Function

	End Class

End Namespace
