Imports System.Globalization
Imports System.IO
Imports System.ServiceModel
Imports System.Threading
Imports Landador.Driver
Imports Landador.Extensions
Imports Landador.Licensing
Imports Landador.McLog

''' <summary>
''' Base of LandadorApplication: the project, settings, logger and licence, the start and stop of
''' the driver, the service and its control channel, and the tag table that OPC clients would read.
''' OPC clients are COM hosts that can't be had here: the tag table itself stands in for them.
''' </summary>
Friend MustInherit Class LandadorApplicationOpc

	Private Class Tag
		Public Value As Object
		Public Quality As Quality
		Public Timestamp As Date
	End Class

	Private Shared ReadOnly msTags As New Dictionary(Of IVariable, Tag)

	Protected mProgetto As Project
	Private mDriverAvviato As Boolean
	Private mModificato As Boolean
	Private mFormMain As Finestre.frmMain
	Private mLanguage As Languages = Languages.English
	Private mApplicationIsStarted As Boolean
	Private mServiceHost As ServiceHost

	Public Property Logger As Log
	Public Property ServiceLogger As Log
	Public Property Setting As Settings
	Public Property ServiceSetting As ServiceSettings
	Public Property Config As Risorse.Configuration
	Public Property License As License
	Public Property HTMLHelp As HTMLHelp
	Public Property HelpPrefix As String = String.Empty
	Public Property Chiusura As Boolean
	Public Property VariableProjectName As VarInternal
	''' <summary>Address of the control channel: the setting ServiceChannelAddress of the program's .config file.</summary>
	Public Property ServiceChannelAddress As String = System.Configuration.ConfigurationManager.AppSettings("ServiceChannelAddress")

#Region " Tags "

	Public Shared Sub AddTag(ByVal item As IVariable, ByVal quality As Quality)
		SyncLock msTags
			msTags(item) = New Tag With {.Value = item.Value, .Quality = quality, .Timestamp = Now}
		End SyncLock
	End Sub

	Public Shared Sub RemoveTag(ByVal item As IVariable, ByVal quality As Quality)
		SyncLock msTags
			msTags.Remove(item)
		End SyncLock
	End Sub

	Public Shared Sub UpdateTag(ByVal item As IVariable, ByVal quality As Quality)
		UpdateTagWithTimestamp(item, quality, Now)
	End Sub

	Public Shared Sub UpdateTagWithTimestamp(ByVal item As IVariable, ByVal quality As Quality, ByVal timestamp As Date)
		SyncLock msTags
			If msTags.ContainsKey(item) Then
				msTags(item) = New Tag With {.Value = item.Value, .Quality = quality, .Timestamp = timestamp}
			End If
		End SyncLock
	End Sub

	''' <summary>The quality a tag holds, or Nothing when it is not in the table.</summary>
	Public Shared Function GetTagQuality(ByVal item As IVariable) As Quality?
		SyncLock msTags
			If msTags.ContainsKey(item) Then Return msTags(item).Quality
		End SyncLock
		Return Nothing
	End Function

	Public Sub InitTags()
		If VariableProjectName IsNot Nothing Then RemoveTag(VariableProjectName, Quality.Good)
		VariableProjectName = New VarInternal("ProjectName", String.Empty, False, If(mProgetto?.File, String.Empty), Nothing)
		AddTag(VariableProjectName, Quality.Good)
	End Sub

	Public Sub UpdateVariableTags()
		If VariableProjectName IsNot Nothing Then UpdateTag(VariableProjectName, Quality.Good)
	End Sub

#End Region

#Region " Properties "

	Public Property Progetto As Project
		Get
			Return mProgetto
		End Get
		Set(ByVal value As Project)
			mProgetto = value
		End Set
	End Property

	Public Property DriverAvviato As Boolean
		Get
			Return mDriverAvviato
		End Get
		Set(ByVal value As Boolean)
			mDriverAvviato = value
		End Set
	End Property

	Public Property Modificato As Boolean
		Get
			Return mModificato
		End Get
		Set(ByVal value As Boolean)
			mModificato = value
			mFormMain?.SetText()
		End Set
	End Property

	Public Property FormMain As Finestre.frmMain
		Get
			Return mFormMain
		End Get
		Set(ByVal value As Finestre.frmMain)
			mFormMain = value
			If value IsNot Nothing Then Logger.LogControl = value.LogControl
		End Set
	End Property

	Public Property Language As Languages
		Get
			Return mLanguage
		End Get
		Set(ByVal value As Languages)
			mLanguage = value
			If Setting IsNot Nothing Then Setting.Language = value
			setLanguage()
		End Set
	End Property

	''' <summary>Folder of the settings files: the user's application data folder.</summary>
	Private Shared ReadOnly Property SettingsFolder As String
		Get
			Dim folder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "Landador")
			Directory.CreateDirectory(folder)
			Return folder
		End Get
	End Property

	Public ReadOnly Property FileImpostazioni As String
		Get
			Return Path.Combine(SettingsFolder, "Settings.xml")
		End Get
	End Property

	Private ReadOnly Property FileImpostazioniServizio As String
		Get
			Return Path.Combine(SettingsFolder, "ServiceSettings.xml")
		End Get
	End Property

	Public Property ApplicationIsStarted As Boolean
		Get
			Return mApplicationIsStarted
		End Get
		Set(ByVal value As Boolean)
			If value = mApplicationIsStarted Then Return
			If value Then
				startApplication()
			Else
				stopApplication()
			End If
			mApplicationIsStarted = value
			For Each sc In Communication.ServiceChannel.ServiceChannels.ToArray
				Try
					sc.Callback?.ApplicationStatusChange(value, Logger?.Impostazioni)
				Catch ex As Exception
					ServiceLogger?.WriteException(ex.Message, True)
				End Try
			Next
		End Set
	End Property

