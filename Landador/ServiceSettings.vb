Imports Landador.Configurazione
Imports Landador.McLog
''' <summary>
''' Service options persisted through UserSettingsBase; ServiceChannel.SetSettings copies them into
''' the application, and LandadorService reads both start flags at startup.
''' </summary>
Public Class ServiceSettings
    Inherits UserSettingsBase
    Public Property StartChannelOnStart As Boolean = True
    Public Property StartAppOnStart As Boolean = True


    Public Property SettingsServiceLog As ImpostazioniLog
    Public Property ProjectFile As String = String.Empty
    Public Property ExitWithNoClient As Boolean = False
    Public Sub New()
    End Sub
    Public Sub New(file As String)
        MyBase.New(file)
    End Sub
    ''' <summary>
    ''' The Restore methods are Shadows so that callers get a typed ServiceSettings from the generic
    ''' base restore.
    ''' </summary>
    Public Shared Shadows Function Restore(file As String) As ServiceSettings
        Return UserSettingsBase.Restore(Of ServiceSettings)(file)
    End Function
    Public Shared Shadows Function Restore() As ServiceSettings
        Return UserSettingsBase.Restore(Of ServiceSettings)()
    End Function
    ''' <summary>
    ''' A missing file, or any exception while restoring, yields fresh default settings bound to the
    ''' same path; the exception is discarded.
    ''' </summary>
    Public Shared Shadows Function RestoreOrEmpty(file As String) As ServiceSettings
        If IO.File.Exists(file) Then
            Try
                Return Restore(file)
            Catch exx As Exception

            End Try
        End If
        Return New ServiceSettings(file)
    End Function
    Public Property Language As Languages = Languages.ENGLISH
End Class
