' Carries the data sets of one readout to event handlers. The constructor replaces the initial
' empty list with the caller's list.
Namespace Driver.IEC
Friend Class ReadoutEventArgs
    Inherits System.EventArgs

    Protected mDataSets As New List(Of DlmsDataSet)

    Public Sub New(ByVal dataSets As List(Of DlmsDataSet))
        MyBase.New()
        mDataSets = dataSets
    End Sub

    Public ReadOnly Property DataSets() As List(Of DlmsDataSet)
        Get
            Return mDataSets
        End Get
    End Property

End Class
End Namespace
