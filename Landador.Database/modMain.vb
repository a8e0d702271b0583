''' <summary>
''' The application that hosts the database part: the program sets it once at start (Init or
''' InitService) and every class of this library reads it.
''' </summary>
Public Module modMain

    Public Property LandadorApplication As IDatabaseApplication

    ''' <summary>
    ''' Texts of this library follow the language the program has just chosen, also on the timer
    ''' threads that write to the log.
    ''' </summary>
    Public Sub UpdateLanguage()
        Risorse.TestiDatabase.Culture = Threading.Thread.CurrentThread.CurrentUICulture
    End Sub

End Module
