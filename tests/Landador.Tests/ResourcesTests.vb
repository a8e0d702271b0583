Imports System.Globalization
Imports System.Reflection
Imports Landador.Driver

''' <summary>
''' Checks that the program's resource classes and embedded constant tables agree with what the rest
''' of the code reads from them. Text resource classes are switched between Italian and English
''' through their shared Culture property, a few texts are compared exactly, and then every String
''' property is read by reflection so that a missing key shows up. Culture is set back to Nothing
''' afterwards so that later tests get the default lookup. The constant DataSets are loaded from
''' their XML text and checked against the enums that code casts to or looks up by ID.
''' </summary>
Public Class ResourcesTests

	' Every text property of a strongly typed resource class must find its key in the culture given.
	Private Shared Sub AllTextsFound(ByVal t As Type, ByVal ci As CultureInfo)
		' NonPublic is included so that Friend properties of generated resource classes are found
		' as well.
		Const flags As BindingFlags = BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic
		' With Culture set on the class, each property read below resolves in ci rather than in
		' the thread's UI culture.
		t.GetProperty("Culture", flags).SetValue(Nothing, ci)
		Try
			' The String filter leaves out the Culture and ResourceManager properties, so only the
			' texts are read.
			For Each p In t.GetProperties(flags).Where(Function(x) x.PropertyType Is GetType(String))
				' The message names the class, the property and the culture, which pins down the
				' missing key.
				Assert.False(String.IsNullOrEmpty(CStr(p.GetValue(Nothing))), t.Name & "." & p.Name & " " & ci.Name)
			Next
		Finally
			' This runs in Finally so that a failed assertion does not leave the shared Culture
			' set for other tests.
			t.GetProperty("Culture", flags).SetValue(Nothing, Nothing)
		End Try
	End Sub

	<Fact>
	Public Sub TestiAppIsItalianAndEnglishWithEveryKey()
		Try
			Risorse.TestiApp.Culture = New CultureInfo("it-IT")
			Assert.Equal("Lunedì", Risorse.TestiApp.Lunedì)
			' LetturaProfiloDa is a format string, so the placeholder is filled in before the
			' comparison.
			Assert.Equal("Lettura profilo da: P.01", String.Format(Risorse.TestiApp.LetturaProfiloDa, "P.01"))
			Risorse.TestiApp.Culture = New CultureInfo("en-US")
			Assert.Equal("Monday", Risorse.TestiApp.Lunedì)
			Assert.Equal("Reading profile from: P.01", String.Format(Risorse.TestiApp.LetturaProfiloDa, "P.01"))
		Finally
			Risorse.TestiApp.Culture = Nothing
		End Try
		For Each ci In {New CultureInfo("it-IT"), New CultureInfo("en-US")}
			AllTextsFound(GetType(Risorse.TestiApp), ci)
			AllTextsFound(GetType(Risorse.OPCError), ci)
		Next
	End Sub

	<Fact>
	Public Sub SharedTextsOfTheFrameworkAreItalianAndEnglish()
		Try
			Risorse.TestiDatabase.Culture = New CultureInfo("en-US")
			Assert.Equal("Database db - Table t: x", String.Format(Risorse.TestiDatabase.ConnessioneDispositivo, "db", "t", "x"))
			Risorse.TestiDatabase.Culture = New CultureInfo("it-IT")
			Assert.Equal("Fronte di salita", Risorse.TestiDatabase.TriggerModeFS)
		Finally
			Risorse.TestiDatabase.Culture = Nothing
		End Try
		For Each ci In {New CultureInfo("it-IT"), New CultureInfo("en-US")}
			AllTextsFound(GetType(Risorse.TestiCommon), ci)
			AllTextsFound(GetType(Risorse.TestiComuni), ci)
			AllTextsFound(GetType(Risorse.TestiDatabase), ci)
		Next
	End Sub

	<Fact>
	Public Sub EveryMeasureHasAName()
		' modHelper.GetMeasureName looks up "Misure_" & the member name.
		For Each ci In {New CultureInfo("it-IT"), New CultureInfo("en-US")}
			For Each m As Misure In [Enum].GetValues(GetType(Misure))
				' ObisCode and Count are the two members for which no Misure_ text is required.
				If m = Misure.ObisCode OrElse m = Misure.Count Then Continue For
				' GetString is given the culture directly, so the class's Culture property is not
				' involved here.
				Assert.False(String.IsNullOrEmpty(Driver.TestiMisure.ResourceManager.GetString("Misure_" & m.ToString, ci)), m.ToString)
			Next
		Next
		Assert.Equal("Active Energy Import", Driver.TestiMisure.ResourceManager.GetString("Misure_ActiveEnergyImp", New CultureInfo("en-US")))
	End Sub

	<Fact>
	Public Sub ConstantTablesHoldTheIdsTheirReadersLookUp()
		Dim ds As New Risorse.ConstDS
		ds.ReadXml(New IO.StringReader(Global.Landador.Config.Res.Constant))
		' The table is searched with FindByID, so each enum value must exist as a row ID.
		For Each v As ProtocolDataType In [Enum].GetValues(GetType(ProtocolDataType))
			Assert.NotNull(ds.VarDataType.FindByID(v))
		Next
		For Each v As CosemIC.ClassID In [Enum].GetValues(GetType(CosemIC.ClassID))
			Assert.NotNull(ds.ClassID.FindByID(v))
		Next
		For Each v As CosemIC.Units In [Enum].GetValues(GetType(CosemIC.Units))
			' NotDefined is the only Units value that needs no row.
			If v <> CosemIC.Units.NotDefined Then Assert.NotNull(ds.UnitValue.FindByID(v))
		Next
		Assert.Equal("Wh", ds.UnitValue.FindByID(CosemIC.Units.ActiveEnergy).UdM)
		' Each managed class offers at least one attribute as a variable (FrmVariabili).
		For Each c In ds.ManagedClassID
			' For every managed class, at least one attribute row must have the same ClassID and
			' be marked IsVar.
			Assert.Contains(ds.AttributesValue, Function(a) a.ClassID = c.ID AndAlso a.IsVar)
		Next
		' frmOpzioni stores the combo's index and ProjectOptions looks it up as the ID.
		Assert.Equal(Enumerable.Range(0, ds.CsvDateTimeFormat.Count), ds.CsvDateTimeFormat.Select(Function(r) r.ID))
		' Every status row's Meter must be a defined MeterType value.
		Assert.All(ds.StatusValues, Sub(s) Assert.True([Enum].IsDefined(GetType(MeterType), s.Meter), s.Meter))
		Assert.Equal(ProtocolDataType.TypeFloat64, CType(ds.OBIS.FindByCode("1.8").IDTipoDati, ProtocolDataType))
	End Sub

	<Fact>
	Public Sub LocalTablesFollowTheEnumsTheFormsCastTo()
		Dim loc As New Global.Landador.Config.ConstLocDS
		loc.ReadXml(New IO.StringReader(Global.Landador.Config.Res.ConstantLoc))
		' Distinct removes enum members that share a value, and OrderBy makes the check also
		' require the table's IDs in ascending order, each listed once.
		Dim tipi = [Enum].GetValues(GetType(TipiConnessione)).Cast(Of Integer).Distinct.OrderBy(Function(i) i)
		Assert.Equal(tipi, loc.TipoConnessione.Select(Function(r) r.ID))
		' ctlSerialParameters maps the parity combo by position.
		Assert.Equal([Enum].GetNames(GetType(DriverIO.ParityEnum)), loc.Parity.Select(Function(r) r.Nome))
		' Dispositivo.MeterConfig indexes MetersConfig.Meters by the MeterType value.
		Dim meters = [Enum].GetValues(GetType(MeterType)).Cast(Of Integer).Distinct.OrderBy(Function(i) i)
		Assert.Equal(meters, loc.MeterType.Select(Function(r) r.ID))
		' Security's values are cast to Byte and then widened so that they compare with the
		' table's Integer IDs.
		Dim security = [Enum].GetValues(GetType(Cosem.Security)).Cast(Of Byte).Select(Function(b) CInt(b))
		Assert.Equal(security, loc.SecurityDlms.Select(Function(r) r.ID))
	End Sub

	<Fact>
	Public Sub AppIconLoadsFromItsResource()
		Dim ico = Global.Landador.My.Resources.ResourcesProg.AppIcon
		Assert.NotNull(ico)
		' The icon must be at least 16 pixels wide.
		Assert.True(ico.Width >= 16)
	End Sub

End Class
