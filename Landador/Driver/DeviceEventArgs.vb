' Passes a Dispositivo and a Connessione.TaskType to event handlers. Both are set once in the
' constructor and exposed read-only.
Namespace Driver
Public Class DeviceEventArgs
    Inherits EventArgs

    Protected mDevice As Dispositivo
    Protected mTask As Connessione.TaskType

    Public Sub New(ByVal device As Dispositivo, ByVal task As Connessione.TaskType)
        MyBase.New()
        mDevice = device
        mTask = task
    End Sub

    Public ReadOnly Property Device() As Dispositivo
        Get
            Return mDevice
        End Get
    End Property

    Public ReadOnly Property Task() As Connessione.TaskType
        Get
            Return mTask
        End Get
    End Property

End Class
End Namespace
