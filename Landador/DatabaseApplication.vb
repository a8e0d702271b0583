Imports System.Drawing
Imports Landador.Configurazione
Imports Landador.Database
Imports Landador.Database.Driver
Imports Landador.McLog
''' <summary>
''' Adapter that exposes the LandadorApplication to the database layer; every member reads from or
''' writes to the wrapped application, except Icon, which comes from AssemblyVersion.
''' </summary>
Class DatabaseApplication
    Implements IDatabaseApplication
    Private mLandadorApplication As LandadorApplication
    Sub New(landadorApplication As LandadorApplication)
        mLandadorApplication = landadorApplication
    End Sub
    Public ReadOnly Property DriverAvviato As Boolean Implements IDatabaseApplication.DriverAvviato
        Get
            Return mLandadorApplication.DriverAvviato
        End Get
    End Property
    Public ReadOnly Property HTMLHelp As HTMLHelp Implements IDatabaseApplication.HTMLHelp
        Get
            Return mLandadorApplication.HTMLHelp
        End Get
    End Property
    Public ReadOnly Property Logger As Log Implements IDatabaseApplication.Logger
        Get
            Return mLandadorApplication.Logger
        End Get
    End Property
    ''' <summary>
    ''' Writes pass straight through, so the modified flag is shared with the application.
    ''' </summary>
    Public Property Modificato As Boolean Implements IDatabaseApplication.Modificato
        Get
            Return mLandadorApplication.Modificato
        End Get
        Set(ByVal value As Boolean)
            mLandadorApplication.Modificato = value
        End Set
    End Property
    ''' <summary>
    ''' Resolved on each read from the current Progetto, so callers always see the database project
    ''' of whatever project is loaded at that moment.
    ''' </summary>
    Public ReadOnly Property Project As DatabaseProject Implements IDatabaseApplication.Project
        Get
            Return mLandadorApplication.Progetto.DatabaseProject
        End Get
    End Property
    Public ReadOnly Property Icon As Icon Implements IDatabaseApplication.Icon
        Get
            Return AssemblyVersion.Icon
        End Get
    End Property
    ''' <summary>
    ''' Always returns True; no check is made here.
    ''' </summary>
    Public Function LicenzaDatabaseOK() As Boolean Implements ILicenseDatabaseApplication.LicenzaDatabaseOK
        Return True
    End Function
End Class
