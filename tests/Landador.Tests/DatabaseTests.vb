Imports System.Drawing
Imports System.Windows.Forms
Imports Landador.Data
Imports Landador.Data.Layer
Imports Landador.Database
Imports Landador.Database.Driver
Imports Landador.Database.Finestre
Imports Landador.Mapping
Imports Landador.McLog

' Database output: tables written through Landador.Database's Connessione and Dispositivo as the program
' joins them (project -> connection -> table -> columns, columns mapped to meter variables).
' MariaDB comes from tests/setup-mariadb.sh (landador_test, user landador on 127.0.0.1).
<Collection("Database")>
Public Class DatabaseTests

	''' <summary>The program side: running driver, licensed database, log lines kept.</summary>
	Private Class App
		Implements IDatabaseApplication, ILogControl

		Public ReadOnly Lines As New List(Of String)
		Public ReadOnly Property Logger As New Log Implements IDatabaseApplication.Logger
		Public ReadOnly Property Project As New DatabaseProject Implements IDatabaseApplication.Project
		Public Property DriverAvviato As Boolean = True Implements IDatabaseApplication.DriverAvviato
		Public Property Modificato As Boolean Implements IDatabaseApplication.Modificato

		Public Sub New()
			Logger.LogControl = Me
			Landador.Database.modMain.LandadorApplication = Me
		End Sub

		Public ReadOnly Property HTMLHelp As HTMLHelp Implements IDatabaseApplication.HTMLHelp
		Public ReadOnly Property Icon As Icon Implements IDatabaseApplication.Icon

		Public Function LicenzaDatabaseOK() As Boolean Implements ILicenseDatabaseApplication.LicenzaDatabaseOK
			Return True
		End Function

		Public Property ColumnsWidth As List(Of Integer) Implements ILogControl.ColumnsWidth
		Public Property HeaderBackColor As Color Implements ILogControl.HeaderBackColor

		Public Sub AddLine(ByVal timestamp As String, ByVal tipo As TipoLog, ByVal message As String, ByVal maxItems As Integer) Implements ILogControl.AddLine
			SyncLock Lines
				Lines.Add(tipo.ToString() & " " & message)
			End SyncLock
		End Sub
	End Class

	''' <summary>The meter side of a mapping: its new values reach the column as DlmsMap sends them.</summary>
	Private Class Meter
		Inherits Map
		Public Quality As Communication.Quality = Communication.Quality.Valid
		Public Written As Object

		Public Sub Send(ByVal value As Object)
			MappedVar.Write(value)
		End Sub

		Public Overrides ReadOnly Property Parameters As List(Of String) = New List(Of String) From {"meter", "dev", "v"}
		Public Overrides Sub Write(ByVal o As Object)
			Written = o
		End Sub
		Public Overrides ReadOnly Property IsWritable As Boolean = True
		Public Overrides Function GetValue() As Object
			Return Nothing
		End Function
		Public Overrides Function GetQuality() As Communication.Quality
			Return Quality
		End Function
	End Class

	Private Shared Function Map(ByVal proj As DatabaseProject, ByVal var As Variabile) As Meter
		Dim m As New Meter
		proj.DictionaryVars.Add(var, New Mapping.Mapping(m, New DatabaseMap(var)))
		Return m
	End Function

	''' <summary>A connection with one sampled table: Timestamp (as frmDispositivi adds it) and three columns.</summary>
	Private Shared Function NewTable(ByVal app As App, ByVal type As DatabaseTypes, ByVal cs As String, ByVal table As String) As Dispositivo
		Dim conn As New Connessione With {.Name = "db", .TipoConnessione = type, .StringaConnessione = cs}
		app.Project.Connessioni.Add(conn)
		Dim disp As New Dispositivo With {.Name = table, .SamplingTime = SyncTimer.Intervals.Second1}
		conn.Dispositivi.Add(disp)
		disp.Variabili.Add(New Variabile With {.Name = "Timestamp", .TipoDati = DatabaseDataType.Datetime})
		disp.Variabili.Add(New Variabile With {.Name = "Energia", .TipoDati = DatabaseDataType.TypeFloat64})
		disp.Variabili.Add(New Variabile With {.Name = "Nome", .TipoDati = DatabaseDataType.Varchar, .Length = 10})
		disp.Variabili.Add(New Variabile With {.Name = "Guasto", .TipoDati = DatabaseDataType.TypeInteger32})
		Return disp
	End Function

	Private Shared Function WaitRows(ByVal disp As Dispositivo, ByVal count As Integer) As DataTable
		Dim limit = Date.Now.AddSeconds(6)
		Do
			Dim dt = disp.Connessione.GetFirstRow(disp)
			If (dt IsNot Nothing AndAlso dt.Rows.Count >= count) OrElse Date.Now > limit Then Return dt
			Threading.Thread.Sleep(200)
		Loop
	End Function

	''' <summary>
	''' Connetti creates the table; the sampling timer writes a row: timestamp, the mapped values
	''' (a string with a quote in it) and NULL for the column whose meter value is not valid.
	''' </summary>
	Private Shared Sub SampleRow(ByVal type As DatabaseTypes, ByVal cs As String, ByVal table As String)
		Dim app As New App
		Dim disp = NewTable(app, type, cs, table)
		Map(app.Project, disp.Variabili(1)).Send(12.5)
		Map(app.Project, disp.Variabili(2)).Send("O'Brien")
		Dim bad = Map(app.Project, disp.Variabili(3))
		bad.Send(7)
		bad.Quality = Communication.Quality.NotValid
		Dim conn = disp.Connessione
		conn.Connetti()
		Try
			Assert.Equal(StatoEnum.Connesso, conn.Status)
			Assert.True(conn.TableExist(table.ToUpper()), String.Join(vbLf, app.Lines))
			Dim dt = WaitRows(disp, 1)
			Assert.True(dt IsNot Nothing AndAlso dt.Rows.Count >= 1, String.Join(vbLf, app.Lines))
			Dim row = dt.Rows(0)
			Assert.Equal(12.5, Convert.ToDouble(row("Energia"), Globalization.CultureInfo.InvariantCulture))
			Assert.Equal("O'Brien", row("Nome").ToString())
			Assert.True(IsDBNull(row("Guasto")))
			Assert.False(IsDBNull(row("Timestamp")))
		Finally
			conn.Disconnetti()
		End Try
		Assert.Equal(StatoEnum.Disconnesso, conn.Status)
	End Sub

	<Fact>
	Public Sub MariaDbTableGetsSampledRows()
		Dim table = "campioni_" & Date.Now.Ticks
		Try
			SampleRow(DatabaseTypes.MySql, MariaDb, table)
		Finally
			Using dl = DataLayerFactory.GetInstance(DatabaseTypes.MySql, MariaDb, False)
				dl.Open()
				dl.Sql = dl.ReplaceDelimiters("DROP TABLE IF EXISTS [" & table & "]")
				dl.ExecuteNonQuery()
			End Using
		End Try
	End Sub

	<Fact>
	Public Sub SQLiteTableGetsSampledRows()
		Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "landador_" & Guid.NewGuid().ToString("N") & ".db")
		Try
			SampleRow(DatabaseTypes.SQLite, "Data Source=" & file, "campioni")
		Finally
			IO.File.Delete(file)
		End Try
	End Sub

	<Fact>
	Public Sub TextFileTableGetsSampledRows()
		Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "landador_" & Guid.NewGuid().ToString("N"))).FullName
		Try
			SampleRow(DatabaseTypes.TextFile, folder, "campioni")
			Dim lines = IO.File.ReadAllLines(IO.Path.Combine(folder, "campioni.txt"))
			Assert.Equal("Timestamp" & vbTab & "Energia" & vbTab & "Nome" & vbTab & "Guasto", lines(0))
		Finally
			IO.Directory.Delete(folder, True)
		End Try
	End Sub

	''' <summary>With a trigger, the rising edge of the trigger column writes a row; nothing else does.</summary>
	<Fact>
	Public Sub TriggerRisingEdgeWritesARow()
		Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "landador_" & Guid.NewGuid().ToString("N"))).FullName
		Try
			Dim app As New App
			Dim disp = NewTable(app, DatabaseTypes.TextFile, folder, "trigger")
			Dim trigger = Map(app.Project, disp.Variabili(3))
			Map(app.Project, disp.Variabili(1)).Send(1.0)
			Dim names = app.Project.GetListOfTriggers()
			Assert.Equal({"db.trigger.Energia", "db.trigger.Nome", "db.trigger.Guasto"}, names.Skip(1))
			disp.TriggerVar = names(3)
			disp.Connessione.Connetti()
			Try
				trigger.Send(0)
				trigger.Send(1)    ' rising: a row
				trigger.Send(1)
				trigger.Send(0)    ' falling: none
				Assert.Equal(1, disp.Connessione.GetFirstRow(disp).Rows.Count)
				trigger.Send(5)    ' rising again
				Assert.Equal(2, disp.Connessione.GetFirstRow(disp).Rows.Count)
			Finally
				disp.Connessione.Disconnetti()
			End Try
		Finally
			IO.Directory.Delete(folder, True)
		End Try
	End Sub

	<Theory>
	<InlineData(False, False, 0, 1, True)>
	<InlineData(False, False, 1, 0, False)>
	<InlineData(True, False, 1, 0, True)>
	<InlineData(True, False, 0, 1, False)>
	<InlineData(False, True, 3, 4, True)>
	<InlineData(False, True, 4, 4, False)>
	Public Sub TriggerEdgeFollowsTheMode(ByVal falling As Boolean, ByVal change As Boolean, ByVal previous As Integer, ByVal value As Integer, ByVal edge As Boolean)
		Dim disp As New Dispositivo With {.FallingEdge = falling, .OnChange = change}
		Assert.Equal(edge, disp.IsTriggerEdge(previous, value))
	End Sub

	''' <summary>
	''' The bidirectional table holds one row: created on the first tick, then a changed meter value
	''' updates it, and a value changed in the table goes to the meter.
	''' </summary>
	<Fact>
	Public Sub BidirectionalRowFollowsBothSides()
		Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "landador_" & Guid.NewGuid().ToString("N") & ".db")
		Try
			Dim app As New App
			Dim conn As New Connessione With {.Name = "db", .TipoConnessione = DatabaseTypes.SQLite, .StringaConnessione = "Data Source=" & file}
			app.Project.Connessioni.Add(conn)
			Dim disp As New Dispositivo With {.Name = "riga", .BidirectionalUpdate = True, .BidirectionalUpdateInterval = SyncTimer.Intervals.Minute30}
			conn.Dispositivi.Add(disp)
			disp.Variabili.Add(New Variabile With {.Name = "Setpoint", .TipoDati = DatabaseDataType.TypeInteger32})
			Dim meter = Map(app.Project, disp.Variabili(0))
			meter.Send(10)
			conn.Connetti()
			Try
				disp.UpdateBidirectional()
				Assert.Equal(10L, CLng(conn.GetFirstRow(disp).Rows(0)(0)))
				meter.Send(11)
				disp.UpdateBidirectional()
				Assert.Equal(11L, CLng(conn.GetFirstRow(disp).Rows(0)(0)))
				disp.UpdateBidirectional()
				Using cmd = conn.DataLayer.Connection.CreateCommand()
					cmd.CommandText = "UPDATE riga SET Setpoint = @v"
					Dim p = cmd.CreateParameter()
					p.ParameterName = "@v"
					p.Value = 42
					cmd.Parameters.Add(p)
					cmd.ExecuteNonQuery()
				End Using
				disp.UpdateBidirectional()
				Assert.Equal(42L, CLng(meter.Written))
				Assert.Single(conn.GetFirstRow(disp).Rows)
			Finally
				conn.Disconnetti()
			End Try
		Finally
			IO.File.Delete(file)
		End Try
	End Sub

	''' <summary>
	''' From the window against the meter stand-in: an UPDATE of the bidirectional row mapped to
	''' the meter's serial makes the program SET it on the meter, and the next read shows it.
	''' </summary>
	<Fact>
	Public Sub UpdatedBidirectionalRowIsSetOnTheMeter()
		Dim port = TestHost.FreePort()
		Dim file = IO.Path.Combine(IO.Path.GetTempPath(), "landador_" & Guid.NewGuid().ToString("N") & ".db")
		Using meter As New MeterStandIn("--wrapper", port.ToString)
			Dim log = Function() meter.Text()
			RepublishTests.withMainWindow(Sub(app, main, serial)
				Dim disp = RepublishTests.databaseTable(app, main, file, True, "Seriale", DatabaseDataType.Varchar, serial)
				main.msStart.PerformClick()
				' the row read once more after the table got the meter's value: a change from here on is the user's
				Dim lastRead = DirectCast(GetType(Dispositivo).GetField("mLastRead", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(disp), Dictionary(Of Variabile, String))
				Assert.True(WaitFor(Function() lastRead.Values.Contains("STANDIN0001")), log())
				Using cmd = disp.Connessione.DataLayer.Connection.CreateCommand()
					cmd.CommandText = "UPDATE campioni SET Seriale = 'STANDIN0042'"
					cmd.ExecuteNonQuery()
				End Using
				Assert.True(WaitFor(Function() log().Contains("SET 1/0.0.96.1.0.255/2 = 0A 0B 53 54 41 4E 44 49 4E 30 30 34 32")), log())
				Assert.True(WaitFor(Function() Equals(serial.Value, "STANDIN0042")), log())
			End Sub, RepublishTests.standInProject(port, "Serial", "0.0.96.1.0.255", 1, Landador.Driver.ProtocolDataType.VisibleString))
		End Using
		IO.File.Delete(file)
	End Sub

	''' <summary>
	''' frmDispositivi takes a table name of word characters (at most 32) that the connection does
	''' not hold yet; Apply adds the table with its Timestamp column.
	''' </summary>
	<Fact>
	Public Sub NewTableNeedsAFreeWordName()
		Dim app As New App With {.DriverAvviato = False}
		Dim conn As New Connessione With {.Name = "db", .TipoConnessione = DatabaseTypes.TextFile}
		app.Project.Connessioni.Add(conn)
		conn.Dispositivi.Add(New Dispositivo With {.Name = "esistente"})
		Using main As New frmDatabaseMain
			main.Show()
			Dim f As New frmDispositivi(DirectCast(main.TV.Nodes(0), NodoConnessione))
			f.Show(main)
			For Each name In {"due parole", "x123456789012345678901234567890123", "esistente"}
				f.txtNome.Text = name
				Assert.False(f.NavigationBar.btnApply.Enabled, name)
			Next
			f.txtNome.Text = "nuova_1"
			Assert.True(f.NavigationBar.btnApply.Enabled)
			f.NavigationBar.btnApply.PerformClick()
			Dim disp = conn.GetDispositivo("nuova_1")
			Assert.NotNull(disp)
			Assert.Equal("Timestamp", disp.Variabili(0).Name)
			Assert.Equal(DatabaseDataType.Datetime, disp.Variabili(0).TipoDati)
			Assert.True(app.Modificato)
			f.Close()
		End Using
	End Sub

	''' <summary>
	''' The project file keeps connections, tables and columns under names of their own (the program has
	''' its Dispositivo and Variabile too); read back, each table and column knows its parent again.
	''' </summary>
	<Fact>
	Public Sub ProjectXmlRoundTripKeepsTablesAndLinks()
		Dim app As New App
		Dim disp = NewTable(app, DatabaseTypes.SQLite, "Data Source=x.db", "campioni")
		disp.TriggerVar = "db.campioni.Guasto"
		Dim ser As New Xml.Serialization.XmlSerializer(GetType(DatabaseProject))
		Dim sw As New IO.StringWriter
		ser.Serialize(sw, app.Project)
		Dim xml = sw.ToString()
		Assert.Contains("<DatabaseConnessione>", xml)
		Assert.Contains("<DatabaseDispositivo>", xml)
		Assert.Contains("<DatabaseVariabile>", xml)
		Dim back = DirectCast(ser.Deserialize(New IO.StringReader(xml)), DatabaseProject)
		Dim conn = back.GetConnessione("db")
		Assert.Same(back, conn.Parent.Project)
		Dim d = conn.GetDispositivo("campioni")
		Assert.Same(conn, d.Connessione)
		Assert.Equal("db.campioni.Guasto", d.TriggerVar)
		Assert.Equal({"Timestamp", "Energia", "Nome", "Guasto"}, d.Variabili.Select(Function(v) v.Name))
		Assert.Equal(DatabaseDataType.Varchar, d.GetVariabile("Nome").TipoDati)
		Assert.Equal(10, d.GetVariabile("Nome").Length)
		Assert.Same(d, back.GetTrigger(d.TriggerVar).Dispositivo)
	End Sub

	''' <summary>The SQL the code writes with [x] as each of these database types receives it.</summary>
	<Fact>
	Public Sub MsSqlAndAccessGetTheirDialect()
		Dim ms = DataLayerFactory.GetInstance(DatabaseTypes.MsSql, "Server=127.0.0.1,1;Connect Timeout=2", False)
		Dim acc = DataLayerFactory.GetInstance(DatabaseTypes.Access, "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=x.accdb", False)
		Dim create = "CREATE TABLE [t] ([Timestamp] DATETIME NOT NULL, [c] {0} NULL)"
		Assert.Equal("CREATE TABLE [t] ([Timestamp] DATETIME NOT NULL, [c] FLOAT NULL)", ms.ReplaceDelimiters(create.Replace("{0}", ms.GetSqlDatatype(DatabaseDataType.TypeFloat64, 1))))
		Assert.Equal("CREATE TABLE [t] ([Timestamp] DATETIME NOT NULL, [c] VARCHAR(10) NULL)", acc.ReplaceDelimiters(create.Replace("{0}", acc.GetSqlDatatype(DatabaseDataType.Varchar, 10))))
		Dim d As New Date(2024, 3, 1, 10, 15, 30, 250)
		Assert.Equal("INSERT INTO t VALUES ('2024-03-01T10:15:30.250','a]b')", ms.ReplaceDelimiters("INSERT INTO t VALUES (" & ms.DateTimeMsToString(d) & ",'a]b')"))
		Assert.Equal("INSERT INTO t VALUES (#2024-03-01 10:15:30#)", acc.ReplaceDelimiters("INSERT INTO t VALUES (" & acc.DateTimeMsToString(d) & ")"))
		Assert.Equal("UPDATE TOP (1) [t] SET [a]]b] = 1;", ms.ReplaceDelimiters("UPDATE TOP (1) [t] SET [a]]b] = 1;"))
		Assert.Equal("UPDATE (SELECT TOP 1 [c] FROM [t]) SET [c] = 1;", acc.ReplaceDelimiters("UPDATE (SELECT TOP 1 [c] FROM [t]) SET [c] = 1;"))
		Dim maria = DataLayerFactory.GetInstance(DatabaseTypes.MySql, MariaDb, False)
		Assert.Equal("UPDATE `t` SET `a]b` = 'x[y]';", maria.ReplaceDelimiters("UPDATE [t] SET [a]]b] = 'x[y]';"))
	End Sub

	''' <summary>No SQL Server and no Access here: Connetti logs the error and the connection is Errore.</summary>
	<Theory>
	<InlineData(DatabaseTypes.MsSql, "Server=127.0.0.1,1;Connect Timeout=2", "")>
	<InlineData(DatabaseTypes.Access, "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=x.accdb", "not available")>
	Public Sub UnavailableDatabaseFailsWithALoggedError(ByVal type As DatabaseTypes, ByVal cs As String, ByVal text As String)
		Dim app As New App
		Dim disp = NewTable(app, type, cs, "t")
		disp.Connessione.Connetti()
		Assert.Equal(StatoEnum.Errore, disp.Connessione.Status)
		Assert.Contains(app.Lines, Function(l) l.StartsWith("Errore") AndAlso l.Contains(text))
		disp.Connessione.Disconnetti()
	End Sub

End Class
