' Settings for one profile download: whether it runs, the profile's logical name, and a start date
' or an entry count. DownloadFrom supplies a default start date when unset, and ToString
' summarises the enabled flag, name and date.
Imports Landador.Extensions

Namespace Driver
Public Class DownloadProfile

#Region " Private Members "

    Private mEnabled As Boolean
    Private mLogicalName As New Cosem.OctetString
    Private mDownloadFrom As Date
    Private mDownloadByEntry As Boolean
    ''' <summary>
    ''' Defaults to one entry when downloading by entry count.
    ''' </summary>
    Private mNumberOfEntry As Integer = 1

#End Region

#Region " Public Properties "

    Public Property Enabled() As Boolean
        Get
            Return mEnabled
        End Get
        Set(ByVal value As Boolean)
            mEnabled = value
        End Set
    End Property

    Public Property LogicalName() As Cosem.OctetString
        Get
            Return mLogicalName
        End Get
        Set(ByVal value As Cosem.OctetString)
            mLogicalName = value
        End Set
    End Property

    Public Property DownloadFrom() As Date
        Get
            ' A date before Anno2000, including an unset Date, is replaced on read with the start
            ' of the previous month. The result is stored, so later reads stay stable.
            If mDownloadFrom < Anno2000 Then mDownloadFrom = Now.StartOfMonth.AddMonths(-1)
            Return mDownloadFrom
        End Get
        Set(ByVal value As Date)
            mDownloadFrom = value
        End Set
    End Property

    Public Property DownloadByEntry() As Boolean
        Get
            Return mDownloadByEntry
        End Get
        Set(ByVal value As Boolean)
            mDownloadByEntry = value
        End Set
    End Property

    Public Property NumberOfEntry() As Integer
        Get
            Return mNumberOfEntry
        End Get
        Set(ByVal value As Integer)
            mNumberOfEntry = value
        End Set
    End Property

#End Region

#Region " Public Methods "

    Public Overrides Function ToString() As String
        ' Reads the field directly, so an unset date prints the default Date until DownloadFrom
        ' has been read once.
        Return "Enabled: {0} - {1} - {2}".FormatWith(mEnabled, mLogicalName.ToString, mDownloadFrom.ToString)
    End Function

#End Region

End Class
End Namespace
