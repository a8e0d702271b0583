Imports System.Data.Common
Imports System.Globalization
Imports System.Text

Namespace Data.Layer

	Public Enum DatabaseTypes
		Access
		MsSql
		MySql
		SQLite
		TextFile
	End Enum

	Public Class DatabaseErrorEventArgs
		Inherits EventArgs

		Public Sub New(ByVal errorText As String)
			Me.ErrorText = errorText
		End Sub

		Public ReadOnly Property ErrorText As String
	End Class

	Public NotInheritable Class DataLayerFactory

		Private Sub New()
		End Sub

		Public Shared Function GetInstance(ByVal type As DatabaseTypes, ByVal connectionString As String, ByVal reRaiseException As Boolean) As DataLayer
			Dim dl As DataLayer
			Select Case type
				Case DatabaseTypes.Access
					dl = New AccessDataLayer(connectionString)
				Case DatabaseTypes.MsSql
					dl = New MsSqlDataLayer(connectionString)
				Case DatabaseTypes.MySql
					dl = New MySqlDataLayer(connectionString)
				Case DatabaseTypes.SQLite
					dl = New SQLiteDataLayer(connectionString)
				Case Else
					dl = New TextFileDataLayer(connectionString)
			End Select
			dl.ReRaiseException = reRaiseException
			Return dl
		End Function

	End Class

	''' <summary>
	''' One database connection and the command text to run on it. SQL is written with [x] around
	''' names; ReplaceDelimiters turns them into the quoting of the database type. Errors set IsError
	''' and LastError, raise DatabaseError and are thrown again when ReRaiseException is set.
	''' </summary>
	Public MustInherit Class DataLayer
		Implements IDisposable

		''' <summary>Separator of the values of an INSERT.</summary>
		Public Const FieldsSeparator As String = ","

		Protected mConnection As DbConnection

		Public Event DatabaseError(ByVal sender As Object, ByVal e As DatabaseErrorEventArgs)

		Public Property ReRaiseException As Boolean
		Public Property Sql As String
		Public Property CommandType As CommandType = CommandType.Text
		Public Property IsError As Boolean
		Public Property LastError As String = String.Empty

		Public MustOverride ReadOnly Property DatabaseType As DatabaseTypes

		Public Overridable ReadOnly Property StringDelimiter As String
			Get
				Return "'"
			End Get
		End Property

		''' <summary>Opening and closing quote of a name.</summary>
		Protected MustOverride ReadOnly Property NameDelimiters As String()

		Public ReadOnly Property Connection As DbConnection
			Get
				Return mConnection
			End Get
		End Property

		Public ReadOnly Property Connected As Boolean
			Get
				Return mConnection IsNot Nothing AndAlso mConnection.State = ConnectionState.Open
			End Get
		End Property

		Public Overridable Sub Open()
			Try
				mConnection.Open()
			Catch ex As Exception
				onError(ex)
				Throw
			End Try
		End Sub

		Public Sub Close()
			If mConnection IsNot Nothing Then mConnection.Close()
		End Sub

		Public Overridable Function ExecuteNonQuery() As Integer
			clearError()
			Try
				Using cmd As DbCommand = newCommand()
					Return cmd.ExecuteNonQuery()
				End Using
			Catch ex As Exception
				onError(ex)
				If ReRaiseException Then Throw
				Return -1
			End Try
		End Function

		Public Overridable Function ExecuteDataTable() As DataTable
			clearError()
			Try
				Using cmd As DbCommand = newCommand()
					Using reader As DbDataReader = cmd.ExecuteReader()
						Dim dt As New DataTable
						dt.Load(reader)
						Return dt
					End Using
				End Using
			Catch ex As Exception
				onError(ex)
				If ReRaiseException Then Throw
				Return Nothing
			End Try
		End Function

		''' <summary>
		''' Table names of the database, views too when includeViews is set.
		''' </summary>
		Public Overridable Function GetTables(ByVal includeViews As Boolean) As List(Of String)
			Dim tables As New List(Of String)
			Using cmd As DbCommand = mConnection.CreateCommand()
				cmd.CommandText = TablesQuery(includeViews)
				Dim p As DbParameter = cmd.CreateParameter()
				p.ParameterName = "@type"
				p.Value = TablesQueryType
				cmd.Parameters.Add(p)
				Using reader As DbDataReader = cmd.ExecuteReader()
					While reader.Read()
						tables.Add(reader.GetString(0))
					End While
				End Using
			End Using
			Return tables
		End Function

		''' <summary>Query of the table names; its parameter @type is TablesQueryType.</summary>
		Protected Overridable Function TablesQuery(ByVal includeViews As Boolean) As String
			Return Nothing
		End Function

		Protected Overridable ReadOnly Property TablesQueryType As String
			Get
				Return "BASE TABLE"
			End Get
		End Property

		Public MustOverride Function GetSqlDatatype(ByVal type As DatabaseDataType, ByVal length As Integer) As String

		''' <summary>A date and time as a SQL literal, without milliseconds.</summary>
		Public Overridable Function DateTimeToString(ByVal value As Date) As String
			Return "'" & value.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
		End Function

		''' <summary>A date and time as a SQL literal, with milliseconds.</summary>
		Public Overridable Function DateTimeMsToString(ByVal value As Date) As String
			Return "'" & value.ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture) & "'"
		End Function

		''' <summary>
		''' Turns each [name] into the quoting of the database type (]] inside stands for ]). String
		''' literals and `name` are copied as they are.
		''' </summary>
		Public Function ReplaceDelimiters(ByVal sql As String) As String
			Dim open As String = NameDelimiters(0)
			Dim close As String = NameDelimiters(1)
			Dim sb As New StringBuilder(sql.Length)
			Dim i As Integer = 0
			While i < sql.Length
				Dim c As Char = sql(i)
				If c = "'"c OrElse c = "`"c Then
					' Copied up to the closing quote; a doubled quote stays inside.
					Dim j As Integer = sql.IndexOf(c, i + 1)
					While j >= 0 AndAlso j + 1 < sql.Length AndAlso sql(j + 1) = c
						j = sql.IndexOf(c, j + 2)
					End While
					If j < 0 Then j = sql.Length - 1
					sb.Append(sql, i, j - i + 1)
					i = j + 1
				ElseIf c = "["c Then
					Dim name As New StringBuilder
					i += 1
					While i < sql.Length
						If sql(i) = "]"c Then
							If i + 1 < sql.Length AndAlso sql(i + 1) = "]"c Then
								name.Append("]"c)
								i += 2
								Continue While
							End If
							Exit While
						End If
						name.Append(sql(i))
						i += 1
					End While
					i += 1
					sb.Append(open).Append(name.ToString().Replace(close, close & close)).Append(close)
				Else
					sb.Append(c)
					i += 1
				End If
			End While
			Return sb.ToString()
		End Function

		Private Function newCommand() As DbCommand
			Dim cmd As DbCommand = mConnection.CreateCommand()
			cmd.CommandText = Sql
			cmd.CommandType = CommandType
			Return cmd
		End Function

		Protected Sub clearError()
			IsError = False
			LastError = String.Empty
		End Sub

		Protected Sub onError(ByVal ex As Exception)
			IsError = True
			LastError = ex.Message
			RaiseEvent DatabaseError(Me, New DatabaseErrorEventArgs(ex.Message))
		End Sub

#Region " IDisposable "
		Private disposedValue As Boolean

		Protected Overridable Sub Dispose(ByVal disposing As Boolean)
			If Not disposedValue Then
				If disposing AndAlso mConnection IsNot Nothing Then
					mConnection.Dispose()
				End If
				disposedValue = True
			End If
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			Dispose(True)
			GC.SuppressFinalize(Me)
		End Sub
#End Region

	End Class

End Namespace
