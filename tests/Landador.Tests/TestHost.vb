Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions

''' <summary>
''' What the tests share: the application initialised once as My.MyApp does before it builds
''' the main window, and the meter stand-in (stubs/meter) started on free ports of 127.0.0.1.
''' </summary>
Public Module TestHost

	Private ReadOnly mLock As New Object
	Private mStarted As Boolean

	''' <summary>modMain.LandadorApplication after Init, as the program's start leaves it.</summary>
	Friend Function App() As Landador.LandadorApplication
		SyncLock mLock
			If Not mStarted Then
				Landador.modMain.LandadorApplication.Init(False, False)
				mStarted = True
			End If
		End SyncLock
		Return Landador.modMain.LandadorApplication
	End Function

	''' <summary>The MariaDB database of the tests (tests/setup-mariadb.sh: landador_test, user landador on 127.0.0.1).</summary>
	Public Const MariaDb As String = "Server=127.0.0.1;Port=3306;Database=landador_test;User ID=landador;Password=landador;SslMode=None"

	''' <summary>The main window on app, shown as the program's start shows it.</summary>
	Friend Function ShowMain(ByVal app As Landador.LandadorApplication) As Landador.Finestre.frmMain
		Dim form As New Landador.Finestre.frmMain(app)
		app.FormMain = form
		form.Show()
		Windows.Forms.Application.DoEvents()
		Return form
	End Function

	''' <summary>Waits (pumping the window's messages: the driver's timers run on it) until cond holds.</summary>
	Public Function WaitFor(ByVal cond As Func(Of Boolean), Optional ByVal ms As Integer = 15000) As Boolean
		Dim sw = Stopwatch.StartNew()
		While sw.ElapsedMilliseconds < ms
			If cond() Then Return True
			Windows.Forms.Application.DoEvents()
			Threading.Thread.Sleep(20)
		End While
		Return cond()
	End Function

	''' <summary>A port nobody listens on.</summary>
	Public Function FreePort() As Integer
		Dim l As New TcpListener(IPAddress.Loopback, 0)
		l.Start()
		Dim port = CType(l.LocalEndpoint, IPEndPoint).Port
		l.Stop()
		Return port
	End Function

End Module

''' <summary>The meter stand-in as a child process; its options as in stubs/meter/README.md.</summary>
Public NotInheritable Class MeterStandIn
	Implements IDisposable

	Private ReadOnly mProcess As Process
	Public ReadOnly Output As New Text.StringBuilder

	Public Sub New(ByVal ParamArray args As String())
		Dim exe = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory,
			"../../../../../stubs/meter/bin/Release/net48/MeterStandIn.exe"))
		Dim psi As New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args)) With {
			.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
		mProcess = Process.Start(psi)
		Dim ready As New Threading.ManualResetEventSlim
		Dim ports = args.Count(Function(a) a = "--wrapper" OrElse a = "--hdlc" OrElse a = "--consereth" OrElse a = "--iec" OrElse a = "--modem")
		Dim listening = 0
		AddHandler mProcess.OutputDataReceived, Sub(s, e)
													SyncLock Output
														Output.AppendLine(e.Data)
														If e.Data IsNot Nothing AndAlso e.Data.Contains("listening on") Then
															listening += 1
															If listening >= ports Then ready.Set()
														End If
													End SyncLock
												End Sub
		mProcess.BeginOutputReadLine()
		If Not ready.Wait(20000) Then Throw New TimeoutException("meter stand-in did not start: " & Output.ToString)
	End Sub

	''' <summary>What the stand-in has logged so far.</summary>
	Public Function Text() As String
		SyncLock Output
			Return Output.ToString
		End SyncLock
	End Function

	''' <summary>Stops the stand-in once the driver has closed its lines (at most 3 s), as a meter outlives the sessions.</summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		Dim sw = Stopwatch.StartNew()
		Do While sw.ElapsedMilliseconds < 3000
			Dim lines = Text()
			If Regex.Matches(lines, "\] connected").Count = Regex.Matches(lines, "\] closed").Count Then Exit Do
			Threading.Thread.Sleep(50)
		Loop
		Try
			If Not mProcess.HasExited Then mProcess.Kill()
		Catch ex As InvalidOperationException
		End Try
		mProcess.Dispose()
	End Sub

End Class