#End Region

#Region " Overridables "

	Public MustOverride Function PuntiApp() As Integer

	Public MustOverride Function GetDataType(ByVal obj As Object) As ProtocolDataType

	''' <summary>
	''' Creates the logger, the constant tables, the settings restored from their file, the licence,
	''' the help, a first empty project and the UI culture.
	''' </summary>
	Friend Overridable Sub Init(ByVal isSoftwareLicense As Boolean, ByVal isHardwareLicense As Boolean)
		Logger = New Log()
		Config = New Risorse.Configuration()
		Config.Load()
		Setting = Settings.RestoreOrEmpty(FileImpostazioni)
		If Setting.SettingsLog Is Nothing Then Setting.SettingsLog = New ImpostazioniLog()
		Logger.Impostazioni = Setting.SettingsLog
		License = New License(Logger)
		HTMLHelp = New HTMLHelp()
		Dim updateAddress = System.Configuration.ConfigurationManager.AppSettings("UpdateAddress")
		If Not String.IsNullOrEmpty(updateAddress) Then Update.CheckUpdate.UpdateAddress = updateAddress
		mProgetto = New Project()
		Language = Setting.Language
	End Sub

	''' <summary>
	''' Runs the program as the service: the project named in the service settings is loaded and
	''' ServiceBase.Run blocks until the service stops.
	''' </summary>
	Friend Sub InitService(ByVal isSoftwareLicense As Boolean, ByVal isHardwareLicense As Boolean)
		ServiceSetting = ServiceSettings.RestoreOrEmpty(FileImpostazioniServizio)
		If ServiceSetting.SettingsServiceLog Is Nothing Then ServiceSetting.SettingsServiceLog = New ImpostazioniLog()
		ServiceLogger = New Log()
		ServiceLogger.Impostazioni = ServiceSetting.SettingsServiceLog
		Config = New Risorse.Configuration()
		Config.Load()
		Setting = Settings.RestoreOrEmpty(FileImpostazioni)
		Logger = New Log() With {.Impostazioni = Setting.SettingsLog}
		License = New License(Logger)
		HTMLHelp = New HTMLHelp()
		mLanguage = ServiceSetting.Language
		setLanguage()
		LeggiFileConfigurazione()
		ServiceProcess.ServiceBase.Run(New LandadorService(DirectCast(Me, LandadorApplication)))
	End Sub

	''' <summary>Loads the project file named in the service settings, or an empty project.</summary>
	Public Sub LeggiFileConfigurazione()
		mProgetto?.Dispose()
		Dim file = ServiceSetting.ProjectFile
		If file.IsNotEmptyOrWhiteSpace AndAlso IO.File.Exists(file) Then
			Try
				mProgetto = Project.Restore(file)
				Logger.WriteInfo(Risorse.TestiCommon.strFileAperto.FormatWith(file), True)
			Catch ex As Exception
				Logger.WriteException(ex.Message, True)
				mProgetto = New Project()
			End Try
		Else
			mProgetto = New Project()
		End If
		InitTags()
	End Sub

	''' <summary>What the main window's Start does, for the service and the control channel.</summary>
	Protected Overridable Sub startApplication()
		DriverAvviato = True
		License.LicenseControl(True)
		Logger.WriteInfo(Risorse.TestiCommon.strOPCServer2 & Configurazione.App.VersioneConRevisione, True)
		For Each c As Connessione In mProgetto.Connessioni
			c.TaskConn = Connessione.TaskType.Polling
		Next
		Try
			mProgetto.ConnectAll()
		Catch ex As Exception
			Logger.WriteError(ex.Message, True)
		End Try
	End Sub

	''' <summary>What the main window's Stop does.</summary>
	Protected Overridable Sub stopApplication()
		Logger.WriteInfo(Risorse.TestiCommon.StopComunicazione, True)
		License.LicenseControl(False)
		DriverAvviato = False
		mProgetto.DisconnectAll()
		Logger.WriteInfo(Risorse.TestiCommon.strOPCServer4, True)
	End Sub

	''' <summary>Sets the UI culture of the language: Italian, or English for the other values.</summary>
	Protected Overridable Sub setLanguage()
		Dim ci = New CultureInfo(If(mLanguage = Languages.Italiano, "it-IT", "en"))
		Thread.CurrentThread.CurrentUICulture = ci
		CultureInfo.DefaultThreadCurrentUICulture = ci
		Risorse.TestiApp.Culture = ci
		Global.Landador.Language.SetUtilityLanguage(ci)
	End Sub

