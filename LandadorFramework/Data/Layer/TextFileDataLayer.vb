Imports System.Data.Common
Imports System.IO
Imports System.Text

Namespace Data.Layer

	''' <summary>
	''' A database of tab-separated text files: the connection string is a folder (or "Data
	''' Source=folder"), each table a file "name.txt" whose first line holds the column names. It runs
	''' the statements the program issues: CREATE TABLE t (c type ...), INSERT INTO t VALUES (...),
	''' SELECT * FROM t, UPDATE t SET c = v[, ...] (every row). An empty field is NULL; tab, line
	''' ends and backslash in a value are written as \t, \n, \r and \\.
	''' </summary>
	Public Class TextFileDataLayer
		Inherits DataLayer

		''' <summary>
		''' A table t is the file t.txt in the folder.
		''' </summary>
		Private Const Extension As String = ".txt"

		Public Sub New(ByVal connectionString As String)
			mConnection = New TextFileConnection(connectionString)
		End Sub

		Public Overrides ReadOnly Property DatabaseType As DatabaseTypes
			Get
				Return DatabaseTypes.TextFile
			End Get
		End Property

		Protected Overrides ReadOnly Property NameDelimiters As String()
			Get
				Return {"[", "]"}
			End Get
		End Property

		Private ReadOnly Property Folder As String
			Get
				' The folder is read from the connection on each use.
				Return DirectCast(mConnection, TextFileConnection).DataSource
			End Get
		End Property

		Public Overrides Function GetSqlDatatype(ByVal type As DatabaseDataType, ByVal length As Integer) As String
			' Every value is stored as text, so the requested type and length are ignored.
			Return "TEXT"
		End Function

		Public Overrides Function GetTables(ByVal includeViews As Boolean) As List(Of String)
			Dim tables As New List(Of String)
			' Each .txt file in the folder counts as a table; includeViews has no effect.
			For Each f As String In Directory.GetFiles(Folder, "*" & Extension)
				tables.Add(Path.GetFileNameWithoutExtension(f))
			Next
			Return tables
		End Function

		Public Overrides Function ExecuteNonQuery() As Integer
			clearError()
			Try
				' The whole statement is tokenized first. An unclosed quote throws here and is
				' reported through onError like any other failure.
				Dim t As New Tokens(Sql)
				' Word upper-cases the first token, so keywords match in any case.
				Select Case t.Word()
					Case "CREATE"
						t.Expect("TABLE")
						Return createTable(t)
					Case "INSERT"
						t.Expect("INTO")
						Return insert(t)
					Case "UPDATE"
						Return update(t)
					Case Else
						' SELECT is not run here; it goes through ExecuteDataTable.
						Throw New NotSupportedException("TextFile: statement not supported: " & Sql)
				End Select
			Catch ex As Exception
				onError(ex)
				If ReRaiseException Then Throw
				Return -1
			End Try
		End Function

		Public Overrides Function ExecuteDataTable() As DataTable
			clearError()
			Try
				Dim t As New Tokens(Sql)
				' Only "SELECT * FROM table" is accepted, with nothing after the name.
				t.Expect("SELECT")
				t.Expect("*")
				t.Expect("FROM")
				Dim table As String = t.Name()
				t.ExpectEnd()
				Dim lines As List(Of String()) = readTable(table)
				Dim dt As New DataTable(table)
				' Every column is a String column named after its header field.
				For Each c As String In lines(0)
					dt.Columns.Add(c, GetType(String))
				Next
				For r As Integer = 1 To lines.Count - 1
					Dim row As DataRow = dt.NewRow()
					For c As Integer = 0 To dt.Columns.Count - 1
						' An empty field is left as DBNull; "1<TAB><TAB>x" gives DBNull in the
						' second column. A line with fewer fields than the header throws and is
						' reported as an error.
						If lines(r)(c).Length > 0 Then row(c) = unescape(lines(r)(c))
					Next
					dt.Rows.Add(row)
				Next
				Return dt
			Catch ex As Exception
				onError(ex)
				If ReRaiseException Then Throw
				Return Nothing
			End Try
		End Function

		Private Function createTable(ByVal t As Tokens) As Integer
			Dim table As String = t.Name()
			' tableFile throws first if the connection is closed, and an existing table is never
			' overwritten.
			If File.Exists(tableFile(table)) Then Throw New InvalidOperationException("TextFile: table " & table & " already exists")
			Dim cols As New List(Of String)
			t.Expect("(")
			Do
				' For "CREATE TABLE t (id INT NOT NULL, name VARCHAR(50))", the loop skips INT NOT
				' NULL up to the comma. For name, VARCHAR(50)'s "(" raises depth to 1, its ")"
				' lowers it to 0, and the last ")" ends the loop.
				cols.Add(t.Name())
				' The type and NULL/NOT NULL are skipped up to the next comma or the closing bracket.
				Dim depth As Integer = 0
				Do
					Dim tok As String = t.Next()
					If tok = "(" Then depth += 1
					If tok = ")" Then
						If depth = 0 Then Exit Do
						depth -= 1
					End If
					If tok = "," AndAlso depth = 0 Then Exit Do
				Loop
				' Last is ")" only when the closing bracket ended the column; a comma goes on to
				' the next column.
				If t.Last = ")" Then Exit Do
			Loop
			t.ExpectEnd()
			' The new file holds only the header line, its names escaped.
			File.WriteAllText(tableFile(table), String.Join(vbTab, cols.Select(AddressOf escape)) & vbLf, Encoding.UTF8)
			Return 0
		End Function

		Private Function insert(ByVal t As Tokens) As Integer
			Dim table As String = t.Name()
			t.Expect("VALUES")
			t.Expect("(")
			Dim values As New List(Of String)
			Do
				' INSERT INTO t VALUES (1, 'a''b', NULL) gives "1", "a'b" and Nothing. Nothing is
				' escaped to an empty field, as is the string '', and both read back as NULL.
				values.Add(t.Value())
				Dim sep As String = t.Next()
				If sep = ")" Then Exit Do
				If sep <> "," Then Throw New FormatException("TextFile: ',' expected in " & Sql)
			Loop
			t.ExpectEnd()
			Dim lines As List(Of String()) = readTable(table)
			' The number of values must equal the number of header fields.
			If values.Count <> lines(0).Length Then Throw New InvalidOperationException("TextFile: " & table & " has " & lines(0).Length & " columns, " & values.Count & " values given")
			File.AppendAllText(tableFile(table), String.Join(vbTab, values.Select(AddressOf escape)) & vbLf, Encoding.UTF8)
			Return 1
		End Function

		Private Function update(ByVal t As Tokens) As Integer
			Dim table As String = t.Name()
			t.Expect("SET")
			Dim lines As List(Of String()) = readTable(table)
			' Header names are unescaped and then compared ignoring case.
			Dim header As List(Of String) = lines(0).Select(AddressOf unescape).ToList()
			Dim sets As New Dictionary(Of Integer, String)
			Do
				Dim col As String = t.Name()
				Dim index As Integer = header.FindIndex(Function(h) String.Equals(h, col, StringComparison.OrdinalIgnoreCase))
				If index < 0 Then Throw New InvalidOperationException("TextFile: unknown column " & col & " in " & table)
				t.Expect("=")
				' If a column is named twice, the later value wins because the dictionary entry is
				' overwritten.
				sets(index) = escape(t.Value())
			Loop While t.Accept(",")
			t.ExpectEnd()
			' There is no WHERE, so each data row takes every SET value.
			For r As Integer = 1 To lines.Count - 1
				For Each kv In sets
					lines(r)(kv.Key) = kv.Value
				Next
			Next
			' The whole file is rewritten, and blank lines that readTable dropped are not written
			' back.
			File.WriteAllLines(tableFile(table), lines.Select(Function(l) String.Join(vbTab, l)).ToArray(), Encoding.UTF8)
			' The result counts the data rows, not the header.
			Return lines.Count - 1
		End Function

		Private Function tableFile(ByVal table As String) As String
			' Every file access passes through here, so a closed connection throws before any read
			' or write. The table name becomes the file name as written.
			If Not Connected Then Throw New InvalidOperationException("TextFile: connection closed")
			Return Path.Combine(Folder, table & Extension)
		End Function

		''' <summary>The lines of a table, header first, each split at the tabs (escaped).</summary>
		Private Function readTable(ByVal table As String) As List(Of String())
			Dim f As String = tableFile(table)
			If Not File.Exists(f) Then Throw New InvalidOperationException("TextFile: table " & table & " not found")
			Dim lines As New List(Of String())
			For Each l As String In File.ReadAllLines(f, Encoding.UTF8)
				' Blank lines are skipped, but the first line is always kept as the header. Real
				' tabs in values are stored as \t, so splitting at tabs keeps the fields apart.
				If l.Length > 0 OrElse lines.Count = 0 Then lines.Add(l.Split(CChar(vbTab)))
			Next
			Return lines
		End Function

		Private Shared Function escape(ByVal value As String) As String
			If value Is Nothing Then Return String.Empty
			' Backslashes are doubled first, so the backslashes added for tab and line ends are
			' not doubled again. A value "a\b" becomes "a\\b", and Nothing becomes an empty field.
			Return value.Replace("\", "\\").Replace(vbTab, "\t").Replace(vbCr, "\r").Replace(vbLf, "\n")
		End Function

		Private Shared Function unescape(ByVal value As String) As String
			Dim sb As New StringBuilder(value.Length)
			Dim i As Integer = 0
			While i < value.Length
				' "\\" gives "\" and an unknown pair such as "\x" gives "x". A lone backslash at
				' the end is copied as it is.
				If value(i) = "\"c AndAlso i + 1 < value.Length Then
					i += 1
					Select Case value(i)
						Case "t"c : sb.Append(vbTab)
						Case "r"c : sb.Append(vbCr)
						Case "n"c : sb.Append(vbLf)
						Case Else : sb.Append(value(i))
					End Select
				Else
					sb.Append(value(i))
				End If
				i += 1
			End While
			Return sb.ToString()
		End Function

		''' <summary>
		''' The tokens of a statement: names ([x], `x`, "x" or bare), 'strings' with '' inside,
		''' numbers and single punctuation marks. A trailing ; is dropped.
		''' </summary>
		Private Class Tokens
			Private ReadOnly mList As New List(Of String)
			Private mPos As Integer

			Public Sub New(ByVal sql As String)
				' Every trailing semicolon is removed; a space left before them is skipped as
				' whitespace.
				Dim s As String = sql.Trim().TrimEnd(";"c)
				Dim i As Integer = 0
				While i < s.Length
					Dim c As Char = s(i)
					If Char.IsWhiteSpace(c) Then
						i += 1
					ElseIf c = "'"c OrElse c = "["c OrElse c = "`"c OrElse c = """"c Then
						' [ closes with ], and the other quotes close with themselves. A doubled
						' closing character stays inside the token.
						Dim close As Char = If(c = "["c, "]"c, c)
						Dim j As Integer = i + 1
						Do
							j = s.IndexOf(close, j)
							If j < 0 Then Throw New FormatException("TextFile: unclosed " & c & " in " & sql)
							If j + 1 < s.Length AndAlso s(j + 1) = close Then
								j += 2
							Else
								Exit Do
							End If
						Loop
						' The token keeps its quotes; Name and Value remove them.
						mList.Add(s.Substring(i, j - i + 1))
						i = j + 1
					ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "."c OrElse c = "-"c OrElse c = "+"c Then
						Dim j As Integer = i
						While j < s.Length AndAlso (Char.IsLetterOrDigit(s(j)) OrElse s(j) = "_"c OrElse s(j) = "."c OrElse
							((s(j) = "-"c OrElse s(j) = "+"c) AndAlso (j = i OrElse s(j - 1) = "E"c OrElse s(j - 1) = "e"c)))
							j += 1
						End While
						mList.Add(s.Substring(i, j - i))
						i = j
					Else
						' Every other character, such as ( ) , = *, is a token of its own.
						mList.Add(c.ToString())
						i += 1
					End If
				End While
			End Sub

			''' <summary>
			''' Last is set only by Next, not by Accept; createTable reads it after skipping a
			''' column's type.
			''' </summary>
			Public Property Last As String

			Public Function [Next]() As String
				If mPos >= mList.Count Then Throw New FormatException("TextFile: statement ends too early")
				Last = mList(mPos)
				mPos += 1
				Return Last
			End Function

			Public Function Word() As String
				Return [Next]().ToUpperInvariant()
			End Function

			Public Sub Expect(ByVal word As String)
				Dim w As String = [Next]()
				' Keywords are compared ignoring case.
				If Not String.Equals(w, word, StringComparison.OrdinalIgnoreCase) Then Throw New FormatException("TextFile: '" & word & "' expected, '" & w & "' found")
			End Sub

			Public Function Accept(ByVal word As String) As Boolean
				' Accept compares exactly, and at the end of the tokens it returns False instead
				' of throwing.
				If mPos < mList.Count AndAlso mList(mPos) = word Then
					mPos += 1
					Return True
				End If
				Return False
			End Function

			Public Sub ExpectEnd()
				If mPos < mList.Count Then Throw New FormatException("TextFile: unexpected '" & mList(mPos) & "'")
			End Sub

			Public Function Name() As String
				Dim n As String = [Next]()
				' Tokens are never empty, so n(0) always exists. "[a]]b]" gives the name a]b.
				Select Case n(0)
					Case "["c : Return n.Substring(1, n.Length - 2).Replace("]]", "]")
					Case "`"c : Return n.Substring(1, n.Length - 2).Replace("``", "`")
					Case """"c : Return n.Substring(1, n.Length - 2).Replace("""""", """")
					Case Else : Return n
				End Select
			End Function

			''' <summary>A value: Nothing for NULL, a string literal unquoted, else the token.</summary>
			Public Function Value() As String
				Dim v As String = [Next]()
				' Quoted values lose their quotes, and '' becomes '; 'it''s' gives it's. 'NULL' in
				' quotes is returned here as the string NULL.
				If v(0) = "'"c Then Return v.Substring(1, v.Length - 2).Replace("''", "'")
				If String.Equals(v, "NULL", StringComparison.OrdinalIgnoreCase) Then Return Nothing
				Return v
			End Function
		End Class

	End Class

	''' <summary>The open/closed state of a TextFile database; Open needs the folder to exist.</summary>
	Friend Class TextFileConnection
		Inherits DbConnection

		''' <summary>
		''' The connection starts closed, and tableFile refuses every table access until Open
		''' succeeds.
		''' </summary>
		Private mState As ConnectionState = ConnectionState.Closed

		Public Sub New(ByVal connectionString As String)
			Me.ConnectionString = connectionString
		End Sub

		Public Overrides Property ConnectionString As String

		Public Overrides ReadOnly Property Database As String
			Get
				Return String.Empty
			End Get
		End Property

		Public Overrides ReadOnly Property DataSource As String
			Get
				Dim cs As String = If(ConnectionString, String.Empty)
				' A string containing "=" is read as key=value pairs, with the keys matched
				' ignoring case. "Data Source=x" gives x; without that key, or with no "=", the
				' whole string is trimmed and used as the folder.
				If cs.Contains("=") Then
					Dim b As New DbConnectionStringBuilder With {.ConnectionString = cs}
					Dim o As Object = Nothing
					If b.TryGetValue("Data Source", o) Then Return o.ToString()
				End If
				Return cs.Trim()
			End Get
		End Property

		Public Overrides ReadOnly Property ServerVersion As String
			Get
				Return "1"
			End Get
		End Property

		Public Overrides ReadOnly Property State As ConnectionState
			Get
				Return mState
			End Get
		End Property

		Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
			Throw New NotSupportedException()
		End Sub

		Public Overrides Sub Open()
			' The folder is checked only here, so a folder removed later makes the file operations
			' fail instead.
			If Not Directory.Exists(DataSource) Then Throw New DirectoryNotFoundException("TextFile: folder not found: " & DataSource)
			setState(ConnectionState.Open)
		End Sub

		Public Overrides Sub Close()
			setState(ConnectionState.Closed)
		End Sub

		Private Sub setState(ByVal value As ConnectionState)
			' StateChange is raised only when the state really changes; closing a closed
			' connection raises nothing.
			If mState <> value Then
				Dim old As ConnectionState = mState
				mState = value
				OnStateChange(New StateChangeEventArgs(old, value))
			End If
		End Sub

		Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
			Throw New NotSupportedException()
		End Function

		Protected Overrides Function CreateDbCommand() As DbCommand
			' No command can be created, so the base class's command paths never run for this
			' type; TextFileDataLayer overrides ExecuteNonQuery, ExecuteDataTable and GetTables
			' instead.
			Throw New NotSupportedException()
		End Function

	End Class

End Namespace
