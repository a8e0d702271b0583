Imports System.Globalization

Namespace RegularExpressions

    ''' <summary>
    ''' Predefined patterns of the input fields and the message shown when a field does not match.
    ''' </summary>
    Public NotInheritable Class RegExp

        Public Enum Patterns
            Undefined
            Float
            Nome
            NomeConnessione
            HostStazioneLocaleORemoto
            FileName
        End Enum

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The pattern of a type. Float takes the decimal separator of the current culture, the one
        ''' Double.Parse reads. Undefined has no pattern: every text matches.
        ''' </summary>
        Public Shared Function GetPattern(ByVal type As Patterns) As String
            Select Case type
                Case Patterns.Float
                    Dim sep As String = Global.System.Text.RegularExpressions.Regex.Escape(CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
                    Return "^([-+]?[0-9]+(" & sep & "[0-9]*)?([eE][-+]?[0-9]+)?)$"
                Case Patterns.Nome, Patterns.NomeConnessione, Patterns.FileName
                    ' A file name too becomes a table name (Database), so word characters only.
                    Return "^(\w{1,32})$"
                Case Patterns.HostStazioneLocaleORemoto
                    ' IPv4 address, host name (dotted labels) or \\station\name.
                    Return "^((25[0-5]|2[0-4]\d|1?\d?\d)(\.(25[0-5]|2[0-4]\d|1?\d?\d)){3}" &
                        "|[a-zA-Z0-9][\w-]{0,62}(\.[a-zA-Z0-9][\w-]{0,62})*" &
                        "|\\\\[a-zA-Z]\w*\\[a-zA-Z]\w*)$"
                Case Else
                    Return String.Empty
            End Select
        End Function

        ''' <summary>
        ''' The message of a type, in Italian or, when the UI language is English, in English.
        ''' </summary>
        Public Shared Function GetMessage(ByVal type As Patterns) As String
            Dim en As Boolean = (CultureInfo.CurrentUICulture.TwoLetterISOLanguageName = "en")
            Select Case type
                Case Patterns.Float
                    Return If(en, "Enter a number.", "Inserire un numero.")
                Case Patterns.Nome
                    Return If(en, "The name takes 1 to 32 letters, digits or '_'.",
                              "Il nome deve avere da 1 a 32 lettere, cifre o '_'.")
                Case Patterns.NomeConnessione
                    Return If(en, "The connection name takes 1 to 32 letters, digits or '_'.",
                              "Il nome della connessione deve avere da 1 a 32 lettere, cifre o '_'.")
                Case Patterns.HostStazioneLocaleORemoto
                    Return If(en, "Enter an IP address, a host name or \\station\name.",
                              "Inserire un indirizzo IP, un nome host o \\stazione\nome.")
                Case Patterns.FileName
                    Return If(en, "The file name takes 1 to 32 letters, digits or '_'.",
                              "Il nome del file deve avere da 1 a 32 lettere, cifre o '_'.")
                Case Else
                    Return If(en, "Invalid value.", "Valore non valido.")
            End Select
        End Function

        ''' <summary>
        ''' The message of a number out of its range.
        ''' </summary>
        Friend Shared Function GetRangeMessage(ByVal min As String, ByVal max As String) As String
            If CultureInfo.CurrentUICulture.TwoLetterISOLanguageName = "en" Then
                Return String.Format("Enter a number between {0} and {1}.", min, max)
            End If
            Return String.Format("Inserire un numero compreso tra {0} e {1}.", min, max)
        End Function

    End Class

End Namespace
