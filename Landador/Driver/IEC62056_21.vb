' Builds and parses IEC 62056-21 serial frames for meters. The Get...Message functions assemble
' outgoing strings: identification requests, option select, and read, write, password, break and
' load-profile commands. The command frames use SOH/STX/ETX control characters and end with a
' block check character from getBCC. Incoming text goes first through CheckIncomingData, which
' decides whether the buffer holds a complete reply, and then through ParseMessage, which turns it
' into a DlmsMessage carrying either a Type or an ErrorStr. Both choose how to read identification
' replies from the Dispositivo's ModeA and IsPozyton settings. The remaining helpers turn reply
' values into dates, times and numeric arrays.
Imports Landador.DriverIO
Imports Landador.Extensions
Imports Landador.Risorse

Namespace Driver

    Friend Module IEC62056_21


#Region "Costanti"

        ''' <summary>
        ''' Byte length that EncryptNet requires for both the password and the key; its loops use a
        ''' fixed 0 to 7 range that matches this value.
        ''' </summary>
        Const PASSWORD_LENGTH As Integer = 8

#End Region


#Region "Creazione messaggi"
        ''' <summary>
        ''' Restituisce il messaggio per identificare Pozyton
        ''' </summary>
        Public Function GetPozytonIdentificationMessage(ByVal deviceAddress As String) As String
            ' The reply checked by IsPozytonResponseIdentificationMessage must carry the same
            ' truncated address, so both functions truncate in the same way.
            Dim msg As String = String.Empty

            ' Addresses longer than 32 characters are cut to their first 32 characters; shorter
            ' ones are sent as given.
            If deviceAddress.IsNotEmptyOrWhiteSpace AndAlso deviceAddress.Length > 32 Then
                deviceAddress = deviceAddress.Substring(0, 32)
            End If
            msg &= "/A" & deviceAddress & vbCrLf
            Return msg
        End Function

        ''' <summary>
        ''' Restituisce true se str può essere una stringa di identificazione di Pozyton
        ''' </summary>
        Public Function IsPozytonResponseIdentificationMessage(ByVal deviceAddress As String, ByVal str As String) As Boolean
            If deviceAddress.IsNotEmptyOrWhiteSpace AndAlso deviceAddress.Length > 32 Then
                deviceAddress = deviceAddress.Substring(0, 32)
            End If
            ' Exact match only: "/g", the address truncated the same way as in
            ' GetPozytonIdentificationMessage, then CRLF. Trailing characters or a partial buffer
            ' give False.
            Return str = "/g" & deviceAddress & vbCrLf
        End Function

        ''' <summary>
        ''' Restituisce il messaggio di richiesta configurazione
        ''' </summary>
        ''' <param name="deviceAddress">Matricola</param>
        ''' <param name="readoutNumber">No. di Lettura</param>
        Public Function GetRequestIdentificationMessage(ByVal deviceAddress As String, Optional ByVal readoutNumber As Integer = 0) As String
            Dim msg As String = String.Empty

            If deviceAddress.IsNotEmptyOrWhiteSpace AndAlso deviceAddress.Length > 32 Then
                deviceAddress = deviceAddress.Substring(0, 32)
            End If
            ' Default request is "/?" + address + "!" + CRLF. A positive readoutNumber replaces
            ' the "?", so readoutNumber 2 with address "123" gives "/2123!" CRLF. Zero or negative
            ' values keep "/?".
            Dim init As String = "/" & "?"
            If readoutNumber > 0 Then
                init = "/" & readoutNumber.ToString
            End If
            msg &= init & deviceAddress & "!" & vbCrLf

            Return msg
        End Function

        ''' <summary>
        ''' Restituisce il messaggio di SOH/ControlloProtocollo/modeControl /Baudrate/EOT
        ''' </summary>
        Public Function GetOptionSelectMessage(ByVal protocolCtrl As ProtocolControl, ByVal rate As Baudrate, ByVal mode As Integer) As String
            ' Produces six characters: Chr(6), the protocol-control digit, the baud character from
            ' GetBaudrateModeC, the mode digit and CRLF. For example, BD_9600 with mode 1 puts "5"
            ' then "1" in the middle. ParseMessage reads the same six-character layout when the
            ' meter echoes it.
            Return String.Empty & Chr(6) & CInt(protocolCtrl).ToString & GetBaudrateModeC(rate) & mode.ToString & vbCrLf
        End Function

        ''' <summary>
        ''' Frame layout is SOH "R1" STX address [()] ETX BCC. For address "1.8.0" this gives SOH R1
        ''' STX 1.8.0() ETX followed by the check byte.
        ''' </summary>
        Public Function GetReadCommandMessage(ByVal address As String) As String
            Dim msg As String = String.Empty
            msg &= Chr(1)
            msg &= "R"
            msg &= "1"
            msg &= Chr(2)
            msg &= address
            ' Empty parentheses are appended only when the caller did not already supply a
            ' bracketed argument, so "X(5)" is sent as is.
            If Not address.Contains("(") Then
                msg &= "()"
            End If
            msg &= Chr(3)
            Dim bccByte(0) As Byte
            ' getBCC drops the first and last characters of its argument. Appending a space
            ' therefore removes only the SOH at the front, and the check covers everything from
            ' "R" through ETX inclusive. The same pattern is used by every frame builder here.
            bccByte(0) = getBCC(msg & " ")
            ' The single check byte is turned back into one character with ASCII encoding and
            ' appended after ETX.
            msg &= System.Text.Encoding.ASCII.GetString(bccByte)
            Return msg
        End Function

        ''' <summary>
        ''' The break frame has no STX or data part: SOH "B0" ETX BCC, so the check covers "B0" plus
        ''' ETX.
        ''' </summary>
        Public Function GetBreakMessage() As String
            Dim msg As String = String.Empty
            msg &= Chr(1)
            msg &= "B"
            msg &= "0"
            msg &= Chr(3)
            Dim bccByte(0) As Byte
            bccByte(0) = getBCC(msg & " ")
            msg &= System.Text.Encoding.ASCII.GetString(bccByte)
            Return msg
        End Function

        ''' <summary>
        ''' Restituisce il messaggio SOH P 1 STX ( passw ) ETX BCC
        ''' </summary>
        Public Function GetWritePasswordW5Message(ByVal password As String) As String
            ' Despite its name, the command letters written are "P" and "1", giving the same frame
            ' as GetLoginPasswordP1Message: SOH P1 STX (password) ETX BCC.
            Dim msg As String = String.Empty
            msg &= Chr(1)
            msg &= "P"
            msg &= "1"
            msg &= Chr(2)
            msg &= "("
            msg &= password
            msg &= ")"
            msg &= Chr(3)
            Dim bccByte(0) As Byte
            bccByte(0) = getBCC(msg & " ")
            msg &= System.Text.Encoding.ASCII.GetString(bccByte)
            Return msg
        End Function

        ''' <summary>
        ''' Frame layout is SOH "R5" STX P.nn(fStart;tEnd) ETX BCC. nn is the profile number padded
        ''' to two digits, each date is yyMMddHHmm, and each date is prefixed with a one-digit
        ''' daylight-saving flag, giving 11 characters per bound.
        ''' </summary>
        Public Function GetReadProfileMessage(ByVal profile As Integer, ByVal dateFrom As DateTime, ByVal dateTo As DateTime, ByVal oraLegale As Boolean) As String
            Dim msg As String = String.Empty
            msg &= Chr(1)
            'R5<STX>P.01(1707241515;1707290000)!<ETX>!
            msg &= "R5"
            msg &= Chr(2)
            Dim fromDSTflag As String
            ' The start flag comes from the caller's oraLegale argument. The end flag is computed
            ' from dateTo, so the two flags can differ for a range that crosses a time change.
            If oraLegale Then
                fromDSTflag = "1"
            Else
                fromDSTflag = "0"
            End If
            Dim toDSTflag As String
            ' IsDaylightSavingTime applies the local time zone rules of the machine running this
            ' code to dateTo.
            If dateTo.IsDaylightSavingTime() Then
                toDSTflag = "1"
            Else
                toDSTflag = "0"
            End If
            ' FormatWith placeholders: {0} profile, {1} and {2} the dates, {3} and {4} the flags.
            ' The flags are placed before their dates, e.g. profile 1 gives "P.01(" + flag + 10
            ' digits + ";" + flag + 10 digits + ")".
            msg &= "P.{0}({3}{1};{4}{2})".FormatWith(profile.ToString("00"), dateFrom.ToString("yyMMddHHmm"), dateTo.ToString("yyMMddHHmm"), fromDSTflag, toDSTflag)
            msg &= Chr(3)
            Dim bccByte(0) As Byte
            bccByte(0) = getBCC(msg & " ")
            msg &= System.Text.Encoding.ASCII.GetString(bccByte)
            Return msg
        End Function


        ''' <summary>
        ''' Derives an 8-byte code from an 8-byte password and an 8-byte key. If either array is
        ''' missing or not PASSWORD_LENGTH long, it returns eight zero bytes.
        ''' </summary>
        Private Function EncryptNet(ByVal password As Byte(), ByVal key As Byte()) As Byte()
            Dim result(7) As Byte
            If password Is Nothing OrElse password.Length <> PASSWORD_LENGTH OrElse key Is Nothing OrElse key.Length <> PASSWORD_LENGTH Then
                Return result
            End If
            Dim i As Integer
            Dim SHC As Byte()
            ReDim SHC(15)
            Dim AUC As Byte()
            ReDim AUC(7)
            ' The first half of SHC holds key XOR password, byte by byte.
            For i = 0 To 7
                SHC(i) = CType(key(i) Xor password(i), Byte)
            Next i
            ' Each step adds the current first-half byte to the byte just before the slot being
            ' filled, modulo 256. For i=0 that is SHC(0)+SHC(7) into SHC(8); for i=1 it is
            ' SHC(1)+SHC(8), where SHC(8) is the value just computed. The result is chained, so
            ' the order of the loop matters.
            For i = 0 To 7
                Dim Temp As Integer
                Temp = CInt(SHC(i)) + SHC(i + 7)
                Temp = Temp Mod 256
                SHC(i + 8) = CType(Temp, Byte)
                AUC(i) = SHC(i + 8)
            Next i
            ' AUC holds the eight chained bytes SHC(8) to SHC(15), which become the result.
            result = AUC
            Return result
        End Function

        ''' <summary>
        ''' Restituisce il messaggio SOH P 1 STX ( passw ) ETX BCC
        ''' </summary>
        Public Function GetLoginPasswordP1Message(ByVal password As String) As String
            ' Same layout as the other password frames, with "P1" as the command and the password
            ' placed unchanged inside parentheses.
            Dim msg As String = String.Empty
            msg &= Chr(1)
            msg &= "P1"
            msg &= Chr(2)
            msg &= "("
            msg &= password
            msg &= ")"
            msg &= Chr(3)
            Dim bccByte(0) As Byte
            bccByte(0) = getBCC(msg & " ")
            msg &= System.Text.Encoding.ASCII.GetString(bccByte)
            Return msg
        End Function
        ''' <summary>
        ''' When isA1700 is True, the password is turned into a 16-character uppercase hex code via
        ''' EncryptNet before framing. Otherwise the password text is placed in the frame as is.
        ''' </summary>
        Public Function GetLoginPasswordP2Message(ByVal password As String, ByVal key As String, ByVal isA1700 As Boolean) As String
            Dim msg As String = String.Empty
            Dim hexString As String = String.Empty
            If isA1700 Then
                ' EncryptNet accepts only 8 bytes, so a password whose ASCII form is not exactly 8
                ' bytes produces the code "0000000000000000".
                Dim Password_Byte() As Byte = System.Text.Encoding.ASCII.GetBytes(password)
                Dim Key_Byte(7) As Byte
                ' The key must hold at least 16 hexadecimal characters. Each pair becomes one
                ' byte, e.g. "1F" becomes 31; a shorter key or a non-hex pair throws.
                For ii As Integer = 0 To 7
                    Key_Byte(ii) = CByte("&H" & key(2 * ii) & key(2 * ii + 1))
                Next ii
                Dim Password_CK() As Byte = EncryptNet(Password_Byte, Key_Byte)
                For ii As Integer = 0 To 7
                    ' Each code byte is written as two uppercase hex digits, e.g. 10 becomes "0A",
                    ' so the code is always 16 characters.
                    hexString &= Password_CK(ii).ToString("X2")
                Next ii
            Else
                hexString = password
            End If
            'SOH P 2 STX (CK) ETX BCC
            msg &= Chr(1)
            msg &= "P"
            msg &= "2"
            msg &= Chr(2)
            msg &= "("
            msg &= hexString
            msg &= ")"
            msg &= Chr(3)
            Dim bccByte(0) As Byte
            bccByte(0) = getBCC(msg & " ")
            msg &= System.Text.Encoding.ASCII.GetString(bccByte)
            Return msg
        End Function

        ''' <summary>
        ''' SOH W 1|5 STX (addr) (value) ETX BCC
        ''' </summary>
        Public Function GetWriteCommandMessage(ByVal address As String, ByVal value As String, ByVal isW5 As Boolean, Optional ByVal password As String = "") As String
            Dim msg As String = String.Empty
            Dim pwd As String = String.Empty
            ' A non-blank password is added as an extra "(password)" group after the value. A
            ' blank one adds nothing.
            If password.IsNotEmptyOrWhiteSpace Then
                pwd = "({0})".FormatWith(password)
            End If
            Dim wtype As String
            If isW5 Then
                wtype = "W5"
            Else
                wtype = "W1"
            End If
            '<soh>W1<stx>#address#(#value#)<etx>#bcc#
            msg = "{0}{6}{1}{2}({3}){5}{4}".FormatWith(Chr(1), Chr(2), address, value, Chr(3), pwd, wtype)
            Dim bccByte(0) As Byte
            bccByte(0) = getBCC(msg & " ")
            msg &= System.Text.Encoding.ASCII.GetString(bccByte)
            Return msg
        End Function

