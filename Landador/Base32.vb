''' <summary>
''' Turns byte data or strings into a checksummed text code drawn from the 32 characters of
''' VALID_CHARS, and back again. BytesToBase32 chains each byte onto a random seed byte as a running
''' sum mod 256 and pads the result to a multiple of five bytes. It then appends a checksum byte and
''' writes each 20-bit group as four characters. Base32ToBytes reverses these steps and returns
''' Nothing on a bad length, an unknown character or a checksum mismatch. StrToBase32 and
''' Base32ToStr wrap both with one-byte-per-character conversion, and the separator helpers add or
''' strip a dash after every four characters.
''' </summary>
Module Base32
    ' Carattere speciali non inseriti:  (
    '                                   ) 
    '                                   * 
    '                                   + 
    '                                   , 
    '                                   - 
    '                                   . 
    '                                   / 
    '                                   : 
    '                                   ; 
    '                                   < 
    '                                   = 
    '                                   > 
    '                                   @ 
    '                                   [ 
    '                                   \ 
    '                                   ` 
    '                                   ^ 
    '                                   _ 
    '                                   | 
    '                                   ~
    '                                   '
    '                                   "
    '                                   O
    '                                   I
    Const VALID_CHARS = "0AB1CD2EF3GH4JK5LM6NP7QR8TUV9WXY"

    Public Function StrToBase32(ByVal str As String) As String
        ' VB treats Nothing as equal to String.Empty, so a Nothing input also gives an empty
        ' string instead of reaching StringToBytes.
        If str = String.Empty Then
            StrToBase32 = String.Empty
        Else
            StrToBase32 = BytesToBase32(StringToBytes(str))
        End If
    End Function

    Public Function Base32ToStr(ByVal Base32Str As String) As String
        ' A failed decode gives Nothing, which BytesToString turns into an empty string, so
        ' invalid input comes back as String.Empty.
        Base32ToStr = BytesToString(Base32ToBytes(Base32Str))
    End Function

    Public Function BytesToBase32(ByVal bytes() As Byte) As String
        Dim Output As String = String.Empty
        Dim ret As String = String.Empty
        Dim i, j As Integer
        Dim tempInt As Integer
        Dim TempBytes() As Byte

        ' Room is the data plus a seed byte and a checksum byte, rounded up to a multiple of five
        ' so the hex text splits into whole 20-bit groups; e.g. 3 data bytes need exactly 5, while
        ' 4 data bytes need 6, which rounds up to 10.
        If (((bytes.Length + 2) Mod 5) <> 0) Then
            ReDim TempBytes(((((bytes.Length + 2) \ 5) + 1) * 5) - 1)
        Else
            ReDim TempBytes(bytes.Length + 2 - 1)
        End If
        ' Reseeding from the timer makes the seed byte, and so the whole code, differ between
        ' calls for the same input.
        Randomize()

        TempBytes(0) = Math.Round(255 * Rnd())
        ' Each byte stores the running sum of the seed and the data so far, mod 256; e.g. seed 200
        ' followed by data 100 gives (100 + 200) Mod 256 = 44.
        For i = 1 To bytes.Length
            TempBytes(i) = (CInt(bytes(i - 1)) + TempBytes(i - 1)) Mod 256
        Next i

        ' Padding repeats the last running value, so each padding byte decodes as a zero byte
        ' after the data.
        For i = bytes.Length + 1 To TempBytes.Length - 2
            TempBytes(i) = TempBytes(i - 1)
        Next i

        ' tempInt is still 0 here; the sum of every byte but the last, mod 256, becomes the
        ' checksum that Base32ToBytes checks.
        For i = 0 To TempBytes.Length - 2
            tempInt = tempInt + TempBytes(i)
        Next i

        TempBytes(TempBytes.Length - 1) = tempInt Mod 256

        For i = 0 To TempBytes.Length - 1
            Output = Output + Hex(TempBytes(i)).PadLeft(2, "0")
        Next i

        ' Every five hex digits (20 bits) become four characters, lowest 5 bits first; 5 bytes
        ' give 10 hex digits and so 8 characters.
        For i = 0 To (Output.Length \ 5) - 1
            tempInt = CInt("&H" & Mid(Output, 1 + i * 5, 5))
            For j = 1 To 4
                ret = ret + VALID_CHARS.Chars(tempInt Mod 32)
                tempInt = tempInt \ 32
            Next j
        Next i

        Return ret
    End Function

    Public Function Base32ToBytes(ByVal Base32Str As String) As Byte()
        Dim Temp As String = String.Empty
        Try
            ' BytesToBase32 only produces lengths that are multiples of 8, so any other length
            ' returns Nothing.
            If Base32Str.Length Mod 8 = 0 Then
                Dim i, j, tempInt, tempVal As Integer
                Dim OutBytes() As Byte
                For i = 0 To Base32Str.Length \ 4 - 1
                    tempInt = 0
                    For j = 0 To 3
                        ' indice is 1-based, so 0 means a character outside VALID_CHARS, and one
                        ' such character rejects the whole input.
                        tempVal = indice(Base32Str.Chars(i * 4 + j))
                        If tempVal <> 0 Then
                            ' Position j is weighted by 32^j, matching the low-first order used
                            ' when encoding.
                            tempInt = tempInt + (tempVal - 1) * CInt(Math.Pow(32, j))
                        Else
                            Return Nothing
                        End If
                    Next j
                    ' Padding to five hex digits restores each group's full 20 bits, so two groups
                    ' give five whole bytes.
                    Temp = Temp + Hex(tempInt).PadLeft(5, "0")
                Next i
                Dim TempBytes(0 To (Temp.Length \ 2) - 1) As Byte
                For i = 0 To (Temp.Length / 2) - 1
                    TempBytes(i) = CByte("&H" & Mid(Temp, i * 2 + 1, 2))
                Next i

                tempInt = 0
                For i = 0 To TempBytes.Length - 2
                    tempInt = tempInt + TempBytes(i)
                Next i

                ' The last byte must equal the sum of all the others mod 256, the same rule
                ' BytesToBase32 used to write it.
                If TempBytes(TempBytes.Length - 1) = CByte(tempInt Mod 256) Then
                    ' The output drops the seed and the checksum, so it is two bytes shorter than
                    ' TempBytes and ends with any padding as zero bytes.
                    ReDim OutBytes((TempBytes.Length - 3))
                    For i = 0 To TempBytes.Length - 3
                        ' Each byte is the difference between neighbouring running sums, kept in
                        ' 0..255 by adding 256 first; e.g. 44 after 200 gives (44 - 200 + 256) Mod
                        ' 256 = 100.
                        OutBytes(i) = (CInt(TempBytes(i + 1)) - TempBytes(i) + 256) Mod 256
                    Next i
                Else
                    Return Nothing 'Errore a check
                End If
                Return OutBytes
            Else
                Return Nothing '' Errore su lunghezza base32
            End If
        Catch ex As Exception
            ' Any conversion failure also gives Nothing, the same result as a rejected length,
            ' character or checksum.
            Return Nothing
        End Try
    End Function

    Public Function TogliSeparatore(ByVal str As String) As String
        Dim temp As String
        If str Is Nothing Then
            TogliSeparatore = Nothing
        ElseIf (str = String.Empty) Then
            TogliSeparatore = String.Empty
        Else
            ' Valid text is groups of four joined by single dashes, so length + 1 is a multiple of
            ' 5; e.g. "ABCD-EFGH" has length 9 and must hold l = 8 characters once the dashes are
            ' removed.
            If ((str.Length + 1) Mod 5) = 0 Then
                Dim l As Integer = ((str.Length + 1) \ 5) * 4
                temp = String.Join(String.Empty, str.Split("-"c))
                ' Only the number of dashes is checked against the length, not where they stand.
                If temp.Length = l Then  ' controllo congruenza 
                    TogliSeparatore = temp
                Else
                    TogliSeparatore = String.Empty
                End If
            Else
                TogliSeparatore = String.Empty
            End If
        End If
    End Function

    Public Function InserisciSeparatore(ByVal str As String) As String
        Dim temp As String = String.Empty
        If str Is Nothing Then
            InserisciSeparatore = Nothing
        ElseIf str = String.Empty Then
            InserisciSeparatore = String.Empty
        ElseIf str.Length Mod 4 = 0 Then
            Dim i As Integer
            For i = 0 To str.Length \ 4 - 1
                If i <> 0 Then
                    temp = temp + "-"
                End If
                temp = temp + Mid(str, i * 4 + 1, 4)
            Next i
            InserisciSeparatore = temp
        Else
            InserisciSeparatore = String.Empty
        End If

    End Function

    ''' <summary>
    ''' Returns the 1-based position of c in VALID_CHARS, leaving 0 free to mark an invalid
    ''' character.
    ''' </summary>
    Private Function indice(ByVal c As Char) As Integer
        Dim i As Integer
        For i = 0 To VALID_CHARS.Length - 1
            If VALID_CHARS.Chars(i) = c Then
                Return i + 1
            End If
        Next i
        Return 0
    End Function

    ' Converte una stringa Byte() in string
    Public Function BytesToString(ByVal bytes() As Byte) As String
        Dim ret As String = String.Empty
        Dim i As Integer

        If bytes Is Nothing Then
            Return String.Empty
        End If
        For i = 0 To bytes.Length - 1
            ' Chr maps each byte back through the system ANSI code page, reversing Asc in
            ' StringToBytes.
            ret = ret + Chr(bytes(i))
        Next i
        Return ret
    End Function

    ' Converte una stringa string in Byte()
    Public Function StringToBytes(ByVal str As String) As Byte()
        ' Nothing also compares equal to String.Empty here; both give Nothing rather than an empty
        ' array.
        If str = String.Empty Then
            Return Nothing
        Else
            Dim bytes((str.Length - 1)) As Byte
            Dim i As Integer
            For i = 0 To str.Length - 1
                ' Asc gives the character's code in the current ANSI code page, stored as one byte
                ' per character.
                bytes(i) = Asc(str.Chars(i))
            Next i
            Return bytes
        End If
    End Function


End Module