#End Region

#Region " Settings, licence, service channel "

	Public Sub SaveApplicationSetting()
		If Setting Is Nothing Then Return
		If Logger IsNot Nothing Then Setting.SettingsLog = Logger.Impostazioni
		Setting.Save(FileImpostazioni)
	End Sub

	Public Sub SaveServiceSetting()
		If ServiceSetting Is Nothing Then Return
		If ServiceLogger IsNot Nothing Then ServiceSetting.SettingsServiceLog = ServiceLogger.Impostazioni
		ServiceSetting.Save(FileImpostazioniServizio)
	End Sub

	''' <summary>The licence terms shipped beside the program.</summary>
	Public Function GetLicenseTermsFile() As String
		Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "License.txt")
	End Function

	''' <summary>
	''' Hosts the control channel (WCF duplex over NetTcpBinding, no security) at ServiceChannelAddress,
	''' on this machine by default.
	''' </summary>
	Public Sub StartServiceChannel()
		If mServiceHost IsNot Nothing Then Return
		Dim address = ServiceChannelAddress
		If String.IsNullOrEmpty(address) Then address = "net.tcp://127.0.0.1:8523/Dlms2Modbus"
		Try
			Dim host = New ServiceHost(GetType(Communication.ServiceChannel))
			host.AddServiceEndpoint(GetType(Communication.IServiceChannel), New NetTcpBinding(SecurityMode.None), address)
			host.Open()
			mServiceHost = host
			ServiceLogger?.WriteInfo("Service channel: " & address, True)
		Catch ex As Exception
			ServiceLogger?.WriteException(ex.Message, True)
		End Try
	End Sub

	''' <summary>Closes the channel once no client is connected; False while one still is.</summary>
	Public Function StopServiceChannel() As Boolean
		If mServiceHost Is Nothing Then Return True
		If Communication.ServiceChannel.ServiceChannels.Count > 0 Then Return False
		Try
			mServiceHost.Close()
		Catch ex As Exception
			mServiceHost.Abort()
		End Try
		mServiceHost = Nothing
		Return True
	End Function

#End Region

End Class