#End Region

#Region "Parsing"

        ''' <summary>
        ''' Returns the Integer value of CheckIncomingDataResult: Completed when the buffer holds a
        ''' whole reply and NotEnoughData otherwise, so the caller keeps reading. The tests mirror
        ''' the branches of ParseMessage in the same order.
        ''' </summary>
        Public Function CheckIncomingData(ByVal str As String, ByVal disp As Dispositivo) As Integer
            ' A single leading NUL is discarded before any test; a buffer that held only that NUL
            ' is still incomplete.
            If str.Length > 0 AndAlso str.StartsWith(vbNullChar, StringComparison.Ordinal) Then
                str = str.Substring(1)
                If str.Length = 0 Then
                    Return CheckIncomingDataResult.NotEnoughData
                End If
            End If
            Dim result As CheckIncomingDataResult = CheckIncomingDataResult.NotEnoughData

            ' A lone ACK (6) or NAK (21) is a complete reply; any other single character keeps
            ' waiting.
            If str.Length = 1 Then
                If str = Chr(6) OrElse str = Chr(21) Then
                    result = CheckIncomingDataResult.Completed
                End If
            ElseIf str.Length = 6 AndAlso str.StartsWith(Chr(6)) Then
                If str.EndsWith(vbCrLf) Then
                    result = CheckIncomingDataResult.Completed
                End If
            ElseIf str.StartsWith("/") Then  'Identificazione
                ' In mode A the identification line is followed by a data block. Completion needs
                ' the STX block after the first CRLF STX to pass the BCC test and to end with "!"
                ' CRLF ETX before the check byte.
                If disp.ModeA Then
                    Dim index As Integer = str.IndexOf(vbCrLf & Chr(2))
                    If index > 0 Then
                        ' index + 2 skips the CRLF, so str now starts at the STX.
                        str = str.Substring(index + 2)
                        If isBCC_OK(str) Then
                            If str.Length > 6 Then
                                ' Takes the four characters just before the BCC. With a block
                                ' ending "!" CR LF ETX BCC, these are exactly "!", CR, LF and ETX.
                                Dim s As String = str.Substring(str.Length - 5, 4)
                                If str.StartsWith(Chr(2)) AndAlso s = "!" & vbCrLf & Chr(3) Then
                                    result = CheckIncomingDataResult.Completed
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Outside mode A, an identification reply is complete as soon as it ends with
                    ' CRLF.
                    If str.EndsWith(vbCrLf) Then
                        result = CheckIncomingDataResult.Completed
                    End If
                End If
            ElseIf isBCC_OK(str) AndAlso String.IsNullOrEmpty(ParseMessage(str, disp).ErrorStr) Then
                result = CheckIncomingDataResult.Completed
            End If
            Return CInt(result)
        End Function

        ''' <summary>
        ''' Converts one received reply into a DlmsMessage. On success Type and the related fields
        ''' are set; on failure ErrorStr holds a localized text, and the caller must check ErrorStr
        ''' before using Type.
        ''' </summary>
        Public Function ParseMessage(ByVal str As String, ByVal disp As Dispositivo) As DlmsMessage
            If str.Length > 0 AndAlso str.StartsWith(vbNullChar, StringComparison.Ordinal) Then
                str = str.Substring(1)
            End If
            Dim dlms As DlmsMessage = New DlmsMessage
            ' An empty input, or one that held only a NUL, is reported as a bad message.
            If str.Length = 0 Then
                dlms.ErrorStr = TestiApp.BadMessage
                Return dlms
            End If
            Try
                If str.Length = 1 Then
                    If str = Chr(6) Then
                        dlms.Type = MessageDefinitions.Ack
                    ElseIf str = Chr(21) Then
                        dlms.Type = MessageDefinitions.Nak
                    Else
                        dlms.ErrorStr = TestiApp.CaratteriNonRiconosciuti
                    End If
                ElseIf str.Length = 6 AndAlso str.StartsWith(Chr(6)) Then  'Se c'è il bittino impostato va avanti, l'ho verificato, termina con 0D0A

                    If str.StartsWith(Chr(6)) AndAlso str.EndsWith(vbCrLf) Then
                        Dim tmp As Integer

                        'Se c'è un problema con il primo carattere
                        If Integer.TryParse(str(1), tmp) Then
                            Select Case tmp
                                Case 0
                                    dlms.ProtocolControl = ProtocolControl.Normal
                                Case 1
                                    dlms.ProtocolControl = ProtocolControl.Secondary
                                Case 2
                                    dlms.ProtocolControl = ProtocolControl.HDLC
                                Case Else
                                    dlms.ErrorStr = TestiApp.ProtocolControlError
                            End Select
                        Else
                            dlms.ErrorStr = TestiApp.ProtocolControlError
                        End If

                        If dlms.ErrorStr.IsEmptyOrWhiteSpace Then
                            'Se c'è un problema con il secondo carattere
                            Select Case str(2)
                                Case "0"c
                                    dlms.Baudrate = Baudrate.BD_300
                                Case "1"c
                                    dlms.Baudrate = Baudrate.BD_600
                                Case "2"c
                                    dlms.Baudrate = Baudrate.BD_1200
                                Case "3"c
                                    dlms.Baudrate = Baudrate.BD_2400
                                Case "4"c
                                    dlms.Baudrate = Baudrate.BD_4800
                                Case "5"c
                                    dlms.Baudrate = Baudrate.BD_9600
                                Case "6"c
                                    dlms.Baudrate = Baudrate.BD_19200
                                Case Else
                                    dlms.ErrorStr = TestiApp.BaudrateError
                            End Select
                        End If

                        If dlms.ErrorStr.IsEmptyOrWhiteSpace Then
                            'Se c'è un problema con il terzo carattere
                            If Integer.TryParse(str(3), tmp) Then
                                Select Case tmp
                                    Case 0
                                        dlms.ModeControl = ModeControl.Readout
                                    Case 1
                                        dlms.ModeControl = ModeControl.Programming
                                    Case 2
                                        dlms.ModeControl = ModeControl.HDLC
                                    Case Else
                                        dlms.ErrorStr = TestiApp.ModeControlError
                                End Select
                            Else
                                dlms.ErrorStr = TestiApp.ModeControlError
                            End If
                        End If

                        If dlms.ErrorStr.IsEmptyOrWhiteSpace Then
                            ' Type is assigned only when all three fields parsed, so a partly
                            ' valid echo leaves Type unset and ErrorStr filled.
                            dlms.Type = MessageDefinitions.AckOptionSelect
                        End If
                    Else
                        dlms.ErrorStr = TestiApp.CaratteriNonRiconosciuti
                    End If
                ElseIf str.StartsWith("/") Then
                    ' The mode A identification shares its buffer with a data block. Only the text
                    ' up to CRLF STX is decoded here, and the baud rate is fixed at 300 instead of
                    ' being read from the reply.
                    If disp.ModeA Then
                        Dim pos As Integer = str.IndexOf(vbCrLf & Chr(2))
                        If pos > 0 Then
                            ' Characters 1 to 3 after "/" are kept as the short identification.
                            dlms.Identification = str.Substring(1, 3)
                            dlms.Baudrate = Baudrate.BD_300

                            Dim s As String = str.Substring(0, pos + 2)
                            ' Skips "/", the three identification characters and the baud
                            ' character (index 4), and stops before the CRLF.
                            Dim str2 As String = str.Substring(5, s.Length - 5 - 2)

                            Dim i As Integer = 0
                            ' Leading backslash pairs are option markers. "\2" switches on
                            ' IsHDLC_Enabled, and any other "\c" appends c to OptionalFields.
                            ' Scanning stops at the first character that is not a backslash.
                            While i <= str2.Length - 2 AndAlso str2(i) = "\"c
                                If str2(i + 1) = "2" Then
                                    dlms.IsHDLC_Enabled = True
                                Else
                                    dlms.OptionalFields &= str2(i + 1)
                                End If
                                i += 2
                            End While

                            ' Whatever follows the markers is the long identification, e.g.
                            ' "\2XYZ123" gives IsHDLC_Enabled and "XYZ123".
                            dlms.IdentificationLong = str2.Substring(i)
                            dlms.Type = MessageDefinitions.Identification
                        Else
                            dlms.ErrorStr = TestiApp.CaratteriNonRiconosciuti
                        End If
                    Else
                        ' The Pozyton reply is tested first because it also starts with "/" and
                        ' ends with CRLF, and would otherwise be read as a standard
                        ' identification.
                        If disp.IsPozyton AndAlso IsPozytonResponseIdentificationMessage(disp.IndirizzoIEC, str) Then
                            dlms.Type = MessageDefinitions.PozytonIdentification
                        ElseIf str.EndsWith(vbCrLf) Then
                            dlms.Identification = str.Substring(1, 3)
                            ' Outside mode A, the character after the three identification
                            ' characters selects the proposed baud rate, e.g. "/ABC5..." gives
                            ' 9600.
                            Select Case str(4)
                                Case "0"c
                                    dlms.Baudrate = Baudrate.BD_300
                                Case "1"c
                                    dlms.Baudrate = Baudrate.BD_600
                                Case "2"c
                                    dlms.Baudrate = Baudrate.BD_1200
                                Case "3"c
                                    dlms.Baudrate = Baudrate.BD_2400
                                Case "4"c
                                    dlms.Baudrate = Baudrate.BD_4800
                                Case "5"c
                                    dlms.Baudrate = Baudrate.BD_9600
                                Case "6"c
                                    dlms.Baudrate = Baudrate.BD_19200
                                Case Else
                                    dlms.ErrorStr = TestiApp.BaudrateError
                            End Select
                            If dlms.ErrorStr.IsEmptyOrWhiteSpace Then
                                ' Same marker scan as in mode A, applied to the text between the
                                ' baud character and the final CRLF.
                                Dim str2 As String = str.Substring(5, str.Length - 5 - 2)

                                Dim i As Integer = 0
                                While i <= str2.Length - 2 AndAlso str2(i) = "\"c
                                    If str2(i + 1) = "2" Then
                                        dlms.IsHDLC_Enabled = True
                                    Else
                                        dlms.OptionalFields &= str2(i + 1)
                                    End If
                                    i += 2
                                End While

                                dlms.IdentificationLong = str2.Substring(i)
                                dlms.Type = MessageDefinitions.Identification
                            End If
                        Else
                            dlms.ErrorStr = TestiApp.CaratteriNonRiconosciuti
                        End If
                    End If
                ElseIf Not isBCC_OK(str) Then
                    dlms.ErrorStr = TestiApp.LRC_Error
                Else
                    ' Drops the check byte; from here str ends with ETX or EOT.
                    str = str.Substring(0, str.Length - 1)
                    If str.StartsWith(Chr(2)) Then
                        ' A readout block ends with "!" CRLF ETX. The data between STX and "!" is
                        ' split into datasets.
                        If str.Length > 5 AndAlso str.Substring(str.Length - 4, 4) = "!" & vbCrLf & Chr(3) Then
                            Dim s As String = str.Substring(1, str.Length - 5)
                            dlms.Type = MessageDefinitions.Data
                            getDataBlock(s, dlms.DataSets)
                        ElseIf str.Length > 2 Then
                            ' EOT (4) at the end marks one block of a multi-block reply; its
                            ' content is parsed like a full block.
                            If str.Substring(str.Length - 1) = Chr(4) Then
                                getDataBlock(str.Substring(1, str.Length - 2), dlms.DataSets)
                                dlms.Type = MessageDefinitions.ProgrammingDataPartialBlock
                            ElseIf str.Substring(str.Length - 1) = Chr(3) Then
                                Dim s As String = str.Substring(1, str.Length - 2)

                                ' A block starting with "(er" or "er", in any case, is a meter
                                ' error reply. ErrorMessage drops the first and last characters,
                                ' so "(ER01)" gives "ER01".
                                If s.ToLower.StartsWith("(er") OrElse s.ToLower.StartsWith("er") Then
                                    dlms.Type = MessageDefinitions.Error
                                    dlms.ErrorMessage = s.Substring(1, s.Length - 2)
                                Else
                                    dlms.Type = MessageDefinitions.Data
                                    getDataBlock(s, dlms.DataSets)
                                End If
                            Else
                                dlms.ErrorStr = TestiApp.BadMessage
                            End If
                        Else
                            dlms.ErrorStr = TestiApp.BadMessage
                        End If
                    ElseIf str.StartsWith(Chr(1)) Then
                        ' A four-character frame with "B" at index 1 and ETX at index 3 is a
                        ' break, e.g. SOH B0 ETX after the check byte was removed.
                        If str.Length = 4 AndAlso str(3) = Chr(3) AndAlso str(1) = "B" Then
                            dlms.Type = MessageDefinitions.Break
                        Else
                            Dim chkEnd As String = str.Substring(str.Length - 1)

                            ' Command frames are SOH, command letter, type character, STX, data,
                            ' then ETX or EOT. The letter is mapped only when both the STX and the
                            ' ending are present.
                            If str(3) = Chr(2) Then
                                If chkEnd = Chr(3) OrElse chkEnd = Chr(4) Then
                                    Select Case str(1)
                                        Case "P"c
                                            dlms.Command = Command.Password
                                        Case "W"c
                                            dlms.Command = Command.Write
                                        Case "R"c
                                            dlms.Command = Command.Read
                                        Case "E"c
                                            dlms.Command = Command.Execute
                                        Case "B"c
                                            dlms.Command = Command.Break
                                        Case Else
                                            dlms.ErrorStr = TestiApp.BadCommand
                                    End Select
                                End If
                            End If

                            If dlms.ErrorStr.IsEmptyOrWhiteSpace Then
                                ' The type character is kept as sent, e.g. "1" for a W1 frame. The
                                ' data between STX and the final ETX or EOT is split into
                                ' datasets.
                                dlms.CommandType = str(2)
                                getDataBlock(str.Substring(4, str.Length - 5), dlms.DataSets)
                                ' ETX marks a complete command and EOT a partial block, matching
                                ' how the data replies are classified.
                                If chkEnd = Chr(3) Then
                                    dlms.Type = MessageDefinitions.ProgrammingCmd
                                Else
                                    dlms.Type = MessageDefinitions.ProgrammingCmdPartialBlock
                                End If
                            End If
                        End If
                    Else
                        dlms.ErrorStr = TestiApp.BadMessage
                    End If
                End If
            Catch ex As Exception
                ' Out-of-range indexes from short or truncated frames, such as "/AB", end here.
                ' The message text and the exception details are stored in ErrorStr instead of
                ' being thrown.
                dlms.ErrorStr = TestiCommon.ControlloLunghezza.FormatWith(str) & vbCrLf & ex.ToString
            End Try
            Return dlms
        End Function

        ''' <summary>
        ''' Splits a data block into DlmsDataSet entries and appends them to the caller's list, so
        ''' the list passed in accumulates across calls.
        ''' </summary>
        Private Sub getDataBlock(ByVal s As String, ByVal datasets As List(Of DlmsDataSet))
            Dim str() As String = {vbCrLf}
            ' A block made only of bracketed values, such as "(1)(2)", is rewritten as "(1)" CRLF
            ' "(2)" so that each value becomes its own line.
            If s.StartsWith("(") AndAlso s.EndsWith(")") Then
                s = s.Replace(")(", ")" & vbCrLf & "(")
            End If
            Dim data() As String
            ' Empty lines are dropped. Each remaining line is trimmed and handed to GetDataSet,
            ' and a Nothing result is skipped silently.
            data = s.Split(str, StringSplitOptions.RemoveEmptyEntries)
            Dim d As DlmsDataSet
            For i As Integer = 0 To data.Length - 1
                d = DlmsDataSet.GetDataSet(data(i).Trim)
                If d IsNot Nothing Then datasets.Add(d)
            Next i
        End Sub

