Namespace Driver
    ''' <summary>
    ''' Each member's name also serves as an image key in NodoConnessione's status display.
    ''' </summary>
    Public Enum StatoEnum
        Disconnesso
        Connesso
        Errore
        Indefinito
    End Enum
End Namespace
