Imports System.IO
Imports System.Threading
Imports Landador.Configurazione
Imports Landador.Extensions
Imports Landador.Parser
Imports Landador.Utils

''' <summary>The maker's helper namespaces of LandadorFramework (settings, parser, converter, timer).</summary>
Public Class FrameworkTests

    ''' <summary>
    ''' Each property starts from a default (502, an empty list, English) that the test below
    ''' overwrites, so any value read back can only have come from the saved file.
    ''' </summary>
    Public Class SampleSettings
        Inherits UserSettingsBase

        Public Property Porta As Integer = 502
        Public Property FileRecenti As New List(Of String)
        Public Property Language As Landador.Languages = Landador.Languages.English

        Public Sub New()
            MyBase.New(False)
        End Sub
    End Class

    ''' <summary>
    ''' Builds a unique path under the temp folder from a GUID in the dash-free N format; nothing is
    ''' created on disk here.
    ''' </summary>
    Private Shared Function tempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "fwtests-" & Guid.NewGuid().ToString("N"))
        Return folder
    End Function

    <Fact>
    Public Sub SettingsSavedToAFileRestoreWithTheirValues()
        Dim folder As String = tempFolder()
        ' Neither directory level exists yet, so the test expects Save to create both of them.
        Dim file As String = Path.Combine(folder, "sub", "Settings.xml")
        Try
            Dim s As New SampleSettings With {.Porta = 1502, .Language = Landador.Languages.Italiano}
            s.FileRecenti.Add("a.mosX")
            s.Save(file)
            Assert.Equal(file, s.File)

            Dim r = UserSettingsBase.Restore(Of SampleSettings)(file)
            Assert.Equal(1502, r.Porta)
            Assert.Equal({"a.mosX"}, r.FileRecenti.ToArray)
            Assert.Equal(Landador.Languages.Italiano, r.Language)
            Assert.Equal(file, r.File)

            ' Parses the same XML text with no path involved, so the values come from the text
            ' alone.
            Dim fromText = UserSettingsBase.RestoreFromString(Of SampleSettings)(FileUtils.ReadFromFile(file))
            Assert.Equal(1502, fromText.Porta)

            ' Adding to the copy's list leaves r with one entry, so Clone does not share the list;
            ' File is carried over to the copy.
            Dim copy = DirectCast(r.Clone(), SampleSettings)
            copy.FileRecenti.Add("b.mosX")
            Assert.Single(r.FileRecenti)
            Assert.Equal(file, copy.File)
        Finally
            ' Runs even after a failed assertion and removes the whole tree, including the sub
            ' folder and the settings file.
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        End Try
    End Sub

    <Fact>
    Public Sub EnglishIsTheInglesOfTheMainWindow()
        ' Settings default to English; frmMain tests for Inglese.
        Assert.Equal(Landador.Languages.Inglese, Landador.Languages.English)
        Assert.NotEqual(Landador.Languages.Italiano, Landador.Languages.English)
    End Sub

    <Fact>
    Public Sub EvaluatorComputesAScalingExpression()
        ' Variabile.vb puts invariant-culture values in place of @(...) and evaluates the rest.
        Dim ev As New Evaluator(Function(name) If(name = "k", CObj(4), CObj(0.0)))
        ' Division binds first: 1234.5/2 = 617.25, minus 1/2 = 0.5, gives 616.75.
        Assert.Equal(617.25 - 0.5, ev.EvalDouble("1234.5/2-1/2"), 9)
        ' A unary minus comes right after an operator: 12.5*-2 = -25, plus (3-1)/4 = 0.5, gives
        ' -24.5.
        Assert.Equal(-24.5, ev.EvalDouble("12.5*-2+(3-1)/4"), 9)
        Assert.Equal(0.00003, ev.EvalDouble("1E-05*3"), 12)
        ' The name k goes through the constructor's lambda and becomes 4, so 4*2.5 = 10.
        Assert.Equal(10.0, ev.EvalDouble("k*2.5"), 9)
        Assert.Throws(Of FormatException)(Function() ev.EvalDouble("2*(3+1"))
        Assert.Throws(Of FormatException)(Function() ev.EvalDouble("2,5*2"))
    End Sub

    <Fact>
    Public Sub ConverterTakesTheLowPartFirstAsTheDlmsTypesDo()
        ' TypeUnsigned32 reads 4 big-endian bytes as Shorts_To_UInteger(low short, high short).
        Dim b() As Byte = {&HFF, &HFE, &H80, &H1}
        ' Both helpers take the low part first. b(3), b(2) give &H8001 and b(1), b(0) give &HFFFE;
        ' joined low then high, they make &HFFFE8001.
        Dim value As UInteger = Converter.Shorts_To_UInteger(Converter.Bytes_To_Short(b(3), b(2)), Converter.Bytes_To_Short(b(1), b(0)))
        Assert.Equal(&HFFFE8001UI, value)
        ' ... and writes them back high byte first.
        Assert.Equal(b, New Byte() {value.HiShort.HiByte, value.HiShort.LoByte, value.LoShort.HiByte, value.LoShort.LoByte})
        ' A low short of &HFFFE and a high short of &HFFFF make &HFFFFFFFE, which is -2 when read
        ' as signed.
        Assert.Equal(-2, Converter.Shorts_To_Integer(Converter.Bytes_To_Short(&HFE, &HFF), Converter.Bytes_To_Short(&HFF, &HFF)))
        Assert.Equal(CUShort(&H7E6), Converter.Bytes_To_UShort(&HE6, &H7))
        Assert.Equal(CShort(-300), Converter.Bytes_To_Short(&HD4, &HFE))
        Assert.Equal(CShort(-300).HiByte, CByte(&HFE))

        Dim flags As Byte = 0
        ' SetBit changes the local in place and numbers bits from 0 at the least significant;
        ' setting then clearing bit 6 leaves only bit 7, which is &H80.
        Converter.SetBit(flags, 7, True)
        Converter.SetBit(flags, 6, True)
        Converter.SetBit(flags, 6, False)
        Assert.Equal(CByte(&H80), flags)
        Assert.True(Converter.GetBit(flags, 7))
        Assert.True(Converter.GetBit(&H80000000UI, 31))
        Assert.Equal(CSByte(-1), CByte(255).ToSByte)
        Assert.Equal(CByte(255), CSByte(-1).ToByte)
    End Sub

    <Fact>
    Public Sub HexTextConvertsBothWays()
        Assert.Equal(New Byte() {&H7E, &HA0, &H7}, "7E-A0-07".HexStringToBytes)
        Assert.Equal(New Byte() {&H7E, &HA0, &H7}, "7e a0 07".HexStringToBytes)
        Assert.Equal("7EA007", New Byte() {&H7E, &HA0, &H7}.BytesToHexString)
        Assert.Equal("7E A0 07", StringExtensions.BytesToHexString(New Byte() {&H7E, &HA0, &H7}, " "))
        ' The lone A after the last dash leaves an odd digit over, which raises FormatException.
        Assert.Throws(Of FormatException)(Function() "7E-A".HexStringToBytes)
    End Sub

    <Fact>
    Public Sub WriteToFileAppendsUnlessOverwriting()
        Dim file As String = Path.GetTempFileName()
        Try
            ' True overwrites and False appends. So a; replaces the empty temp file, b; is added
            ' after it, and the later True leaves only c;.
            FileUtils.WriteToFile("a;", file, True)
            FileUtils.WriteToFile("b;", file, False)
            Assert.Equal("a;b;", FileUtils.ReadFromFile(file))
            FileUtils.WriteToFile("c;", file, True)
            Assert.Equal("c;", FileUtils.ReadFromFile(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub SyncTimerFiresOnTheMultiplesOfItsInterval()
        ' NextTime rounds up to the next multiple of the interval: 10:14:59.900 with 15 seconds
        ' gives 10:15:00.
        Assert.Equal(New Date(2024, 5, 1, 10, 15, 0), Landador.SyncTimer.NextTime(New Date(2024, 5, 1, 10, 14, 59, 900), Landador.SyncTimer.Intervals.Second15))
        ' A time already on a boundary moves to the following one: 10:45:00 gives 11:00, not
        ' 10:45.
        Assert.Equal(New Date(2024, 5, 1, 11, 0, 0), Landador.SyncTimer.NextTime(New Date(2024, 5, 1, 10, 45, 0), Landador.SyncTimer.Intervals.Minute15))
        ' A raw value of 60 acts as one minute here, and 10:14:00, itself on a boundary, moves on
        ' to 10:15:00.
        Assert.Equal(New Date(2024, 5, 1, 10, 15, 0), Landador.SyncTimer.NextTime(New Date(2024, 5, 1, 10, 14, 0), CType(60, Landador.SyncTimer.Intervals)))

        Dim fired As New ManualResetEventSlim(False)
        Dim signal As Date
        Dim t As New Landador.SyncTimer With {.Interval = Landador.SyncTimer.Intervals.Second1}
        AddHandler t.Elapsed,
            Sub(sender, e)
                signal = e.SignalTime
                fired.Set()
            End Sub
        ' Taken before Enabled, so the first SignalTime must fall at or after the next whole
        ' second after it; the 3000 ms wait leaves room over that second.
        Dim started As Date = Now
        t.Enabled = True
        Try
            Assert.True(fired.Wait(3000), "Elapsed not raised")
            Assert.True(signal >= Landador.SyncTimer.NextTime(started, Landador.SyncTimer.Intervals.Second1))
        Finally
            t.Enabled = False
        End Try
    End Sub

End Class
