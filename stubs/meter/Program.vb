' Stand-in for an electricity meter. No meter can be had here, so this console program answers the
' driver as one would, on 127.0.0.1 ports given on its command line: DLMS over the TCP wrapper; HDLC
' on a raw TCP stream (also a COM line, through socat), in Consereth frames; IEC 62056-21 with mode E;
' a Hayes modem in front of the meter protocol. Every answer is encoded from the object table in
' Meter.vb. It is the other side of the line: it shares no code with the driver.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Friend Class Settings
    Public Password As String = ""
    Public HlsKey As String = Nothing
    Public Ek As Byte() = Hex("000102030405060708090A0B0C0D0E0F")
    Public Ak As Byte() = Hex("D0D1D2D3D4D5D6D7D8D9DADBDCDDDEDF")
    Public Dk As Byte() = Nothing
    Public SysTitle As Byte() = Hex("4D4D4D0000BC614E")
    Public Period As Integer = 900
    Public Delay As Integer = 50
End Class

Friend Module Program
    Friend Config As New Settings
    Friend TheMeter As Meter
    Private ReadOnly logLock As New Object
    Private connections As Integer

    Sub Main(ByVal args As String())
        Dim ports As New List(Of KeyValuePair(Of String, Integer))
        For i As Integer = 0 To args.Length - 2 Step 2
            Dim v As String = args(i + 1)
            Select Case args(i).ToLowerInvariant
                Case "--wrapper", "--hdlc", "--consereth", "--iec", "--modem"
                    ports.Add(New KeyValuePair(Of String, Integer)(args(i).Substring(2).ToLowerInvariant, CInt(v)))
                Case "--password" : Config.Password = v
                Case "--hls-key" : Config.HlsKey = v
                Case "--ek" : Config.Ek = Hex(v)
                Case "--ak" : Config.Ak = Hex(v)
                Case "--dk" : Config.Dk = Hex(v)
                Case "--systitle"
                    Config.SysTitle = If(v.Length = 16, Hex(v), Text.Encoding.ASCII.GetBytes(v.PadRight(8).Substring(0, 8)))
                Case "--period" : Config.Period = CInt(v)
                Case "--delay" : Config.Delay = CInt(v)
                Case Else
                    Console.Error.WriteLine("unknown option " & args(i))
                    Environment.Exit(2)
            End Select
        Next
        If ports.Count = 0 Then
            Console.Error.WriteLine("usage: MeterStandIn.exe [--wrapper P] [--hdlc P] [--consereth P] [--iec P] [--modem P] " &
                                    "[--password S] [--hls-key S] [--ek HEX] [--ak HEX] [--dk HEX] [--systitle HEX] [--period S] [--delay MS]")
            Environment.Exit(2)
        End If
        If Config.HlsKey Is Nothing Then Config.HlsKey = Config.Password
        TheMeter = New Meter(Config.Period)
        For Each p As KeyValuePair(Of String, Integer) In ports
            Dim listener As New TcpListener(IPAddress.Loopback, p.Value)
            listener.Start()
            Log(p.Key & ":" & p.Value, "listening on 127.0.0.1:" & p.Value)
            Dim kind As String = p.Key
            Dim t As New Thread(Sub() acceptLoop(listener, kind)) With {.IsBackground = True}
            t.Start()
        Next
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Private Sub acceptLoop(ByVal listener As TcpListener, ByVal kind As String)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim name As String = kind & ":" & CType(listener.LocalEndpoint, IPEndPoint).Port & " #" & Interlocked.Increment(connections)
            Dim t As New Thread(Sub() serve(client, kind, name)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    Private Sub serve(ByVal client As TcpClient, ByVal kind As String, ByVal name As String)
        Log(name, "connected")
        Try
            Using client
                client.NoDelay = True
                Dim s As NetworkStream = client.GetStream()
                Select Case kind
                    Case "wrapper" : RunWrapper(s, name)
                    Case "consereth" : RunConsereth(s, name)
                    Case "modem" : RunModem(s, name)
                    Case Else : RunLine(s, name)
                End Select
            End Using
        Catch ex As Exception
            Log(name, "error: " & ex.Message)
        End Try
        Log(name, "closed")
    End Sub

    ''' <summary>
    ''' Waits as a meter's line does before its answer (Config.Delay ms), then sends it.
    ''' </summary>
    Friend Sub Answer(ByVal s As IO.Stream, ByVal b As Byte())
        Thread.Sleep(Config.Delay)
        s.Write(b, 0, b.Length)
    End Sub

    Friend Sub Log(ByVal name As String, ByVal text As String)
        SyncLock logLock
            Console.WriteLine(Date.Now.ToString("HH:mm:ss.fff") & " [" & name & "] " & text)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Hex text of at most max bytes, e.g. "7E A0 07 ..".
    ''' </summary>
    Friend Function HexOf(ByVal b As IList(Of Byte), Optional ByVal max As Integer = 48) As String
        Dim sb As New Text.StringBuilder
        For i As Integer = 0 To Math.Min(b.Count, max) - 1
            sb.Append(b(i).ToString("X2")).Append(" "c)
        Next
        If b.Count > max Then sb.Append(".. (" & b.Count & " bytes)")
        Return sb.ToString.TrimEnd
    End Function

    Friend Function Hex(ByVal s As String) As Byte()
        s = s.Replace(" ", "").Replace("-", "")
        Dim b(s.Length \ 2 - 1) As Byte
        For i As Integer = 0 To b.Length - 1
            b(i) = Convert.ToByte(s.Substring(2 * i, 2), 16)
        Next
        Return b
    End Function

End Module
