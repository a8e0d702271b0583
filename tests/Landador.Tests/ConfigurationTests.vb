Imports Landador.Driver

' Tests of Risorse.Configuration, ConfigObis and MetersConfig.
Public Class ConfigurationTests

	<Fact>
	Public Sub ConfigurationLoadFillsTheTablesTheDialogsBind()
		Dim c As New Risorse.Configuration
		' Load runs twice, so the exact ID list and counts below also show that a second load does
		' not add the rows again.
		c.Load()
		c.Load()
		' frmConnessioni binds the connection types and casts the value to TipiConnessione.
		Assert.Equal({0, 2, 3, 4}, c.TipoConnessione.Select(Function(r) r.ID))
		Assert.Equal("COM", Risorse.Configuration.GetNomeFromID(c.TipoConnessione, TipiConnessione.ConnCOM))
		Assert.Equal(TipiConnessione.WrapperTCP, CType(Risorse.Configuration.GetIDFromNome(c.TipoConnessione, "Wrapper TCP/IP"), TipiConnessione))
		Assert.Equal(-1, Risorse.Configuration.GetIDFromNome(c.TipoConnessione, "l'altra"))
		' Attributes of a class in table order; an unknown class has none.
		Assert.Equal(New SByte() {1, 2, 3}, c.GetClassAttributes(CosemIC.ClassID.Register))
		Assert.Equal("value", c.AttributesValue.FindByClassIDAttributeID(CosemIC.ClassID.Register, 2).Desc)
		Assert.Empty(c.GetClassAttributes(CosemIC.ClassID.ScriptTable))
		Assert.Equal(12, c.MeterType.Count)
		Assert.NotEmpty(c.Baudrate)
	End Sub

	<Fact>
	Public Sub MetersConfigRestoresWithTheCaptureObjectsLinked()
		Dim mc = modMain.LandadorApplication.MetersConfig
		' GetValues lists a value once for each name, so Distinct drops the repeats from names
		' that share a value before the list is compared with the meters in order.
		Dim tipi = [Enum].GetValues(GetType(MeterType)).Cast(Of MeterType).Distinct.ToList
		Assert.Equal(tipi, mc.Meters.Select(Function(m) m.Tipo))
		Assert.All(mc.Meters, Sub(m) Assert.NotNull(m.Options))
		' Meters holds one entry per distinct MeterType in enum order, so the value serves as the
		' index.
		Dim a1700 = mc.Meters(MeterType.ElsterA1700i)
		Assert.Same(a1700, mc.GetMeterConfig(MeterType.ElsterA1700i))
		Assert.NotEmpty(a1700.LoadProfile1.CaptureObjects)
		For Each co In a1700.LoadProfile1.CaptureObjects
			Assert.NotNull(co.ObjectListElement)
			Assert.Equal(co.LogicalNameValue, co.ObjectListElement.LogicalNameValue)
			Assert.Equal(co.AttributeIndex, co.ObjectListElement.AttributeID)
			' The linked element matches the capture object by logical name and attribute, yet it
			' is not an entry of the meter's ObjectList.
			Assert.DoesNotContain(co.ObjectListElement, a1700.ObjectList)
		Next
	End Sub

	<Fact>
	Public Sub ObisCodesDescribeLogicalNames()
		Dim o = New ConfigObis().ObisCodes
		Assert.Equal("Active power+ (QI+QIV); Time integral 1; Tariff 2", o.GetObisDescription(1, 0, 1, 8, 2, 255))
		Assert.Equal("Voltage L1; Instantaneous value; Total", o.GetObisDescription(1, 0, 32, 7, 0, 255))
		Assert.Equal("Device ID 3", o.GetObisDescription(0, 0, 96, 1, 2, 255))
		' An unlisted manufacturer-specific group C falls back to a text built from C, D and E.
		Assert.Equal("Manufacturer specific 130.1.2", o.GetObisDescription(1, 0, 130, 1, 2, 255))
		Assert.Equal("Obis description not found!!", o.GetObisDescription(2, 0, 1, 0, 0, 255))
	End Sub

End Class
