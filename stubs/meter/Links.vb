' Meter stand-in (see Program.vb): the transports. A serial line (raw TCP stream, Consereth frames, a
' modem call) carries IEC 62056-21 or HDLC, told apart by their first byte; the wrapper carries APDUs.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading

Friend Module Links

    Private Function readSome(ByVal s As Stream) As Byte()
        Dim buf(4095) As Byte
        Dim n As Integer = s.Read(buf, 0, buf.Length)
        If n <= 0 Then Return Nothing
        ReDim Preserve buf(n - 1)
        Return buf
    End Function

    Private Function readExactly(ByVal s As Stream, ByVal n As Integer) As Byte()
        Dim buf(n - 1) As Byte
        Dim got As Integer = 0
        While got < n
            Dim r As Integer = s.Read(buf, got, n - got)
            If r <= 0 Then Return Nothing
            got += r
        End While
        Return buf
    End Function

    ''' <summary>
    ''' Control characters of IEC and modem text shown as &lt;SOH&gt;, &lt;CR&gt; and so on.
    ''' </summary>
    Friend Function Shown(ByVal t As String) As String
        Dim names As String() = {"NUL", "SOH", "STX", "ETX", "EOT", "", "ACK", "", "", "", "LF", "", "", "CR"}
        Dim sb As New StringBuilder
        For Each c As Char In t
            Dim v As Integer = AscW(c)
            If v = 21 Then
                sb.Append("<NAK>")
            ElseIf v < names.Length AndAlso names(v) <> "" Then
                sb.Append("<" & names(v) & ">")
            ElseIf v < 32 Then
                sb.Append("<" & v.ToString("X2") & ">")
            Else
                sb.Append(c)
            End If
        Next
        Return If(sb.Length > 240, sb.ToString(0, 240) & "..", sb.ToString)
    End Function

    ''' <summary>
    ''' DLMS TCP wrapper: 00 01, source port, destination port, length, then one APDU; the answer
    ''' carries the ports swapped.
    ''' </summary>
    Public Sub RunWrapper(ByVal s As Stream, ByVal name As String)
        Dim cosem As New CosemServer(name)
        Do
            Dim h As Byte() = readExactly(s, 8)
            If h Is Nothing Then Return
            Dim apdu As Byte() = readExactly(s, (CInt(h(6)) << 8) Or h(7))
            If apdu Is Nothing Then Return
            Log(name, "wrapper <- " & HexOf(Cat(h, apdu)))
            Dim resp As Byte() = cosem.Handle(apdu)
            If resp Is Nothing Then Continue Do
            Dim msg As Byte() = Cat(New Byte() {h(0), h(1), h(4), h(5), h(2), h(3)}, Be16(resp.Length), resp)
            Log(name, "wrapper -> " & HexOf(msg))
            Answer(s, msg)
        Loop
    End Sub

    Public Sub RunLine(ByVal s As Stream, ByVal name As String)
        Dim line As New LineLink(name, Sub(b As Byte()) Answer(s, b))
        Do
            Dim b As Byte() = readSome(s)
            If b Is Nothing Then Return
            line.Feed(b)
        Loop
    End Sub

    ''' <summary>
    ''' Consereth: every message, both ways, is 03 lenHi lenLo + payload; the payloads are a serial line.
    ''' </summary>
    Public Sub RunConsereth(ByVal s As Stream, ByVal name As String)
        Dim line As New LineLink(name, Sub(b As Byte())
                                           Answer(s, Cat(New Byte() {3}, Be16(b.Length), b))
                                       End Sub)
        Dim buf As New List(Of Byte)
        Do
            Dim b As Byte() = readSome(s)
            If b Is Nothing Then Return
            buf.AddRange(b)
            While buf.Count >= 3
                Dim n As Integer = (CInt(buf(1)) << 8) Or buf(2)
                If buf.Count < 3 + n Then Exit While
                If buf(0) <> 3 Then Log(name, "Consereth message id " & buf(0))
                Dim payload As Byte() = buf.GetRange(3, n).ToArray
                buf.RemoveRange(0, 3 + n)
                line.Feed(payload)
            End While
        Loop
    End Sub

    ''' <summary>
    ''' Hayes modem: AT commands are echoed (until ATE0) and answered OK; ATD answers CONNECT, then the
    ''' line carries the meter protocol until "+++" (answered OK); ATH answers OK, or NO CARRIER when
    ''' no call is up.
    ''' </summary>
    Public Sub RunModem(ByVal s As Stream, ByVal name As String)
        Dim line As LineLink = Nothing
        Dim online As Boolean = False
        Dim echo As Boolean = True
        Dim cmd As New StringBuilder
        Dim say As Action(Of String) = Sub(t As String)
                                           Log(name, "modem -> " & Shown(t))
                                           Answer(s, Encoding.ASCII.GetBytes(t))
                                       End Sub
        Do
            Dim b As Byte() = readSome(s)
            If b Is Nothing Then Return
            If online Then
                ' The escape is noticed only when a single read returns exactly "+++". A Hayes
                ' modem instead needs guard times of silence around the three characters, so "+++"
                ' arriving inside a longer read would be passed to the line here.
                If Encoding.ASCII.GetString(b.Select(Function(x) CByte(x And &H7F)).ToArray) = "+++" Then
                    Log(name, "modem <- +++")
                    online = False
                    say(vbCrLf & "OK" & vbCrLf)
                Else
                    line.Feed(b)
                End If
                Continue Do
            End If
            For Each x As Byte In b
                Dim c As Char = ChrW(x And &H7F)
                If c = vbLf Then Continue For
                If c <> vbCr Then
                    cmd.Append(c)
                    Continue For
                End If
                Dim text As String = cmd.ToString.Trim
                cmd.Clear()
                If text = "" Then Continue For
                Log(name, "modem <- " & text)
                If echo Then say(text & vbCrLf)
                Dim u As String = text.ToUpperInvariant
                If Not u.StartsWith("AT") Then
                    say(vbCrLf & "ERROR" & vbCrLf)
                    Continue For
                End If
                Dim rest As String = u.Substring(2)
                If Regex.IsMatch(rest, "(^|[^&])E0") Then echo = False
                If Regex.IsMatch(rest, "(^|[^&])E1") Then echo = True
                If Regex.IsMatch(rest, "(^|[^&])D") Then
                    ' Any ATD is treated as an answered call after a fixed 300 ms and reports
                    ' CONNECT 9600 whatever number is dialled. A Hayes modem actually dials and
                    ' can report BUSY, NO ANSWER, NO CARRIER or another speed.
                    Thread.Sleep(300)
                    line = New LineLink(name, Sub(m As Byte()) Answer(s, m))
                    online = True
                    say(vbCrLf & "CONNECT 9600" & vbCrLf)
                ElseIf Regex.IsMatch(rest, "(^|[^&])H") Then
                    say(vbCrLf & If(line IsNot Nothing, "OK", "NO CARRIER") & vbCrLf)
                    line = Nothing
                Else
                    say(vbCrLf & "OK" & vbCrLf)
                End If
            Next
        Loop
    End Sub

End Module

''' <summary>
''' A serial line of the meter: IEC 62056-21 until a frame flag (7E) comes or mode E is chosen, then
''' HDLC until DISC (or an IEC sign-on).
''' </summary>
Friend Class LineLink
    Private ReadOnly mName As String
    Private ReadOnly mSend As Action(Of Byte())
    Private ReadOnly mBuf As New List(Of Byte)
    Private ReadOnly mIec As IecSession
    Private mHdlc As HdlcServer

    Public Sub New(ByVal name As String, ByVal send As Action(Of Byte()))
        mName = name
        mSend = send
        mIec = New IecSession(name, send)
    End Sub

    Public Sub Feed(ByVal data As Byte())
        mBuf.AddRange(data)
        Do
            If mBuf.Count > 0 AndAlso mBuf(0) = &H7E AndAlso mHdlc Is Nothing Then
                mHdlc = New HdlcServer(mName, mSend)
                mIec.Reset()
            ElseIf mHdlc IsNot Nothing AndAlso mBuf.Count > 0 AndAlso ((mBuf(0) And &H7F) = AscW("/"c) OrElse mBuf(0) = 0) Then
                Log(mName, "HDLC left for IEC")
                mHdlc = Nothing
            ElseIf mHdlc IsNot Nothing Then
                Dim frame As Byte() = cutFrame()
                If frame Is Nothing Then Exit Do
                mHdlc.OnFrame(frame)
                If mHdlc.Ended Then mHdlc = Nothing
            Else
                Dim msg As String = cutIec()
                If msg Is Nothing Then Exit Do
                mIec.OnMessage(msg)
                If mIec.ModeE Then
                    mIec.Reset()
                    mHdlc = New HdlcServer(mName, mSend)
                End If
            End If
        Loop
    End Sub

    ''' <summary>
    ''' One HDLC frame (7E, format with the length, .., 7E), or Nothing while it is incomplete.
    ''' </summary>
    Private Function cutFrame() As Byte()
        While mBuf.Count > 0 AndAlso (mBuf(0) <> &H7E OrElse (mBuf.Count > 1 AndAlso mBuf(1) = &H7E))
            mBuf.RemoveAt(0)
        End While
        If mBuf.Count < 3 Then Return Nothing
        Dim n As Integer = (((mBuf(1) And 7) << 8) Or mBuf(2)) + 2
        If mBuf.Count < n Then Return Nothing
        Dim f As Byte() = mBuf.GetRange(0, n).ToArray
        mBuf.RemoveRange(0, n)
        Return f
    End Function

    ''' <summary>
    ''' One IEC message with parity removed (sign-on or option select up to LF; SOH/STX block up to
    ''' ETX/EOT and BCC), "" for a dropped stray byte, Nothing while incomplete.
    ''' </summary>
    Private Function cutIec() As String
        If mBuf.Count = 0 Then Return Nothing
        Dim first As Integer = mBuf(0) And &H7F
        Dim last As Integer = -1
        Select Case first
            Case AscW("/"c), 6
                last = mBuf.FindIndex(Function(b) (b And &H7F) = 10)
            Case 1, 2
                Dim i As Integer = mBuf.FindIndex(Function(b) (b And &H7F) = 3 OrElse (b And &H7F) = 4)
                If i >= 0 AndAlso i + 1 < mBuf.Count Then last = i + 1
            Case 21
                last = 0
            Case Else
                mBuf.RemoveAt(0)
                Return ""
        End Select
        If last < 0 Then
            If mBuf.Count > 4096 Then mBuf.Clear()
            Return Nothing
        End If
        Dim msg As String = New String(mBuf.GetRange(0, last + 1).Select(Function(b) ChrW(b And &H7F)).ToArray)
        mBuf.RemoveRange(0, last + 1)
        Return msg
    End Function
End Class

''' <summary>
''' IEC 62056-21 mode C (and E): sign-on, identification, option select, readout, programming mode
''' (P1 password, R1 read, W1/W5 write, R5/R6 load profile), break.
''' </summary>
Friend Class IecSession
    Private Const SOH As Char = ChrW(1)
    Private Const STX As Char = ChrW(2)
    Private Const ETX As Char = ChrW(3)
    Private Const ACK As Char = ChrW(6)
    Private Const NAK As Char = ChrW(21)
    Private ReadOnly mName As String
    Private ReadOnly mSend As Action(Of Byte())
    ''' <summary>0 waiting for a sign-on, 1 identified, 2 programming mode.</summary>
    Private mState As Integer
    Private mLoggedIn As Boolean
    ''' <summary>Set when the option select chose HDLC (mode E).</summary>
    Public ModeE As Boolean

    Public Sub New(ByVal name As String, ByVal send As Action(Of Byte()))
        mName = name
        mSend = send
    End Sub

    Public Sub Reset()
        mState = 0
        mLoggedIn = False
        ModeE = False
    End Sub

    Private Sub say(ByVal t As String)
        Log(mName, "IEC -> " & Shown(t))
        mSend(Encoding.ASCII.GetBytes(t))
    End Sub

    ''' <summary>The block with its BCC: XOR of everything after SOH/STX up to and including ETX.</summary>
    Private Shared Function frame(ByVal t As String) As String
        Dim bcc As Integer = 0
        For Each c As Char In t.Substring(1)
            bcc = bcc Xor AscW(c)
        Next
        Return t & ChrW(bcc)
    End Function

    Public Sub OnMessage(ByVal m As String)
        If m = "" Then Return
        Log(mName, "IEC <- " & Shown(m))
        Select Case m(0)
            Case "/"c
                mState = 1
                mLoggedIn = False
                ' Every sign-on gets the same identification, whatever device address stands
                ' between "/?" and "!". An IEC 62056-21 meter stays silent when the address given
                ' is not its own.
                say("/SIM5\2STANDIN" & vbCrLf)
            Case ACK
                If mState <> 1 OrElse m.Length < 4 Then Return
                ' The baud-rate character m(2) is ignored, so the line keeps its speed after the
                ' acknowledgement. A serial mode C meter switches to the rate that character
                ' selects.
                If m(1) = "2"c Then
                    say(m) ' mode E acknowledged: HDLC follows
                    ModeE = True
                    mState = 0
                ElseIf m(3) = "1"c Then
                    mState = 2
                    say(frame(SOH & "P0" & STX & "(00000000)" & ETX))
                Else
                    mState = 0
                    say(frame(STX & TheMeter.IecReadout() & "!" & vbCrLf & ETX))
                End If
            Case SOH
                If m.Length < 5 OrElse frame(m.Substring(0, m.Length - 1)) <> m Then
                    say(NAK)
                    Return
                End If
                Dim cmd As String = m.Substring(1, 2)
                If cmd(0) = "B"c Then
                    mState = 0
                    Return
                End If
                If mState <> 2 Then Return
                Dim i As Integer = m.IndexOf(STX)
                Dim body As String = If(i > 0, m.Substring(i + 1, m.Length - i - 3), "")
                Select Case cmd(0)
                    Case "P"c
                        Dim ok As Boolean = Config.Password = "" OrElse body.Trim("("c, ")"c) = Config.Password
                        mLoggedIn = mLoggedIn OrElse ok
                        say(If(ok, ACK, NAK))
                    Case "R"c
                        If cmd = "R5" OrElse cmd = "R6" Then profile(body) Else read(body)
                    Case "W"c
                        write(body)
                    Case Else
                        say(NAK)
                End Select
        End Select
    End Sub

    Private Sub read(ByVal body As String)
        Dim address As String = body.Split("("c)(0)
        Dim v As String = TheMeter.IecRead(address)
        say(frame(STX & If(v Is Nothing, "(ER01)", address & "(" & v & ")") & ETX))
    End Sub

    Private Sub write(ByVal body As String)
        Dim i As Integer = body.IndexOf("("c)
        If i < 0 Then
            say(NAK)
            Return
        End If
        Dim address As String = body.Substring(0, i)
        Dim values As String() = body.Substring(i + 1).TrimEnd(")"c).Split(New String() {")("}, StringSplitOptions.None)
        Dim password As String = If(values.Length > 1, values(1), Nothing)
        If Config.Password <> "" AndAlso Not mLoggedIn AndAlso password <> Config.Password Then
            say(NAK)
        ElseIf TheMeter.IecWrite(address, values(0)) Then
            say(ACK)
        Else
            say(frame(STX & "(ER02)" & ETX))
        End If
    End Sub

    ''' <summary>P.0n(Fyymmddhhmm;Tyymmddhhmm): F and T are DST flags; an empty bound is open.</summary>
    Private Sub profile(ByVal body As String)
        Dim n As Integer
        Integer.TryParse(body.Substring(2, Math.Min(2, Math.Max(0, body.Length - 2))), n)
        Dim i As Integer = body.IndexOf("("c)
        Dim bounds As String() = If(i < 0, New String() {}, body.Substring(i + 1).TrimEnd(")"c).Split(";"c))
        Dim bound As Func(Of Integer, Date, Date) =
            Function(k, open)
                If k >= bounds.Length Then Return open
                Dim digits As String = New String(bounds(k).Where(Function(c) Char.IsDigit(c)).ToArray)
                If digits.Length < 10 Then Return open
                Return Date.ParseExact(digits.Substring(digits.Length - 10), "yyMMddHHmm", Nothing)
            End Function
        say(frame(STX & TheMeter.IecProfile(n, bound(0, Date.MinValue), bound(1, Date.MaxValue)) & ETX))
    End Sub
End Class

''' <summary>
''' HDLC server (IEC 62056-46): SNRM answered by UA with the frame sizes, I frames carrying
''' E6 E6 00 + APDU answered by E6 E7 00 + APDU (segmented above the client's receive size; the client
''' asks each next segment with RR), RR for each segment of a segmented request, DISC answered by UA.
''' </summary>
Friend Class HdlcServer
    Private ReadOnly mName As String
    Private ReadOnly mSend As Action(Of Byte())
    Private mCosem As CosemServer
    Private mConnected As Boolean
    Private vs, vr As Integer
    Private mTxMax As Integer = 128
    Private ReadOnly mRx As New List(Of Byte)
    Private ReadOnly mTx As New Queue(Of Byte())
    ' the address fields of the last frame, as received
    Private mClient As Byte() = {&H21}
    Private mServer As Byte() = {&H3}
    ''' <summary>Set by DISC: the line goes back to IEC.</summary>
    Public Ended As Boolean

    Public Sub New(ByVal name As String, ByVal send As Action(Of Byte()))
        mName = name
        mSend = send
    End Sub

    Private Shared Function crc16(ByVal b As IList(Of Byte), ByVal start As Integer, ByVal count As Integer) As Integer
        Dim crc As Integer = &HFFFF
        For i As Integer = start To start + count - 1
            crc = crc Xor b(i)
            For k As Integer = 0 To 7
                crc = If((crc And 1) <> 0, (crc >> 1) Xor &H8408, crc >> 1)
            Next
        Next
        Return crc Xor &HFFFF
    End Function

    Private Shared Function address(ByVal f As Byte(), ByRef pos As Integer) As Byte()
        Dim start As Integer = pos
        Do
            pos += 1
        Loop Until (f(pos - 1) And 1) = 1 OrElse pos >= f.Length - 3
        Return f.Skip(start).Take(pos - start).ToArray
    End Function

    Private Shared Function describe(ByVal control As Integer, ByVal segmented As Boolean) As String
        Dim s As String
        If (control And 1) = 0 Then
            s = "I N(S)=" & ((control >> 1) And 7) & " N(R)=" & (control >> 5)
        ElseIf (control And 3) = 1 Then
            s = If((control And &HF) = 1, "RR", "RNR") & " N(R)=" & (control >> 5)
        Else
            Select Case control And &HEF
                Case &H83 : s = "SNRM"
                Case &H43 : s = "DISC"
                Case &H63 : s = "UA"
                Case &HF : s = "DM"
                Case Else : s = "control " & control.ToString("X2")
            End Select
        End If
        Return s & If(segmented, " segmented", "")
    End Function

    Public Sub OnFrame(ByVal f As Byte())
        Dim n As Integer = f.Length
        ' Only the FCS is checked here. The HCS in front of an information field is never
        ' verified, whereas an HDLC server rejects a frame whose HCS is wrong.
        If n < 9 OrElse f(n - 1) <> &H7E OrElse crc16(f, 1, n - 4) <> (f(n - 3) Or (CInt(f(n - 2)) << 8)) Then
            Log(mName, "HDLC bad frame ignored: " & HexOf(f))
            Return
        End If
        Dim pos As Integer = 3
        ' Whatever addresses arrive are kept and mirrored into the answer, so this stub answers
        ' frames sent to any server address. A DLMS meter ignores frames addressed to another
        ' station.
        mServer = address(f, pos)
        mClient = address(f, pos)
        Dim control As Integer = f(pos)
        pos += 1
        Dim info As Byte() = {}
        If pos < n - 3 Then info = f.Skip(pos + 2).Take(n - 3 - pos - 2).ToArray
        Dim segmented As Boolean = (f(1) And 8) <> 0
        Log(mName, "HDLC <- " & describe(control, segmented) & If(info.Length > 0, ": " & HexOf(info, 32), ""))
        If (control And 1) = 0 Then
            If Not mConnected Then
                sendFrame(&H1F, New Byte() {}) ' DM
                Return
            End If
            vr = ((control >> 1) + 1) And 7
            mRx.AddRange(info)
            If segmented Then
                sendFrame((vr << 5) Or &H11, New Byte() {}) ' RR: next segment
                Return
            End If
            Dim apdu As Byte() = mRx.ToArray
            mRx.Clear()
            If apdu.Length >= 3 AndAlso apdu(0) = &HE6 Then apdu = apdu.Skip(3).ToArray
            Dim resp As Byte() = mCosem.Handle(apdu)
            If resp Is Nothing Then
                sendFrame((vr << 5) Or &H11, New Byte() {})
                Return
            End If
            Dim all As Byte() = Cat(New Byte() {&HE6, &HE7, 0}, resp)
            For i As Integer = 0 To all.Length - 1 Step mTxMax
                mTx.Enqueue(all.Skip(i).Take(mTxMax).ToArray)
            Next
            sendNextI()
        ElseIf (control And 3) = 1 Then ' RR / RNR
            ' RNR is handled like RR here: the next queued segment is sent even though RNR says
            ' the client is not ready to receive.
            If mTx.Count > 0 Then sendNextI() Else sendFrame((vr << 5) Or &H11, New Byte() {})
        Else
            Select Case control And &HEF
                Case &H83 ' SNRM
                    Dim clientTx As Integer = 0
                    Dim clientRx As Integer = 0
                    If info.Length > 3 AndAlso info(0) = &H81 Then
                        Dim p As Integer = 3
                        While p + 1 < info.Length
                            Dim v As Integer = 0
                            For k As Integer = 0 To info(p + 1) - 1
                                v = (v << 8) Or info(p + 2 + k)
                            Next
                            If info(p) = 5 Then clientTx = v
                            If info(p) = 6 Then clientRx = v
                            p += 2 + info(p + 1)
                        End While
                    End If
                    mTxMax = Math.Min(2030, Math.Max(32, If(clientRx > 0, clientRx, 128)))
                    Dim rxMax As Integer = Math.Min(2030, Math.Max(32, If(clientTx > 0, clientTx, 128)))
                    vs = 0
                    vr = 0
                    mRx.Clear()
                    mTx.Clear()
                    mConnected = True
                    mCosem = New CosemServer(mName)
                    Dim params As Byte() = Cat(sizeParam(5, mTxMax), sizeParam(6, rxMax), New Byte() {7, 4, 0, 0, 0, 1, 8, 4, 0, 0, 0, 1})
                    sendFrame(&H73, Cat(New Byte() {&H81, &H80, CByte(params.Length)}, params)) ' UA
                Case &H43 ' DISC
                    sendFrame(If(mConnected, &H73, &H1F), New Byte() {})
                    mConnected = False
                    Ended = True
                Case Else
                    ' Any other command gets no answer at all in this stub. An HDLC server replies
                    ' FRMR to a control field it does not implement.
                    Log(mName, "HDLC frame not handled")
            End Select
        End If
    End Sub

    Private Shared Function sizeParam(ByVal tag As Byte, ByVal v As Integer) As Byte()
        If v <= 255 Then Return New Byte() {tag, 1, CByte(v)}
        Return Cat(New Byte() {tag, 2}, Be16(v))
    End Function

    Private Sub sendNextI()
        Dim chunk As Byte() = mTx.Dequeue()
        Dim control As Integer = (vr << 5) Or &H10 Or (vs << 1)
        vs = (vs + 1) And 7
        sendFrame(control, chunk, mTx.Count > 0)
    End Sub

    Private Sub sendFrame(ByVal control As Integer, ByVal info As Byte(), Optional ByVal segmented As Boolean = False)
        Dim body As New List(Of Byte) From {0, 0}
        body.AddRange(mClient)
        body.AddRange(mServer)
        body.Add(CByte(control))
        Dim length As Integer = body.Count + 2 + If(info.Length > 0, info.Length + 2, 0)
        body(0) = CByte(&HA0 Or If(segmented, 8, 0) Or ((length >> 8) And 7))
        body(1) = CByte(length And &HFF)
        If info.Length > 0 Then
            Dim hcs As Integer = crc16(body, 0, body.Count)
            body.Add(CByte(hcs And &HFF))
            body.Add(CByte(hcs >> 8))
            body.AddRange(info)
        End If
        Dim fcs As Integer = crc16(body, 0, body.Count)
        body.Add(CByte(fcs And &HFF))
        body.Add(CByte(fcs >> 8))
        Log(mName, "HDLC -> " & describe(control, segmented) & If(info.Length > 0, ": " & HexOf(info, 32), ""))
        mSend(Cat(New Byte() {&H7E}, body.ToArray, New Byte() {&H7E}))
    End Sub
End Class
