Imports Landador.Extensions
Friend Class LandadorService
    Inherits ServiceProcess.ServiceBase
    Private ReadOnly mLandadorApplication As LandadorApplication
    ''' <summary>
    ''' The startup work runs on its own thread so that OnStart returns to the service control
    ''' manager right away.
    ''' </summary>
    Protected Overrides Sub OnStart(ByVal args() As String)
        Dim th As New Threading.Thread(AddressOf OnBackgroundStart)
        th.Start(Nothing)
    End Sub

    ''' <summary>
    ''' Stops the application and disposes the project first, then tries to stop the channel; if
    ''' that fails, it sleeps 50 ms and makes up to 20 attempts 120 ms apart (about 2.4 s) before
    ''' saving the settings anyway.
    ''' </summary>
    Protected Overrides Sub OnStop()
        mLandadorApplication.ApplicationIsStarted = False
        With mLandadorApplication
            .Progetto.Dispose()
            If Not .StopServiceChannel() Then
                Threading.Thread.Sleep(50)
                For i = 1 To 20
                    ' Count is tested first, so StopServiceChannel is retried only once no client
                    ' sessions remain; each failed round logs the attempt number.
                    If Communication.ServiceChannel.ServiceChannels.Count = 0 AndAlso .StopServiceChannel() Then
                        Exit For
                    End If
                    .ServiceLogger.WriteInfo(Risorse.TestiCommon.WaitingAppClosed2.FormatWith(i), True)
                    Threading.Thread.Sleep(120)
                Next i
            End If
            .SaveServiceSetting()

            If .ServiceLogger IsNot Nothing Then
                With .ServiceLogger
                    .WriteInfo(Risorse.TestiCommon.ServiceStopped.FormatWith(Me.ServiceName), True)
                    .Flush()
                    .Dispose()
                End With
            End If
        End With

    End Sub
    Protected Overrides Sub OnContinue()
        MyBase.OnContinue()
    End Sub
    ''' <summary>
    ''' Invocato in caso di spegnimento del sistema
    ''' </summary>
    Protected Overrides Sub OnShutdown()
        ' On system shutdown only the service logger is written and disposed; the channel stop and
        ' the settings save done in OnStop do not run here.
        MyBase.OnShutdown()
        With mLandadorApplication.ServiceLogger
            .WriteInfo(Risorse.TestiCommon.ServiceStopped2.FormatWith(Me.ServiceName), True)
            .Dispose()
        End With
    End Sub
    Public Sub New(ma As LandadorApplication)
        AutoLog = False ' Si gestisce il log da sé
        CanShutdown = True
        ' Must match the ServiceName set in ProjectInstaller below, or the installed service and
        ' this class would not refer to the same service.
        ServiceName = "Dlms2ModbusService"
        mLandadorApplication = ma
    End Sub
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    ''' <summary>
    ''' startService contains no Await, so it runs synchronously on the background thread started by
    ''' OnStart.
    ''' </summary>
    Protected Async Sub OnBackgroundStart(state As Object)
        Await startService()
    End Sub
    ''' <summary>
    ''' The channel is started before the application is flagged as started, each only when its
    ''' ServiceSettings flag is set.
    ''' </summary>
    Private Async Function startService() As Task
        mLandadorApplication.ServiceLogger.WriteInfo(Risorse.TestiCommon.ServiceStarted.FormatWith(Me.ServiceName), True)
        With mLandadorApplication
            If .ServiceSetting.StartChannelOnStart Then

                .StartServiceChannel()
            End If
            If .ServiceSetting.StartAppOnStart Then
                .ApplicationIsStarted = True
            End If
        End With
    End Function

End Class
''' <summary>
''' RunInstaller(True) lets the installation tool find this class; it registers the service to run
''' as LocalSystem with automatic start.
''' </summary>
<System.ComponentModel.RunInstaller(True)> _
Public Class ProjectInstaller
    Inherits System.Configuration.Install.Installer

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
    Friend WithEvents TestServiceProcessInstaller As System.ServiceProcess.ServiceProcessInstaller
    Friend WithEvents TestServiceInstaller As System.ServiceProcess.ServiceInstaller

    Public Sub New()
        MyBase.New()

        TestServiceProcessInstaller = New System.ServiceProcess.ServiceProcessInstaller()
        TestServiceInstaller = New ServiceProcess.ServiceInstaller()

        With TestServiceProcessInstaller

            ' Use These Settings To Run as Adminstrator...
            .Account = ServiceProcess.ServiceAccount.LocalSystem

            ' If you're going to run the service As another user use these settings...
            .Password = Nothing
            ' Username and Password are used only when Account is ServiceAccount.User; with
            ' LocalSystem they stay Nothing.
            .Username = Nothing

        End With


        With TestServiceInstaller
            .Description = "Landador Dlms to Modbus Service"
            .DisplayName = .Description
            .ServiceName = "Dlms2ModbusService"
            .StartType = ServiceProcess.ServiceStartMode.Automatic
        End With

        ' Add everything to our Collection...
        Installers.AddRange(New System.Configuration.Install.Installer() _
          {TestServiceProcessInstaller, TestServiceInstaller})

    End Sub
End Class