#End Region

#Region "Utility"

        ''' <summary>
        ''' Maps a baud rate to the single character used in option-select and identification
        ''' frames. Any value not listed falls back to "5", the character used for 9600.
        ''' </summary>
        Public Function GetBaudrateModeC(ByVal rate As Baudrate) As String
            Select Case rate
                Case Baudrate.BD_300 : Return "0"
                Case Baudrate.BD_600 : Return "1"
                Case Baudrate.BD_1200 : Return "2"
                Case Baudrate.BD_2400 : Return "3"
                Case Baudrate.BD_4800 : Return "4"
                Case Baudrate.BD_9600 : Return "5"
                Case Baudrate.BD_19200 : Return "6"
                Case Baudrate.BD_38400 : Return "7"
                Case Baudrate.BD_57600 : Return "8"
                Case Baudrate.BD_115200 : Return "9"
                Case Else : Return "5"
            End Select
        End Function

        ''' <summary>
        ''' Compares the last character of str, encoded as ASCII, with the check computed over
        ''' everything between the first character and that last one. For an SOH ... ETX BCC frame,
        ''' this covers the command through ETX.
        ''' </summary>
        Private Function isBCC_OK(ByVal str As String) As Boolean
            Dim strByte(0) As Byte
            System.Text.Encoding.ASCII.GetBytes(str, str.Length - 1, 1, strByte, 0)
            Return getBCC(str) = strByte(0)
        End Function

        ''' <param name="str">La stringa tra SOH/STX ed ETX </param>
        Friend Function getBCC(ByVal str As String) As Byte
            Return DriverCommon.LRC(str.Substring(1, str.Length - 2))
        End Function

        ''' <summary>
        ''' A string of at least 13 characters whose first character is "1" is treated as
        ''' daylight-saving time. Any shorter string gives False.
        ''' </summary>
        Public Function IsOraLegale(ByVal s As String) As Boolean
            If s.Length >= 13 Then
                Return s(0) = "1"
            End If
            Return False
        End Function

        Function TryParseDate(ByVal s As String, format As String, ByRef result As DateTime) As Boolean
            ' For a value holding several comma-separated parts, only the first part is parsed,
            ' provided it is not blank.
            If s.Contains(",") Then
                Dim res() As String = s.SplitEx(",", True)
                If res.Length > 0 AndAlso res(0).IsNotEmptyOrWhiteSpace Then
                    s = res(0)
                End If
            End If
            ' A format beginning with "x" marks a leading character in the value that is not part
            ' of the date. One character is removed from both the value and the format so that
            ' they stay aligned.
            If format.StartsWith("x") Then
                '57 00 09 07 04 00 19
                s = s.RemoveLeft(1)
                format = format.RemoveLeft(1)
            End If
            ' A null provider makes TryParseExact use the current culture.
            If DateTime.TryParseExact(s, format, Nothing, Globalization.DateTimeStyles.None, result) Then
                Return True
            Else
                Dim zeroDate As String = (New String("0"c, format.Length))
                ' An all-zero value of the same length as the format, e.g. "000000" for "yyMMdd",
                ' counts as success. In that case result is set to the DateTime default value.
                If s = zeroDate Then
                    result = Nothing
                    Return True
                End If
                Return False
            End If
        End Function

        ''' <summary>
        ''' Tries the full format first and the short format only if the first attempt fails, so a
        ''' value that matches both takes the full format.
        ''' </summary>
        Function TryParseTime(ByVal s As String, format As String, formatShort As String, ByRef result As DateTime) As Boolean
            If tryParseTimeInternal(s, format, result) Then
                Return True
            ElseIf tryParseTimeInternal(s, formatShort, result) Then
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Same leading-"x" handling and all-zero rule as TryParseDate, without splitting on
        ''' commas.
        ''' </summary>
        Private Function tryParseTimeInternal(ByVal s As String, format As String, ByRef result As DateTime) As Boolean
            If format.StartsWith("x") Then
                '57 00 09 07 04 00 19
                s = s.RemoveLeft(1)
                format = format.RemoveLeft(1)
            End If
            If DateTime.TryParseExact(s, format, Nothing, Globalization.DateTimeStyles.None, result) Then
                Return True
            Else
                Dim zeroDate As String = (New String("0"c, format.Length))
                If s = zeroDate Then
                    result = Nothing
                    Return True
                End If
                Return False
            End If
        End Function

        Function TryParseDateTime(ByVal s As String, format As String, formatShort As String, ByRef result As DateTime) As Boolean
            Dim newFormat As String
            ' The format is chosen by length: the value must be as long as the format or one
            ' character shorter, first for format and then for formatShort. Any other length fails
            ' immediately.
            If s.Length = format.Length OrElse s.Length = format.Length - 1 Then
                newFormat = format
            ElseIf s.Length = formatShort.Length OrElse s.Length = formatShort.Length - 1 Then
                newFormat = formatShort
            Else
                Return False
            End If
            If newFormat.StartsWith("x") Then
                s = s.RemoveLeft(1)
                newFormat = newFormat.RemoveLeft(1)
            End If
            ' An "x" inside the format marks a separator position. It is always removed from the
            ' format, but removed from the value only if the value is still longer. For example,
            ' with yyMMddxHHmm an 11-character value loses its 7th character, while a 10-character
            ' value is parsed unchanged.
            Dim index As Integer = newFormat.IndexOf("x")
            If index >= 0 Then
                newFormat = newFormat.Remove(index, 1)
                If s.Length > newFormat.Length Then
                    s = s.Remove(index, 1)
                End If
            End If
            If DateTime.TryParseExact(s, newFormat, Nothing, Globalization.DateTimeStyles.None, result) Then
                Return True
            Else
                ' An all-zero value that matches the format without its "x" markers is accepted as
                ' an empty date.
                Dim zeroDate As String = (New String("0"c, newFormat.Length))
                If s = zeroDate Then
                    result = Nothing
                    Return True
                End If
                Return False
            End If
        End Function

        ''' <summary>
        ''' Parses at most length comma-separated values with the invariant culture, so "." is the
        ''' decimal separator. Extra values are ignored, and missing ones are padded with 0, e.g.
        ''' "1.5,2" with length 4 gives {1.5, 2, 0, 0}.
        ''' </summary>
        Public Function TryParseArrayFloat32(ByVal s As String, ByVal length As Integer, ByRef result() As Single) As Boolean
            If s.IsEmptyOrWhiteSpace Then
                Return False
            End If
            Dim singoliValori As String() = s.SplitEx(",", True)
            Dim i As Integer
            Dim listaValori As New List(Of Single)

            Dim value As Single
            For i = 0 To Math.Min(singoliValori.Length, length) - 1
                If Single.TryParse(singoliValori(i), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, value) Then
                    listaValori.Add(value)
                Else
                    listaValori.Clear()
                    ' A single unparsable value makes the whole call fail, and result is left as
                    ' it was.
                    Return False
                End If
            Next
            ' This loop runs only when there are fewer values than length; otherwise its range is
            ' empty.
            For i = singoliValori.Length To length - 1
                listaValori.Add(0)
            Next
            result = listaValori.ToArray
            listaValori.Clear()
            Return True
        End Function

        ''' <summary>
        ''' Parses every comma-separated value with the invariant culture, with no length limit or
        ''' padding. Any unparsable value fails the call and leaves result unchanged.
        ''' </summary>
        Public Function TryParseArrayFloat64(ByVal s As String, ByRef result() As Double) As Boolean
            If s.IsEmptyOrWhiteSpace Then
                Return False
            End If
            Dim singoliValori As String() = s.SplitEx(",", True)
            Dim i As Integer
            Dim listaValori As New List(Of Double)

            Dim value As Double
            For i = 0 To singoliValori.Length - 1
                If Double.TryParse(singoliValori(i), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, value) Then
                    listaValori.Add(value)
                Else
                    listaValori.Clear()
                    Return False
                End If
            Next
            result = listaValori.ToArray
            listaValori.Clear()
            Return True
        End Function

#End Region

    End Module

End Namespace
