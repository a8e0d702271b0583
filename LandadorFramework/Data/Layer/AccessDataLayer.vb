Imports System.Data.Common
Imports System.Globalization

Namespace Data.Layer

	''' <summary>
	''' Access through OleDb. Mono's OleDb throws even from a finalizer, which ends the process, so
	''' under Mono no OleDbConnection is created and Open reports the type as not available.
	''' </summary>
	Public Class AccessDataLayer
		Inherits DataLayer

		''' <summary>
		''' The check runs once per process; the type Mono.Runtime exists only under the Mono
		''' runtime.
		''' </summary>
		Private Shared ReadOnly msIsMono As Boolean = Type.GetType("Mono.Runtime") IsNot Nothing

		Public Sub New(ByVal connectionString As String)
			' Under Mono, mConnection stays Nothing, so Connected is False and Open throws.
			If Not msIsMono Then
				mConnection = New OleDb.OleDbConnection(connectionString)
			End If
		End Sub

		Public Overrides ReadOnly Property DatabaseType As DatabaseTypes
			Get
				Return DatabaseTypes.Access
			End Get
		End Property

		Protected Overrides ReadOnly Property NameDelimiters As String()
			Get
				Return {"[", "]"}
			End Get
		End Property

		Public Overrides Sub Open()
			If mConnection Is Nothing Then
				Dim ex As New NotSupportedException("Access (OleDb) is not available on this platform")
				' As in the base Open, IsError, LastError and DatabaseError are set before the
				' throw.
				onError(ex)
				Throw ex
			End If
			MyBase.Open()
		End Sub

		Public Overrides Function GetTables(ByVal includeViews As Boolean) As List(Of String)
			Dim tables As New List(Of String)
			' The table list comes from the OleDb schema rowset rather than a TablesQuery, and it
			' needs an open connection.
			Dim dt As DataTable = DirectCast(mConnection, OleDb.OleDbConnection).GetOleDbSchemaTable(OleDb.OleDbSchemaGuid.Tables, Nothing)
			For Each r As DataRow In dt.Rows
				Dim t As String = r("TABLE_TYPE").ToString()
				' Other TABLE_TYPE values, such as system tables, are left out.
				If t = "TABLE" OrElse (includeViews AndAlso t = "VIEW") Then tables.Add(r("TABLE_NAME").ToString())
			Next
			Return tables
		End Function

		Public Overrides Function DateTimeToString(ByVal value As Date) As String
			' Access writes date literals between # signs; the invariant culture fixes the digits
			' and separators.
			Return "#" & value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "#"
		End Function

		' Access keeps no milliseconds.
		Public Overrides Function DateTimeMsToString(ByVal value As Date) As String
			Return DateTimeToString(value)
		End Function

		Public Overrides Function GetSqlDatatype(ByVal type As DatabaseDataType, ByVal length As Integer) As String
			Select Case type
				Case DatabaseDataType.TypeBoolean
					Return "BIT"
				Case DatabaseDataType.TypeUnsigned8
					Return "BYTE"
				Case DatabaseDataType.TypeInteger16
					Return "SMALLINT"
				Case DatabaseDataType.TypeInteger32
					Return "INTEGER"
				Case DatabaseDataType.TypeUnsigned32, DatabaseDataType.TypeInteger64, DatabaseDataType.TypeInteger128
					' These three types share one decimal column with no fraction digits.
					Return "DECIMAL(28,0)"
				Case DatabaseDataType.TypeFloat32
					Return "REAL"
				Case DatabaseDataType.TypeFloat64
					Return "FLOAT"
				Case DatabaseDataType.TypeDateTime
					Return "DATETIME"
				Case DatabaseDataType.Varchar
					' The length is clamped to 1..255, so 0 gives VARCHAR(1) and 1000 gives
					' VARCHAR(255). String and every other type fall to MEMO.
					Return "VARCHAR(" & Math.Min(Math.Max(length, 1), 255) & ")"
				Case Else
					Return "MEMO"
			End Select
		End Function

	End Class

End Namespace
