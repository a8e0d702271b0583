Imports System.Globalization

Namespace Data.Layer

	''' <summary>SQL Server through System.Data.SqlClient.</summary>
	Public Class MsSqlDataLayer
		Inherits DataLayer

		Public Sub New(ByVal connectionString As String)
			mConnection = New SqlClient.SqlConnection(connectionString)
		End Sub

		Public Overrides ReadOnly Property DatabaseType As DatabaseTypes
			Get
				Return DatabaseTypes.MsSql
			End Get
		End Property

		Protected Overrides ReadOnly Property NameDelimiters As String()
			Get
				Return {"[", "]"}
			End Get
		End Property

		Protected Overrides Function TablesQuery(ByVal includeViews As Boolean) As String
			If includeViews Then
				' @type is filled by the base GetTables with TablesQueryType, "BASE TABLE", which
				' skips views unless they are asked for here.
				Return "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = @type OR TABLE_TYPE = 'VIEW'"
			End If
			Return "SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = @type"
		End Function

		' ISO 8601 with the T is read the same whatever the server's language.
		Public Overrides Function DateTimeToString(ByVal value As Date) As String
			Return "'" & value.ToString("yyyy-MM-ddTHH:mm:ss", CultureInfo.InvariantCulture) & "'"
		End Function

		Public Overrides Function DateTimeMsToString(ByVal value As Date) As String
			' Same form as DateTimeToString, with milliseconds added after the seconds.
			Return "'" & value.ToString("yyyy-MM-ddTHH:mm:ss.fff", CultureInfo.InvariantCulture) & "'"
		End Function

		Public Overrides Function GetSqlDatatype(ByVal type As DatabaseDataType, ByVal length As Integer) As String
			Select Case type
				Case DatabaseDataType.TypeBoolean
					Return "BIT"
				Case DatabaseDataType.TypeUnsigned8
					Return "TINYINT"
				Case DatabaseDataType.TypeInteger16
					Return "SMALLINT"
				Case DatabaseDataType.TypeInteger32
					Return "INT"
				Case DatabaseDataType.TypeUnsigned32, DatabaseDataType.TypeInteger64
					' UInteger values above Int32.MaxValue do not fit INT, so Unsigned32 takes
					' BIGINT like the 64-bit type.
					Return "BIGINT"
				Case DatabaseDataType.TypeInteger128
					' 38 is SQL Server's largest decimal precision, with no fraction digits.
					Return "DECIMAL(38,0)"
				Case DatabaseDataType.TypeFloat32
					Return "REAL"
				Case DatabaseDataType.TypeFloat64
					Return "FLOAT"
				Case DatabaseDataType.TypeDateTime
					Return "DATETIME"
				Case DatabaseDataType.Varchar
					' The length is raised to at least 1 and has no upper clamp, unlike Access.
					' String and other types fall to NVARCHAR(MAX).
					Return "NVARCHAR(" & Math.Max(length, 1) & ")"
				Case Else
					Return "NVARCHAR(MAX)"
			End Select
		End Function

	End Class

End Namespace
