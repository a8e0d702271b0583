Imports System.ServiceModel
Imports Landador.Extensions
Imports Landador.McLog
Namespace Communication
''' <summary>
''' InstanceContextMode.PerSession gives each client session its own instance, so mCallback and
''' mContextChannel belong to one session, while the shared msServiceChannels list is the only state
''' common to all sessions.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.PerSession)> _
Public Class ServiceChannel
    Implements Landador.Communication.IServiceChannel

    Private ReadOnly Property LandadorApplication As LandadorApplication
        Get
            Return modMain.LandadorApplication
        End Get
    End Property
    ''' <summary>
    ''' This is the application's own logger, which RefreshApplication and SetAppSettings use; it is
    ''' separate from LandadorApplication.ServiceLogger, which this class uses to trace its own
    ''' calls.
    ''' </summary>
    Private ReadOnly Property Logger() As Log
        Get
            Return modMain.LandadorApplication.Logger
        End Get
    End Property
    ''' <summary>
    ''' Set only by Connect and cleared by privateDisconnect; SetSettings, GetSettings and
    ''' RefreshApplication call through it directly, so a session must call Connect before any of
    ''' them.
    ''' </summary>
    Private mCallback As IServiceChannelCallback = Nothing
    ''' <summary>
    ''' Canale di comunicazione che lega
    ''' a Service Channel al Service Channel Callback
    ''' </summary>
    Private WithEvents mContextChannel As IContextChannel
    ''' <summary>
    ''' LandadorService.OnStop polls Count on this list to wait for connected sessions to go away
    ''' before it retries stopping the channel.
    ''' </summary>
    Private Shared ReadOnly msServiceChannels As New List(Of ServiceChannel)()
    Public Shared ReadOnly Property ServiceChannels() As List(Of ServiceChannel)
        Get
            Return msServiceChannels
        End Get
    End Property
    Public ReadOnly Property Callback As IServiceChannelCallback
        Get
            Return mCallback
        End Get
    End Property
    Public ReadOnly Property ContextChannel As IContextChannel
        Get
            Return mContextChannel
        End Get
    End Property
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Captures the callback and the channel from the current OperationContext, so it works only
    ''' while it is serving a WCF call; the instance then registers itself in the shared list.
    ''' </summary>
    Public Sub Connect() Implements IServiceChannel.Connect
        LandadorApplication.ServiceLogger.WriteInfo(Risorse.TestiCommon.ConnectInit, True)
        mCallback = OperationContext.Current.GetCallbackChannel(Of IServiceChannelCallback)()
        ' Canale Legato al Callback
        mContextChannel = OperationContext.Current.Channel
        msServiceChannels.Add(Me)
        LandadorApplication.ServiceLogger.WriteInfo(Risorse.TestiCommon.ConnectEnd.FormatWith(mContextChannel.SessionId), True)
    End Sub
    Public Sub Disconnect() Implements IServiceChannel.Disconnect
        privateDisconnect()
    End Sub
    ''' <summary>
    ''' ProjectFile is taken only while the application is stopped, and then the configuration and
    ''' variable tags are reloaded, so a running project is never swapped; Language and the start
    ''' flags are applied either way.
    ''' </summary>
    Public Sub SetSettings(ByVal serviceSetting As ServiceSettings) Implements IServiceChannel.SetSettings
        LandadorApplication.ServiceLogger.WriteInfo(Risorse.TestiCommon.SetSettings.FormatWith(mContextChannel.SessionId), True)
        With serviceSetting
            LandadorApplication.ServiceLogger.Impostazioni = .SettingsServiceLog
            LandadorApplication.ServiceSetting.StartAppOnStart = .StartAppOnStart
            LandadorApplication.ServiceSetting.StartChannelOnStart = .StartChannelOnStart
            LandadorApplication.ServiceSetting.ExitWithNoClient = .ExitWithNoClient
            If Not LandadorApplication.ApplicationIsStarted Then
                LandadorApplication.ServiceSetting.ProjectFile = .ProjectFile
                LandadorApplication.LeggiFileConfigurazione()
                LandadorApplication.UpdateVariableTags()
            End If
            LandadorApplication.ServiceSetting.Language = .Language
        End With
        ' Saves the settings, then sends the resulting settings back on this session's callback
        ' only; other sessions are not notified.
        LandadorApplication.SaveServiceSetting()
        'Risveglia il mittente 
        ' e fa un refresh del client
        mCallback.SendSettings(LandadorApplication.ServiceSetting)
    End Sub
    Public Sub GetSettings() Implements IServiceChannel.GetSettings
        'Risveglia il mittente 
        ' e fa un refresh del client
        mCallback.SendSettings(LandadorApplication.ServiceSetting)
    End Sub
    ''' <summary>
    ''' StartApplication and StopApplication do nothing when the flag is already in the requested
    ''' state, so repeated calls neither log nor change anything.
    ''' </summary>
    Public Sub StartApplication() Implements IServiceChannel.StartApplication
        With LandadorApplication
            If .ApplicationIsStarted Then
                Return
            End If
            .ServiceLogger.WriteInfo(Risorse.TestiCommon.StartApplication.FormatWith(mContextChannel.SessionId), True)
            .ApplicationIsStarted = True
        End With
    End Sub
    Public Sub StopApplication() Implements IServiceChannel.StopApplication
        With LandadorApplication
            If Not .ApplicationIsStarted Then
                Return
            End If
            .ServiceLogger.WriteInfo(Risorse.TestiCommon.StopApplication.FormatWith(mContextChannel.SessionId), True)
            .ApplicationIsStarted = False
        End With
    End Sub
    ''' <summary>
    ''' Reports the running flag together with the application logger's settings, sending Nothing
    ''' for the settings when there is no Logger.
    ''' </summary>
    Public Sub RefreshApplication() Implements IServiceChannel.RefreshApplication
        Dim impLog As ImpostazioniLog = Nothing
        If Logger IsNot Nothing Then
            impLog = Logger.Impostazioni
        End If
        mCallback.ApplicationStatusChange(LandadorApplication.ApplicationIsStarted, impLog)
    End Sub
    ''' <summary>
    ''' Replaces the settings of the application logger, not the service logger, and then persists
    ''' them through SaveApplicationSetting.
    ''' </summary>
    Public Sub SetAppSettings(ByVal impLog As McLog.ImpostazioniLog) Implements IServiceChannel.SetAppSettings
        LandadorApplication.ServiceLogger.WriteInfo(Risorse.TestiCommon.SetAppSettings.FormatWith(mContextChannel.SessionId), True)
        Logger.Impostazioni = impLog
        LandadorApplication.SaveApplicationSetting()
    End Sub
    ''' <summary>
    ''' The session id is logged first because mContextChannel becomes Nothing on the next step;
    ''' clearing it also unhooks the channel events, so after an explicit Disconnect the later
    ''' Closed event does not run this method a second time.
    ''' </summary>
    Private Sub privateDisconnect()
        LandadorApplication.ServiceLogger.WriteInfo(Risorse.TestiCommon.Disconnect.FormatWith(mContextChannel.SessionId), True)
        mContextChannel = Nothing
        msServiceChannels.Remove(Me)
        mCallback = Nothing

    End Sub
    ''' <summary>
    ''' Closed is the only channel event that removes the session; Faulted and the other events only
    ''' write a trace.
    ''' </summary>
    Private Sub mContextChannel_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContextChannel.Closed
        LandadorApplication.ServiceLogger.WriteTrace("Context Channel Closed.", True)
        privateDisconnect()
    End Sub
    Private Sub mContextChannel_Faulted(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContextChannel.Faulted
        LandadorApplication.ServiceLogger.WriteTrace("Context Channel Faulted.", True)
    End Sub
    Private Sub mContextChannel_Opening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContextChannel.Opening
        LandadorApplication.ServiceLogger.WriteTrace("Context Channel Opening.", True)
    End Sub
    Private Sub mContextChannel_Closing(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContextChannel.Closing
        LandadorApplication.ServiceLogger.WriteTrace("Context Channel Closing.", True)
    End Sub
    Private Sub mContextChannel_Opened(ByVal sender As Object, ByVal e As System.EventArgs) Handles mContextChannel.Opened
        LandadorApplication.ServiceLogger.WriteTrace("Context Channel Opened.", True)
    End Sub
End Class
End Namespace
