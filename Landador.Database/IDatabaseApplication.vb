Public Interface ILicenseDatabaseApplication
    Function LicenzaDatabaseOK() As Boolean
End Interface

''' <summary>What the database part needs from the program that hosts it.</summary>
Public Interface IDatabaseApplication
    Inherits ILicenseDatabaseApplication

    ReadOnly Property DriverAvviato As Boolean
    ReadOnly Property HTMLHelp As HTMLHelp
    ReadOnly Property Logger As McLog.Log
    Property Modificato As Boolean
    ReadOnly Property Project As Driver.DatabaseProject
    ReadOnly Property Icon As Icon
End Interface

''' <summary>The form that owns frmDispositivi.</summary>
Public Interface IDatabaseMainForm
    Sub AggiornaGrids(ByVal updateTree As Boolean)
End Interface
