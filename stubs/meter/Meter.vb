' Meter stand-in (see Program.vb): the meter's object table and the A-XDR encoding of its values.
Imports System.Globalization
Imports System.Text

''' <summary>
''' A-XDR data: each function returns one encoded Data element, tag first.
''' </summary>
Friend Module Axdr

    Public Function Len(ByVal n As Integer) As Byte()
        If n < 128 Then Return New Byte() {CByte(n)}
        If n < 256 Then Return New Byte() {&H81, CByte(n)}
        Return New Byte() {&H82, CByte(n >> 8), CByte(n And &HFF)}
    End Function

    Public Function Cat(ByVal ParamArray parts As Byte()()) As Byte()
        Dim l As New List(Of Byte)
        For Each p As Byte() In parts
            If p IsNot Nothing Then l.AddRange(p)
        Next
        Return l.ToArray
    End Function

    Public Function Be16(ByVal v As Long) As Byte()
        Return New Byte() {CByte((v >> 8) And &HFF), CByte(v And &HFF)}
    End Function

    Public Function Be32(ByVal v As Long) As Byte()
        Return New Byte() {CByte((v >> 24) And &HFF), CByte((v >> 16) And &HFF), CByte((v >> 8) And &HFF), CByte(v And &HFF)}
    End Function

    Public Function U8(ByVal v As Long) As Byte()
        Return New Byte() {17, CByte(v And &HFF)}
    End Function
    Public Function I8(ByVal v As Long) As Byte()
        Return New Byte() {15, CByte(v And &HFF)}
    End Function
    Public Function Enm(ByVal v As Long) As Byte()
        Return New Byte() {22, CByte(v And &HFF)}
    End Function
    Public Function Bool(ByVal v As Boolean) As Byte()
        Return New Byte() {3, If(v, 1, 0)}
    End Function
    Public Function U16(ByVal v As Long) As Byte()
        Return Cat(New Byte() {18}, Be16(v))
    End Function
    Public Function I16(ByVal v As Long) As Byte()
        Return Cat(New Byte() {16}, Be16(v))
    End Function
    Public Function U32(ByVal v As Long) As Byte()
        Return Cat(New Byte() {6}, Be32(v))
    End Function
    Public Function I32(ByVal v As Long) As Byte()
        Return Cat(New Byte() {5}, Be32(v))
    End Function
    Public Function Octet(ByVal b As Byte()) As Byte()
        Return Cat(New Byte() {9}, Len(b.Length), b)
    End Function
    Public Function Visible(ByVal s As String) As Byte()
        Return Cat(New Byte() {10}, Len(s.Length), Encoding.ASCII.GetBytes(s))
    End Function
    Public Function Struct(ByVal ParamArray items As Byte()()) As Byte()
        Return Cat(New Byte() {2}, Len(items.Length), Cat(items))
    End Function
    Public Function Arr(ByVal items As List(Of Byte())) As Byte()
        Return Cat(New Byte() {1}, Len(items.Count), Cat(items.ToArray))
    End Function

    ''' <summary>
    ''' COSEM date-time (12 bytes), local time: deviation "not specified" (80 00), DST in the status.
    ''' </summary>
    Public Function DateTime12(ByVal t As Date) As Byte()
        Dim dow As Integer = If(t.DayOfWeek = DayOfWeek.Sunday, 7, CInt(t.DayOfWeek))
        Return New Byte() {CByte(t.Year >> 8), CByte(t.Year And &HFF), CByte(t.Month), CByte(t.Day), CByte(dow),
                           CByte(t.Hour), CByte(t.Minute), CByte(t.Second), 0, &H80, 0, If(t.IsDaylightSavingTime, &H80, 0)}
    End Function

    ''' <summary>
    ''' Reads the fields of a COSEM date-time as local time; a wildcard (FF) field counts as its lowest value.
    ''' </summary>
    Public Function ParseDateTime12(ByVal b As Byte()) As Date
        Dim year As Integer = (CInt(b(0)) << 8) Or b(1)
        If year = &HFFFF Then year = Date.Now.Year
        Dim f As Func(Of Integer, Integer, Integer, Integer) = Function(v, lo, hi) If(v < lo OrElse v > hi, lo, v)
        Dim month As Integer = f(b(2), 1, 12)
        Return New Date(year, month, f(b(3), 1, Date.DaysInMonth(year, month)), f(b(5), 0, 23), f(b(6), 0, 59), f(b(7), 0, 59))
    End Function

    Public Function ReadLen(ByVal b As Byte(), ByRef pos As Integer) As Integer
        Dim first As Integer = b(pos)
        pos += 1
        If first < &H80 Then Return first
        Dim v As Integer = 0
        For i As Integer = 1 To first And &H7F
            v = (v << 8) Or b(pos)
            pos += 1
        Next
        Return v
    End Function

End Module

''' <summary>
''' One decoded A-XDR Data element.
''' </summary>
Friend Class Node
    Public Tag As Byte
    ''' <summary>The whole element, tag included.</summary>
    Public Raw As Byte()
    ''' <summary>The content of a simple element (numbers big-endian, strings as they are).</summary>
    Public Data As Byte() = {}
    Public ReadOnly Items As New List(Of Node)

    Public Shared Function Parse(ByVal b As Byte(), ByRef pos As Integer) As Node
        Dim start As Integer = pos
        Dim n As New Node With {.Tag = b(pos)}
        pos += 1
        Dim size As Integer
        Select Case n.Tag
            Case 0, 255 : size = 0
            Case 1, 2
                Dim count As Integer = ReadLen(b, pos)
                For i As Integer = 1 To count
                    n.Items.Add(Parse(b, pos))
                Next
                size = 0
            Case 4 : size = (ReadLen(b, pos) + 7) \ 8
            Case 9, 10, 12 : size = ReadLen(b, pos)
            Case 3, 13, 15, 17, 22 : size = 1
            Case 16, 18 : size = 2
            Case 5, 6, 23, 27 : size = 4
            Case 20, 21, 24 : size = 8
            Case 25 : size = 12
            Case 26 : size = 5
            ' Any other tag, such as compact-array (19), throws here, although A-XDR defines it.
            Case Else : Throw New Exception("unknown data tag " & n.Tag)
        End Select
        If pos + size > b.Length Then Throw New Exception("data too short")
        If size > 0 Then
            n.Data = New Byte(size - 1) {}
            Array.Copy(b, pos, n.Data, 0, size)
            pos += size
        End If
        n.Raw = New Byte(pos - start - 1) {}
        Array.Copy(b, start, n.Raw, 0, n.Raw.Length)
        Return n
    End Function

    Public ReadOnly Property IsNumber As Boolean
        Get
            Return New Byte() {3, 5, 6, 13, 15, 16, 17, 18, 20, 21, 22, 23, 24}.Contains(Tag)
        End Get
    End Property

    Public Function Number() As Double
        Dim u As Decimal = 0
        For Each x As Byte In Data
            u = u * 256 + x
        Next
        Select Case Tag
            Case 15, 16, 5, 20 ' signed: subtract 2^bits when the top bit is set
                If (Data(0) And &H80) <> 0 Then u -= CDec(Math.Pow(2, 8 * Data.Length))
            Case 23
                Return BitConverter.ToSingle(Data.Reverse.ToArray, 0)
            Case 24
                Return BitConverter.ToDouble(Data.Reverse.ToArray, 0)
        End Select
        Return CDbl(u)
    End Function
