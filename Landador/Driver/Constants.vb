' Collects the String constants the driver shares: single control characters built with ChrW,
' one-letter command codes, the address string "_RSE", and bracketed text names for control
' characters. Because each is a Const, its value is fixed at compile time and placed directly
' wherever it is used.
Namespace Driver
Friend Class Constants

    Public Const dlmsStart As String = "/"
    Public Const dlmsEnd As String = "!"
    Public Const dlmsCompletion As String = ControlChars.CrLf
    Public Const dlmsACK As String = ChrW(6)
    Public Const dlmsSTX As String = ChrW(2)
    Public Const dlmsETX As String = ChrW(3)
    Public Const dlmsEOT As String = ChrW(4)
    Public Const dlmsTRC As String = "?"
    Public Const dlmsMetComList2 As String = "2"
    Public Const dlmsMetComList3 As String = "3"
    Public Const dlmsMetComList4 As String = "4"
    Public Const dlmsNAK As String = ChrW(21)
    Public Const dlmsSOH As String = ChrW(1)
    ''' <summary>
    ''' A run of eight NUL characters, joined with &amp; because a Const must be a constant
    ''' expression.
    ''' </summary>
    Public Const dlmsNULL As String = ControlChars.NullChar & ControlChars.NullChar & ControlChars.NullChar & ControlChars.NullChar & ControlChars.NullChar & ControlChars.NullChar & ControlChars.NullChar & ControlChars.NullChar

    Public Const cmdPassword As String = "P"
    Public Const cmdWrite As String = "W"
    Public Const cmdRead As String = "R"
    Public Const cmdExecute As String = "E"
    Public Const cmdBreak As String = "B"

    Public Const AddressRSE As String = "_RSE"

    Public Const StringNUL As String = "[NUL]"
    Public Const StringACK As String = "[ACK]"
    Public Const StringSTX As String = "[STX]"
    Public Const StringETX As String = "[ETX]"
    Public Const StringETO As String = "[ETO]"
    Public Const StringNAK As String = "[NAK]"
    Public Const StringSOH As String = "[SOH]"
    Public Const StringBCC As String = "[BCC]"

End Class
End Namespace
