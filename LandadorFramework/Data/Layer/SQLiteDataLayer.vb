Namespace Data.Layer

	''' <summary>SQLite through Mono's Mono.Data.Sqlite.</summary>
	Public Class SQLiteDataLayer
		Inherits DataLayer

		Public Sub New(ByVal connectionString As String)
			mConnection = New Mono.Data.Sqlite.SqliteConnection(connectionString)
		End Sub

		Public Overrides ReadOnly Property DatabaseType As DatabaseTypes
			Get
				Return DatabaseTypes.SQLite
			End Get
		End Property

		Protected Overrides ReadOnly Property NameDelimiters As String()
			Get
				' Double quotes are SQLite's standard quoting of names, so [name] becomes "name".
				Return {"""", """"}
			End Get
		End Property

		Protected Overrides Function TablesQuery(ByVal includeViews As Boolean) As String
			If includeViews Then
				' sqlite_master also lists indexes and triggers; the type filter keeps only
				' tables, plus views when asked.
				Return "SELECT name FROM sqlite_master WHERE type = @type OR type = 'view'"
			End If
			Return "SELECT name FROM sqlite_master WHERE type = @type"
		End Function

		Protected Overrides ReadOnly Property TablesQueryType As String
			Get
				' sqlite_master writes its types in lower case, so the base "BASE TABLE" would
				' match no row.
				Return "table"
			End Get
		End Property

		Public Overrides Function GetSqlDatatype(ByVal type As DatabaseDataType, ByVal length As Integer) As String
			' SQLite derives a column's affinity from the words of its type name, so these names
			' choose storage rules rather than fixed sizes; Unsigned8 shares SMALLINT.
			Select Case type
				Case DatabaseDataType.TypeBoolean
					Return "BOOLEAN"
				Case DatabaseDataType.TypeUnsigned8, DatabaseDataType.TypeInteger16
					Return "SMALLINT"
				Case DatabaseDataType.TypeInteger32
					Return "INTEGER"
				Case DatabaseDataType.TypeUnsigned32, DatabaseDataType.TypeInteger64
					Return "BIGINT"
				Case DatabaseDataType.TypeInteger128
					Return "NUMERIC"
				Case DatabaseDataType.TypeFloat32, DatabaseDataType.TypeFloat64
					Return "REAL"
				Case DatabaseDataType.TypeDateTime
					Return "DATETIME"
				Case DatabaseDataType.Varchar
					Return "VARCHAR(" & Math.Max(length, 1) & ")"
				Case Else
					Return "TEXT"
			End Select
		End Function

	End Class

End Namespace