End Class

Friend Enum ObjKind
    DataObject
    Register
    ExtRegister
    Clock
    Disconnect
    Profile
    Association
    Sap
End Enum

Friend Class CosemObject
    Public Kind As ObjKind
    Public ClassId As Integer
    Public Version As Integer
    Public Ln As Byte()
    Public BaseName As Integer
    Public Attributes As Integer
    Public Methods As Integer
    Public Writable As Integer() = {}
    ' registers: value = Fixed (once written) or Live(meter time), in physical units
    Public Scaler As Integer
    Public Unit As Integer
    Public ValueTag As Byte
    Public Live As Func(Of Date, Double)
    Public Fixed As Double?
    ' IEC: the value is shown divided by IecFactor, e.g. Wh / 1000 -> "000123.456*kWh"
    Public Iec As String
    Public IecUnit As String
    Public IecFormat As String
    Public IecFactor As Double = 1
    ''' <summary>Written attributes other than register values, as encoded Data.</summary>
    Public ReadOnly Stored As New Dictionary(Of Integer, Byte())
End Class

''' <summary>
''' The meter: a small table of COSEM objects whose values follow the meter's clock. Energy grows by
''' 0.5 Wh (import) and 0.05 Wh (export) a second since 2020-01-01; the load profile holds one row per
''' capture period from yesterday 00:00 up to now. Written values are kept. Thread-safe.
''' </summary>
Friend Class Meter
    Private Shared ReadOnly Epoch As New Date(2020, 1, 1)
    Private Const ProfileEntries As Integer = 1000
    Private Const Serial As String = "STANDIN0001"
    Public ReadOnly Objects As New List(Of CosemObject)
    Private ReadOnly mLock As New Object
    Private ReadOnly mOrigin As Date
    Private ReadOnly mPeriod As Integer
    Private mOffset As TimeSpan
    Private mOutput As Boolean = True
    Private mControlState As Integer = 1
    Private ReadOnly mIecText As New Dictionary(Of String, String)
    Private ReadOnly mCapture As New List(Of Byte())
    Private ReadOnly mCaptureLn As New List(Of String)

    Public Sub New(ByVal period As Integer)
        mPeriod = period
        mOrigin = Date.Today.AddDays(-1)
        With add(ObjKind.DataObject, 1, 0, "0.0.96.1.0.255", &H1000, 2, 0)
            .Writable = {2}
            .Iec = "C.1.0"
        End With
        register("1.0.1.8.0.255", &H1100, 0, 30, 6, AddressOf importWh, "1.8.0", "kWh", "000000.000", 1000)
        register("1.0.2.8.0.255", &H1200, 0, 30, 6, AddressOf exportWh, "2.8.0", "kWh", "000000.000", 1000)
        register("1.0.32.7.0.255", &H1300, -1, 35, 18, Function(t) 230 + 2 * Math.Sin(seconds(t) / 60), "32.7.0", "V", "000.0", 1)
        register("1.0.1.7.0.255", &H1400, 0, 27, 5, Function(t) Math.Round(1800 + 100 * Math.Sin(seconds(t) / 30)), "1.7.0", "kW", "00.000", 1000)
        With register("1.0.1.6.0.255", &H1500, 0, 27, 6, Function(t) 2500, "1.6.0", "kW", "00.000", 1000)
            .Kind = ObjKind.ExtRegister
            .ClassId = 4
            .Attributes = 5
        End With
        add(ObjKind.Clock, 8, 0, "0.0.1.0.0.255", &H1600, 9, 6).Writable = {2, 3}
        add(ObjKind.Disconnect, 70, 0, "0.0.96.3.10.255", &H1700, 4, 2)
        add(ObjKind.Profile, 7, 1, "1.0.99.1.0.255", &H1800, 8, 2)
        add(ObjKind.Sap, 17, 0, "0.0.41.0.0.255", &HFC00, 2, 0)
        add(ObjKind.Association, 15, 1, "0.0.40.0.0.255", &HFA00, 2, 1)
        For Each ln As String In {"0.0.1.0.0.255", "1.0.1.8.0.255", "1.0.2.8.0.255"}
            Dim o As CosemObject = Objects.First(Function(x) LnText(x.Ln) = ln)
            mCaptureLn.Add(ln)
            mCapture.Add(Struct(U16(o.ClassId), Octet(o.Ln), I8(2), U16(0)))
        Next
    End Sub

    Private Function add(ByVal kind As ObjKind, ByVal classId As Integer, ByVal version As Integer, ByVal ln As String,
                         ByVal baseName As Integer, ByVal attributes As Integer, ByVal methods As Integer) As CosemObject
        Dim o As New CosemObject With {.Kind = kind, .ClassId = classId, .Version = version, .BaseName = baseName,
            .Ln = ln.Split("."c).Select(Function(x) CByte(x)).ToArray, .Attributes = attributes, .Methods = methods}
        Objects.Add(o)
        Return o
    End Function

    Private Function register(ByVal ln As String, ByVal baseName As Integer, ByVal scaler As Integer, ByVal unit As Integer,
                              ByVal valueTag As Byte, ByVal live As Func(Of Date, Double), ByVal iec As String,
                              ByVal iecUnit As String, ByVal iecFormat As String, ByVal iecFactor As Double) As CosemObject
        Dim o As CosemObject = add(ObjKind.Register, 3, 0, ln, baseName, 3, 1)
        With o
            .Scaler = scaler : .Unit = unit : .ValueTag = valueTag : .Live = live : .Writable = {2}
            .Iec = iec : .IecUnit = iecUnit : .IecFormat = iecFormat : .IecFactor = iecFactor
        End With
        Return o
    End Function

    Private Shared Function seconds(ByVal t As Date) As Double
        Return (t - Epoch).TotalSeconds
    End Function
    Private Shared Function importWh(ByVal t As Date) As Double
        Return Math.Floor(seconds(t) * 0.5)
    End Function
    Private Shared Function exportWh(ByVal t As Date) As Double
        Return Math.Floor(seconds(t) * 0.05)
    End Function

    Public Shared Function LnText(ByVal ln As Byte()) As String
        Return String.Join(".", ln.Select(Function(x) x.ToString))
    End Function

    ''' <summary>The meter's clock (settable).</summary>
    Public Function MeterNow() As Date
        Return Date.Now + mOffset
    End Function

    ''' <summary>The association object is class 15 for LN sessions and class 12 for SN ones.</summary>
    Private Shared Function classOf(ByVal o As CosemObject, ByVal isLN As Boolean) As Integer
        If o.Kind = ObjKind.Association AndAlso Not isLN Then Return 12
        Return o.ClassId
    End Function

    Public Function Find(ByVal classId As Integer, ByVal ln As Byte(), ByVal isLN As Boolean) As CosemObject
        Return Objects.FirstOrDefault(Function(o) o.Ln.SequenceEqual(ln) AndAlso classOf(o, isLN) = classId)
    End Function

    ''' <summary>
    ''' The object and attribute of an SN variable name (base name + 8 per attribute after the first).
    ''' </summary>
    Public Function FindSN(ByVal sn As Integer, ByRef attr As Integer) As CosemObject
        For Each o As CosemObject In Objects
            Dim d As Integer = sn - o.BaseName
            If d >= 0 AndAlso d Mod 8 = 0 AndAlso d \ 8 < o.Attributes Then
                attr = d \ 8 + 1
                Return o
            End If
        Next
        Return Nothing
    End Function

#Region "DLMS"

    ''' <summary>
    ''' The encoded value of an attribute, or Nothing with dar set (data-access-result).
    ''' </summary>
    Public Function Read(ByVal o As CosemObject, ByVal attr As Integer, ByVal selector As Integer, ByVal params As Node,
                         ByVal isLN As Boolean, ByRef dar As Integer) As Byte()
        SyncLock mLock
            dar = 4 ' object-undefined
            If attr = 1 Then Return Octet(o.Ln)
            If o.Stored.ContainsKey(attr) Then Return o.Stored(attr)
            Dim t As Date = MeterNow()
            Select Case o.Kind
                Case ObjKind.DataObject
                    If attr = 2 Then Return Visible(Serial)
                Case ObjKind.Register, ObjKind.ExtRegister
                    Select Case attr
                        Case 2 : Return registerValue(o, t)
                        Case 3 : Return Struct(I8(o.Scaler), Enm(o.Unit))
                        Case 4 : If o.Kind = ObjKind.ExtRegister Then Return U8(0)
                        ' The capture time is always 08:00 of the first profile day, not the
                        ' moment the value was captured as in an extended register of a meter.
                        Case 5 : If o.Kind = ObjKind.ExtRegister Then Return Octet(DateTime12(mOrigin.AddHours(8)))
                    End Select
                Case ObjKind.Clock
                    ' Attributes 5 to 7 (daylight-saving begin, end and deviation) are not served
                    ' and read as object-undefined. A class 8 clock has all nine attributes
                    ' readable.
                    Select Case attr
                        Case 2 : Return Octet(DateTime12(t))
                        Case 3 : Return I16(-CInt(TimeZoneInfo.Local.BaseUtcOffset.TotalMinutes))
                        Case 4 : Return U8(0)
                        Case 8 : Return Bool(True)
                        Case 9 : Return Enm(1)
                    End Select
                Case ObjKind.Disconnect
                    Select Case attr
                        Case 2 : Return Bool(mOutput)
                        Case 3 : Return Enm(mControlState)
                        Case 4 : Return Enm(1)
                    End Select
                Case ObjKind.Profile
                    Select Case attr
                        Case 2 : Return buffer(selector, params)
                        Case 3 : Return Arr(mCapture.ToList)
                        Case 4 : Return U32(mPeriod)
                        Case 5 : Return Enm(1)
                        Case 6 : Return mCapture(0)
                        Case 7 : Return U32(rows(mPeriod).Count)
                        Case 8 : Return U32(ProfileEntries)
                    End Select
                Case ObjKind.Sap
                    If attr = 2 Then Return Arr(New List(Of Byte()) From {Struct(U16(1), Octet(Encoding.ASCII.GetBytes("STANDIN-METER001")))})
                Case ObjKind.Association
                    If attr = 2 Then Return objectList(isLN)
            End Select
            Return Nothing
        End SyncLock
    End Function

    ''' <summary>
    ''' Stores a written attribute; returns the data-access-result (0 success).
    ''' </summary>
    Public Function Write(ByVal o As CosemObject, ByVal attr As Integer, ByVal value As Node) As Integer
        SyncLock mLock
            If Not o.Writable.Contains(attr) Then Return 3 ' read-write-denied
            Select Case o.Kind
                Case ObjKind.Register, ObjKind.ExtRegister
                    If Not value.IsNumber Then Return 12 ' type-unmatched
                    o.Fixed = value.Number * Math.Pow(10, o.Scaler)
                Case ObjKind.Clock
                    If attr = 2 Then
                        If value.Data.Length <> 12 Then Return 12
                        ' Only the date and time fields of the written value are used; its
                        ' deviation and clock status bytes are ignored. A class 8 clock takes the
                        ' deviation into account when setting the time.
                        mOffset = ParseDateTime12(value.Data) - Date.Now
                    Else
                        If value.Tag <> 16 Then Return 12
                        o.Stored(attr) = value.Raw
                    End If
                Case Else
                    o.Stored(attr) = value.Raw
            End Select
            Return 0
        End SyncLock
    End Function

    ''' <summary>
    ''' Runs a method; returns the action-result (0 success).
    ''' </summary>
    Public Function Act(ByVal o As CosemObject, ByVal method As Integer) As Integer
        SyncLock mLock
            ' Only the disconnect control's methods 1 and 2 do anything. The profile's and clock's
            ' methods, which the object list declares, give object-undefined here rather than
            ' running as they do in those classes.
            If o.Kind = ObjKind.Disconnect AndAlso (method = 1 OrElse method = 2) Then
                mOutput = (method = 2)
                mControlState = If(mOutput, 1, 0)
                Return 0
            End If
            Return 4 ' object-undefined
        End SyncLock
    End Function

    Private Shared Function registerValue(ByVal o As CosemObject, ByVal t As Date) As Byte()
        Dim raw As Long = CLng(Math.Round(If(o.Fixed.HasValue, o.Fixed.Value, o.Live(t)) / Math.Pow(10, o.Scaler)))
        Select Case o.ValueTag
            Case 18 : Return U16(raw)
            Case 5 : Return I32(raw)
            Case Else : Return U32(raw)
        End Select
    End Function

    Private Function rows(ByVal period As Integer) As List(Of Date)
        Dim l As New List(Of Date)
        Dim now As Date = MeterNow()
        Dim t As Date = mOrigin
        While t <= now
            l.Add(t)
            t = t.AddSeconds(period)
        End While
        If l.Count > ProfileEntries Then l.RemoveRange(0, l.Count - ProfileEntries)
        Return l
    End Function

    ''' <summary>
    ''' The profile buffer: rows {date-time, import, export}; selector 1 by range of dates (and the
    ''' capture objects listed, all when none), selector 2 by entries and columns (1-based, 0 = last).
    ''' </summary>
    Private Function buffer(ByVal selector As Integer, ByVal params As Node) As Byte()
        Dim r As List(Of Date) = rows(mPeriod)
        Dim cols As New List(Of Integer) From {0, 1, 2}
        If selector = 1 Then
            ' The restricting object in item 0 is ignored, so the range always applies to the row
            ' time. In a DLMS range descriptor, that object names which captured column the bounds
            ' refer to.
            Dim fromT As Date = ParseDateTime12(params.Items(1).Data)
            Dim toT As Date = ParseDateTime12(params.Items(2).Data)
            r = r.Where(Function(t) t >= fromT AndAlso t <= toT).ToList
            If params.Items.Count > 3 AndAlso params.Items(3).Items.Count > 0 Then
                cols = params.Items(3).Items.Select(Function(c) mCaptureLn.IndexOf(LnText(c.Items(1).Data))).Where(Function(i) i >= 0).ToList
            End If
        ElseIf selector = 2 Then
            Dim fromE As Integer = Math.Max(1, CInt(params.Items(0).Number))
            Dim toE As Integer = CInt(params.Items(1).Number)
            If toE = 0 OrElse toE > r.Count Then toE = r.Count
            r = r.Skip(fromE - 1).Take(Math.Max(0, toE - fromE + 1)).ToList
            Dim fromC As Integer = Math.Max(1, CInt(params.Items(2).Number))
            Dim toC As Integer = CInt(params.Items(3).Number)
            If toC = 0 OrElse toC > 3 Then toC = 3
            cols = Enumerable.Range(fromC - 1, Math.Max(0, toC - fromC + 1)).ToList
        End If
        Dim items As New List(Of Byte())
        For Each t As Date In r
            ' Row values come from the clock alone, so a value written to the import or export
            ' register never shows in the profile. In a meter, the buffer holds the register
            ' values as they were captured.
            Dim row As Byte()() = {Octet(DateTime12(t)), U32(importWh(t)), U32(exportWh(t))}
            items.Add(Struct(cols.Select(Function(c) row(c)).ToArray))
        Next
        Return Arr(items)
    End Function

    Private Function objectList(ByVal isLN As Boolean) As Byte()
        Dim items As New List(Of Byte())
        For Each o As CosemObject In Objects
            If isLN Then
                Dim attrs As New List(Of Byte())
                For a As Integer = 1 To o.Attributes
                    attrs.Add(Struct(I8(a), Enm(If(o.Writable.Contains(a), 3, 1)), New Byte() {0}))
                Next
                Dim methods As New List(Of Byte())
                For m As Integer = 1 To o.Methods
                    methods.Add(Struct(I8(m), Enm(1)))
                Next
                items.Add(Struct(U16(o.ClassId), U8(o.Version), Octet(o.Ln), Struct(Arr(attrs), Arr(methods))))
            Else
                items.Add(Struct(I16(o.BaseName), U16(classOf(o, False)), U8(o.Version), Octet(o.Ln)))
            End If
        Next
        Return Arr(items)
    End Function

#End Region

#Region "IEC 62056-21"

    Private Shared Function iecCode(ByVal address As String) As String
        Dim i As Integer = address.IndexOf(":"c)
        Return If(i >= 0, address.Substring(i + 1), address).Trim
    End Function

    Private Function iecObject(ByVal code As String) As CosemObject
        Return Objects.FirstOrDefault(Function(o) o.Iec = code)
    End Function

    ''' <summary>
    ''' The value of an OBIS address as IEC shows it ("079123.456*kWh"), or Nothing when unknown.
    ''' </summary>
    Public Function IecRead(ByVal address As String) As String
        SyncLock mLock
            Dim code As String = iecCode(address)
            If mIecText.ContainsKey(code) Then Return mIecText(code)
            Select Case code
                Case "0.9.1" : Return MeterNow().ToString("HHmmss")
                Case "0.9.2" : Return MeterNow().ToString("yyMMdd")
                ' F.F always reads 00000000: this stub never reports an error state.
                Case "F.F" : Return "00000000"
            End Select
            Dim o As CosemObject = iecObject(code)
            If o Is Nothing Then Return Nothing
            If o.Kind = ObjKind.DataObject Then
                If Not o.Stored.ContainsKey(2) Then Return Serial
                Dim n As Node = Node.Parse(o.Stored(2), 0)
                Return If(n.IsNumber, n.Number.ToString(CultureInfo.InvariantCulture), Encoding.ASCII.GetString(n.Data))
            End If
            Dim v As Double = If(o.Fixed.HasValue, o.Fixed.Value, o.Live(MeterNow())) / o.IecFactor
            Return v.ToString(o.IecFormat, CultureInfo.InvariantCulture) & "*" & o.IecUnit
        End SyncLock
    End Function

    ''' <summary>
    ''' Keeps a value written by W1/W5; False when it does not fit the address.
    ''' </summary>
    Public Function IecWrite(ByVal address As String, ByVal value As String) As Boolean
        SyncLock mLock
            Dim code As String = iecCode(address)
            Dim o As CosemObject = iecObject(code)
            Dim digits As String = New String(value.Where(Function(c) Char.IsDigit(c)).ToArray)
            If digits.Length = 7 Then digits = digits.Substring(1) ' leading DST flag
            Dim t As Date
            If o IsNot Nothing AndAlso o.Kind <> ObjKind.DataObject Then
                Dim v As Double
                Dim text As String = value.Split("*"c)(0)
                If Not Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, v) Then Return False
                o.Fixed = v * o.IecFactor
            ElseIf o IsNot Nothing Then
                o.Stored(2) = Visible(value)
            ElseIf code = "0.9.1" AndAlso Date.TryParseExact(digits, "HHmmss", Nothing, DateTimeStyles.None, t) Then
                mOffset = MeterNow().Date + t.TimeOfDay - Date.Now
            ElseIf code = "0.9.2" AndAlso Date.TryParseExact(digits, "yyMMdd", Nothing, DateTimeStyles.None, t) Then
                mOffset = t + MeterNow().TimeOfDay - Date.Now
            Else
                mIecText(code) = value
            End If
            Return True
        End SyncLock
    End Function

    ''' <summary>The data lines of a readout (CR LF after each).</summary>
    Public Function IecReadout() As String
        Dim sb As New StringBuilder
        For Each code As String In Objects.Where(Function(o) o.Iec IsNot Nothing).Select(Function(o) o.Iec).Concat({"0.9.1", "0.9.2", "F.F"})
            sb.Append(code & "(" & IecRead(code) & ")" & vbCrLf)
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Load profile n (1: capture period, 2: daily) between two times, as a header line
    ''' "P.0n(ts)(status)(interval)(2)(1.8.0)(kWh)(2.8.0)(kWh)" and one line of values per interval.
    ''' </summary>
    Public Function IecProfile(ByVal n As Integer, ByVal fromT As Date, ByVal toT As Date) As String
        SyncLock mLock
            Dim period As Integer = If(n = 2, 86400, mPeriod)
            Dim r As List(Of Date) = rows(period).Where(Function(t) t >= fromT AndAlso t <= toT).ToList
            ' An empty interval gives P.0n(ERROR) instead of an empty block.
            If r.Count = 0 Then Return "P.0" & n & "(ERROR)"
            Dim sb As New StringBuilder
            sb.Append("P.0" & n & "(" & If(r(0).IsDaylightSavingTime, "1", "0") & r(0).ToString("yyMMddHHmm") & ")(00)(" &
                      (period \ 60) & ")(2)(1.8.0)(kWh)(2.8.0)(kWh)" & vbCrLf)
            For Each t As Date In r
                sb.Append("(" & (importWh(t) / 1000).ToString("000000.000", CultureInfo.InvariantCulture) & ")(" &
                          (exportWh(t) / 1000).ToString("000000.000", CultureInfo.InvariantCulture) & ")" & vbCrLf)
            Next
            Return sb.ToString
        End SyncLock
    End Function

#End Region

End Class
