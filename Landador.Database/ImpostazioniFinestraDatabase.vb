''' <summary>Position, size and splitter of frmDatabaseMain, kept in the program's settings.</summary>
Public Class ImpostazioniFinestraDatabase
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property State As FormWindowState = FormWindowState.Normal
    Public Property SplitPosition As Integer
End Class
