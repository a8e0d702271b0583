Imports System.IO
Imports System.ServiceModel
Imports IServiceChannel = Landador.Communication.IServiceChannel
Imports Landador.Communication
Imports Landador.Driver
Imports Landador.Driver.Cosem
Imports Landador.McLog

''' <summary>
''' The service as mono-service runs it (InitService, then LandadorService's OnStart and OnStop),
''' driven in-process; a WCF client on its control channel.
''' </summary>
<Collection("App")>
Public Class ServiceTests

	''' <summary>LandadorService with its Protected start and stop reachable, as ServiceBase calls them.</summary>
	Private Class Service
		Inherits LandadorService
		''' <summary>
		''' The LandadorApplication is passed straight to the base service.
		''' </summary>
		Public Sub New(ByVal app As LandadorApplication)
			MyBase.New(app)
		End Sub
		Public Sub Start()
			' The arguments are empty, as they are when the service starts without parameters.
			OnStart(New String() {})
		End Sub
		Public Sub [Stop]()
			OnStop()
		End Sub
	End Class

	''' <summary>The client's side of the duplex contract: what the service sends back.</summary>
	<CallbackBehavior(UseSynchronizationContext:=False, ConcurrencyMode:=ConcurrencyMode.Multiple)>
	Public Class Client
		Implements IServiceChannelCallback
		''' <summary>
		''' BlockingCollections let the test thread wait, with TryTake and a timeout, for callbacks
		''' that arrive on WCF threads. Without a synchronization context, those callbacks do not
		''' need the test thread to be free.
		''' </summary>
		Public ReadOnly Settings As New Concurrent.BlockingCollection(Of ServiceSettings)
		Public ReadOnly Status As New Concurrent.BlockingCollection(Of Boolean)
		''' <summary>
		''' Callbacks that the test does not check do nothing.
		''' </summary>
		Public Sub ShutdownRequest() Implements IServiceChannelCallback.ShutdownRequest
		End Sub
		Public Sub ApplicationStatusChange(ByVal isStarted As Boolean, ByVal impLog As ImpostazioniLog) Implements IServiceChannelCallback.ApplicationStatusChange
			Status.Add(isStarted)
		End Sub
		Public Sub SendSettings(ByVal serviceSetting As ServiceSettings) Implements IServiceChannelCallback.SendSettings
			Settings.Add(serviceSetting)
		End Sub
		Public Sub SendLog(ByVal str As String, ByVal tipo As TipoLog) Implements IServiceChannelCallback.SendLog
		End Sub
	End Class

	''' <summary>
	''' Polls every 50 ms for up to 15 s, then checks once more, so a condition met right at the
	''' deadline still passes.
	''' </summary>
	Private Shared Function WaitFor(ByVal cond As Func(Of Boolean)) As Boolean
		Dim sw = Stopwatch.StartNew()
		While sw.ElapsedMilliseconds < 15000
			If cond() Then Return True
			Threading.Thread.Sleep(50)
		End While
		Return cond()
	End Function

	Private Shared Function Open(ByVal client As Client, ByVal address As String) As IServiceChannel
		' Through the InstanceContext, the service's callbacks on this channel reach the given
		' Client object.
		Dim factory As New DuplexChannelFactory(Of IServiceChannel)(New InstanceContext(client), New NetTcpBinding(SecurityMode.None), New EndpointAddress(address))
		Dim channel = factory.CreateChannel()
		' Connect is the first call on a new channel; the later Disconnect is expected to empty
		' ServiceChannel.ServiceChannels.
		channel.Connect()
		Return channel
	End Function

	''' <summary>
	''' The project named in the service settings is polled; a client gets and sets the settings,
	''' stops and starts the application; OnStop closes the channel and saves the settings.
	''' </summary>
	<Fact>
	Public Sub ServiceRunsItsProjectAndAnswersTheChannel()
		Dim app = TestHost.App()
		Dim settingsFile = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Landador", "ServiceSettings.xml")
		' The current service and application settings are kept here and written back in Finally,
		' because the test overwrites both files.
		Dim kept = If(File.Exists(settingsFile), File.ReadAllText(settingsFile), Nothing)
		Dim keptApp = If(File.Exists(app.FileImpostazioni), File.ReadAllText(app.FileImpostazioni), Nothing)
		' GetTempFileName creates an empty file, which proj.Save then overwrites.
		Dim projectFile = Path.GetTempFileName()
		Dim port = TestHost.FreePort()
		Dim channelPort = TestHost.FreePort()
		Dim address = "net.tcp://127.0.0.1:" & channelPort & "/Dlms2Modbus"
		Using meter As New MeterStandIn("--wrapper", port.ToString)
			Try
				Dim proj As New Project()
				Dim conn As New Connessione With {.Name = "C1", .TipoConnessione = TipiConnessione.WrapperTCP, .HostRemoto = "127.0.0.1", .PortaRemota = port}
				proj.Connessioni.Add(conn)
				Dim disp As New Dispositivo With {.Name = "M1", .Attivo = True, .ProtocolType = ProtocolType.DLMS, .StartWithIEC = False,
					.HdlcClientAddress = 16, .HdlcLogicalAddress = 1, .Referencing = ReferencingType.LN, .Timeout = 2000}
				conn.Dispositivi.Add(disp)
				Dim v As New Variabile With {.Name = "Voltage", .Attivo = True, .TipoDati = ProtocolDataType.TypeUnsigned16}
				' The logical name is given as six bytes in twelve hex digits.
				v.Element.LogicalName.ValueString = "0100200700FF"
				v.Element.ClassID = 3
				v.Element.AttributeID = 2
				disp.Variabili.Add(v)
				proj.Save(projectFile)
				' The settings name the project file; the assertion after InitService confirms
				' that the project was loaded from it.
				Call New ServiceSettings With {.ProjectFile = projectFile}.Save(settingsFile)

				app.ServiceChannelAddress = address
				app.InitService(True, True)
				Assert.Equal("C1", app.Progetto.Connessioni(0).Name)
				Dim svc As New Service(app)
				svc.Start()
				Assert.True(WaitFor(Function() app.ApplicationIsStarted), "not started")
				Assert.True(WaitFor(Function() meter.Output.ToString.Contains("AARQ")), "no poll: " & meter.Output.ToString)

				Dim client As New Client
				Dim channel As IServiceChannel = Nothing
				' Opening is retried until the service's listener accepts; failed attempts are
				' swallowed and count as false.
				Assert.True(WaitFor(Function()
										Try
											channel = Open(client, address)
											Return True
										Catch ex As Exception
											Return False
										End Try
									End Function), "no channel")
				channel.GetSettings()
				Dim got As ServiceSettings = Nothing
				' GetSettings answers through the SendSettings callback rather than a return
				' value, so the reply is taken from the collection.
				Assert.True(client.Settings.TryTake(got, 10000), "no SendSettings")
				Assert.Equal(projectFile, got.ProjectFile)
				got.StartAppOnStart = False
				got.SettingsServiceLog.Dati = True
				channel.SetSettings(got)
				' SetSettings is answered with another SendSettings, whose contents should reflect
				' the change.
				Assert.True(client.Settings.TryTake(got, 10000), "no SendSettings after SetSettings")
				Assert.False(got.StartAppOnStart)
				channel.SetAppSettings(New ImpostazioniLog With {.Avvisi = False})
				Assert.True(WaitFor(Function() Not app.Logger.Impostazioni.Avvisi), "no SetAppSettings")

				Dim status As Boolean
				channel.StopApplication()
				' Stopping is reported through ApplicationStatusChange with False; starting sends
				' True.
				Assert.True(client.Status.TryTake(status, 10000) AndAlso Not status, "no stop")
				Assert.False(app.DriverAvviato)
				channel.StartApplication()
				Assert.True(client.Status.TryTake(status, 10000) AndAlso status, "no start")
				Assert.True(app.DriverAvviato)

				channel.Disconnect()
				Assert.True(WaitFor(Function() ServiceChannel.ServiceChannels.Count = 0), "no Disconnect")
				' Abort drops the client proxy without a closing handshake, since the service side
				' has already disconnected it.
				CType(channel, IClientChannel).Abort()
				svc.Stop()
				Assert.False(app.ApplicationIsStarted)
				' The channel's port is free again.
				Dim listener As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, channelPort)
				' Start throws if the port is still bound, so this passes only after OnStop has
				' released the channel's port.
				listener.Start()
				listener.Stop()
				' The values set through the channel must also appear in the file that OnStop
				' saved.
				Dim saved = ServiceSettings.Restore(settingsFile)
				Assert.False(saved.StartAppOnStart)
				Assert.True(saved.SettingsServiceLog.Dati)
			Finally
				' Resetting the flag, the channel and the project leaves a fresh state for the
				' next test in the App collection.
				app.ApplicationIsStarted = False
				app.StopServiceChannel()
				app.Progetto = New Project()
				File.Delete(projectFile)
				' The settings file is either rewritten with its old contents or deleted if it did
				' not exist before.
				If kept Is Nothing Then File.Delete(settingsFile) Else File.WriteAllText(settingsFile, kept)
				If keptApp Is Nothing Then File.Delete(app.FileImpostazioni) Else File.WriteAllText(app.FileImpostazioni, keptApp)
			End Try
		End Using
	End Sub

End Class
