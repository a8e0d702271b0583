Namespace Driver.DataLink

''' <summary>
''' One HDLC frame of IEC 62056-46 (frame format type 3): flag 7E, format (type A, segmentation
''' bit, 11-bit length of everything between the flags), destination address, source address,
''' control, HCS when an information field follows, the information field, FCS, flag 7E. HCS and
''' FCS are CRC-16/X.25 sent low byte first.
''' </summary>
Friend Class HdlcFrame
    Implements IDisposable

    Public Enum FrameKind
        I
        RR
        RNR
        SNRM
        DISC
        UA
        DM
    End Enum

    ''' <summary>
    ''' Size 2 and 4 carry an upper (logical) and a lower (physical) part of 7 or 14 bits; any
    ''' other size is one byte holding only the upper part. Each byte carries 7 bits shifted left,
    ''' and the last byte has bit 0 set.
    ''' </summary>
    Public Structure FrameAddress
        Public Upper As UInt16
        Public Lower As UInt16
        Public Size As Integer

        Public Sub New(ByVal upper As UInt16, ByVal lower As UInt16, ByVal size As Integer)
            Me.Upper = upper
            Me.Lower = lower
            Me.Size = size
        End Sub

        Public Overrides Function ToString() As String
            If Size = 2 OrElse Size = 4 Then Return CStr(CUInt(Upper)) & "/" & CStr(CUInt(Lower))
            Return CStr(CUInt(Upper))
        End Function
    End Structure

    Private Const FrameFlag As Byte = &H7E

    Public Property Kind As FrameKind
    Public Property SrcAddress As FrameAddress
    Public Property DstAddress As FrameAddress
    Public Property PollFinal As Boolean
    Public Property Segmented As Boolean
    Public Property SendSequenceNr As Byte
    Public Property ReceiveSequenceNr As Byte
    ''' <summary>
    ''' Information field (LLC bytes included).
    ''' </summary>
    Public ReadOnly Property Data As New List(Of Byte)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Parses one whole frame; a bad flag, format, length, address, control, HCS or FCS throws.
    ''' </summary>
    Public Sub New(ByVal bytes() As Byte)
        If bytes.Length < 9 OrElse bytes(0) <> FrameFlag OrElse bytes(bytes.Length - 1) <> FrameFlag Then
            Throw New Exception("Illegal HDLC frame")
        End If
        If (bytes(1) And &HF0) <> &HA0 Then Throw New Exception("Illegal HDLC frame format")
        If frameLength(bytes) <> bytes.Length - 2 Then Throw New Exception("Illegal HDLC frame length")
        Segmented = (bytes(1) And &H8) <> 0
        Dim fcsIndex As Integer = bytes.Length - 3
        Dim index As Integer = 3
        DstAddress = readAddress(bytes, index, fcsIndex)
        SrcAddress = readAddress(bytes, index, fcsIndex)
        If index >= fcsIndex Then Throw New Exception("Illegal HDLC frame length")
        readControl(bytes(index))
        index += 1
        If index < fcsIndex Then
            checkCrc(bytes, index, "HCS")
            For i As Integer = index + 2 To fcsIndex - 1
                Data.Add(bytes(i))
            Next
        End If
        checkCrc(bytes, fcsIndex, "FCS")
    End Sub

    Public ReadOnly Property Bytes() As Byte()
        Get
            Dim result As New List(Of Byte)
            result.Add(FrameFlag)
            result.Add(0) ' format, set below
            result.Add(0)
            addAddress(result, DstAddress)
            addAddress(result, SrcAddress)
            result.Add(controlByte())
            Dim length As Integer = result.Count + 1 ' up to the control byte, plus FCS, less the flag
            If Data.Count > 0 Then length += 2 + Data.Count
            result(1) = CByte(&HA0 Or If(Segmented, &H8, 0) Or ((length >> 8) And &H7))
            result(2) = CByte(length And &HFF)
            If Data.Count > 0 Then
                addCrc(result)
                result.AddRange(Data)
            End If
            addCrc(result)
            result.Add(FrameFlag)
            Return result.ToArray
        End Get
    End Property

    Public Overrides Function ToString() As String
        Dim text As New System.Text.StringBuilder
        text.Append("HDLC Frame: " & Kind.ToString)
        If Kind = FrameKind.I Then text.Append(" N(S)=" & SendSequenceNr)
        If Kind = FrameKind.I OrElse Kind = FrameKind.RR OrElse Kind = FrameKind.RNR Then text.Append(" N(R)=" & ReceiveSequenceNr)
        text.Append(" P/F=" & If(PollFinal, "1", "0"))
        If Segmented Then text.Append(" Segmented")
        text.AppendLine()
        text.Append("Destination: " & DstAddress.ToString & " - Source: " & SrcAddress.ToString)
        If Data.Count > 0 Then
            text.AppendLine()
            text.Append("Information (" & Data.Count & "): " & BitConverter.ToString(Data.ToArray))
        End If
        Return text.ToString
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Data.Clear()
    End Sub

    ''' <summary>
    ''' -3: fewer than 3 bytes, the length is not known yet; -1: fewer bytes than the format
    ''' field announces; -2: a whole frame is in.
    ''' </summary>
    Public Shared Function CheckIncomingData(ByVal bytes() As Byte) As Integer
        If bytes.Length < 3 Then Return -3
        If bytes.Length < frameLength(bytes) + 2 Then Return -1
        Return -2
    End Function

    Private Shared Function frameLength(ByVal bytes() As Byte) As Integer
        Return ((bytes(1) And &H7) << 8) Or bytes(2)
    End Function

    Private Function controlByte() As Byte
        Dim pf As Integer = If(PollFinal, &H10, 0)
        Dim nr As Integer = (ReceiveSequenceNr And &H7) << 5
        Select Case Kind
            Case FrameKind.I
                Return CByte(nr Or pf Or ((SendSequenceNr And &H7) << 1))
            Case FrameKind.RR
                Return CByte(nr Or pf Or &H1)
            Case FrameKind.RNR
                Return CByte(nr Or pf Or &H5)
            Case FrameKind.SNRM
                Return CByte(&H83 Or pf)
            Case FrameKind.DISC
                Return CByte(&H43 Or pf)
            Case FrameKind.UA
                Return CByte(&H63 Or pf)
            Case Else ' DM
                Return CByte(&HF Or pf)
        End Select
    End Function

    Private Sub readControl(ByVal control As Byte)
        PollFinal = (control And &H10) <> 0
        If (control And &H1) = 0 Then
            Kind = FrameKind.I
            SendSequenceNr = CByte((control >> 1) And &H7)
            ReceiveSequenceNr = CByte((control >> 5) And &H7)
        ElseIf (control And &H3) = &H1 Then
            Select Case control And &HF
                Case &H1
                    Kind = FrameKind.RR
                Case &H5
                    Kind = FrameKind.RNR
                Case Else
                    Throw New Exception("Unsupported HDLC control field " & control.ToString("X2"))
            End Select
            ReceiveSequenceNr = CByte((control >> 5) And &H7)
        Else
            Select Case control And &HEF
                Case &H83
                    Kind = FrameKind.SNRM
                Case &H43
                    Kind = FrameKind.DISC
                Case &H63
                    Kind = FrameKind.UA
                Case &HF
                    Kind = FrameKind.DM
                Case Else
                    Throw New Exception("Unsupported HDLC control field " & control.ToString("X2"))
            End Select
        End If
    End Sub

    Private Shared Sub addAddress(ByVal bytes As List(Of Byte), ByVal address As FrameAddress)
        Select Case address.Size
            Case 2
                bytes.Add(CByte((address.Upper And &H7F) << 1))
                bytes.Add(CByte(((address.Lower And &H7F) << 1) Or 1))
            Case 4
                bytes.Add(CByte(((address.Upper >> 7) And &H7F) << 1))
                bytes.Add(CByte((address.Upper And &H7F) << 1))
                bytes.Add(CByte(((address.Lower >> 7) And &H7F) << 1))
                bytes.Add(CByte(((address.Lower And &H7F) << 1) Or 1))
            Case Else
                bytes.Add(CByte(((address.Upper And &H7F) << 1) Or 1))
        End Select
    End Sub

    ''' <summary>
    ''' Reads an address from index (left after it); it ends at the first byte with bit 0 set.
    ''' </summary>
    Private Shared Function readAddress(ByVal bytes() As Byte, ByRef index As Integer, ByVal limit As Integer) As FrameAddress
        Dim start As Integer = index
        Do
            If index >= limit Then Throw New Exception("Illegal HDLC address")
            index += 1
        Loop Until (bytes(index - 1) And &H1) = 1
        Dim part(index - start - 1) As Integer
        For i As Integer = 0 To part.Length - 1
            part(i) = bytes(start + i) >> 1
        Next
        Select Case part.Length
            Case 1
                Return New FrameAddress(CUShort(part(0)), 0, 1)
            Case 2
                Return New FrameAddress(CUShort(part(0)), CUShort(part(1)), 2)
            Case 4
                Return New FrameAddress(CUShort((part(0) << 7) Or part(1)), CUShort((part(2) << 7) Or part(3)), 4)
            Case Else
                Throw New Exception("Illegal HDLC address length " & part.Length)
        End Select
    End Function

    ''' <summary>
    ''' Appends the CRC of everything after the opening flag.
    ''' </summary>
    Private Shared Sub addCrc(ByVal bytes As List(Of Byte))
        Dim crc As Integer = crc16(bytes, 1, bytes.Count - 1)
        bytes.Add(CByte(crc And &HFF))
        bytes.Add(CByte(crc >> 8))
    End Sub

    Private Shared Sub checkCrc(ByVal bytes() As Byte, ByVal index As Integer, ByVal name As String)
        Dim crc As Integer = crc16(bytes, 1, index - 1)
        If bytes(index) <> (crc And &HFF) OrElse bytes(index + 1) <> (crc >> 8) Then
            Throw New Exception("Wrong HDLC " & name)
        End If
    End Sub

    ''' <summary>
    ''' CRC-16/X.25: reflected polynomial 0x8408, initial value and final XOR FFFF.
    ''' </summary>
    Private Shared Function crc16(ByVal bytes As IList(Of Byte), ByVal start As Integer, ByVal count As Integer) As Integer
        Dim crc As Integer = &HFFFF
        For i As Integer = start To start + count - 1
            crc = crc Xor bytes(i)
            For bit As Integer = 0 To 7
                If (crc And 1) <> 0 Then
                    crc = (crc >> 1) Xor &H8408
                Else
                    crc >>= 1
                End If
            Next
        Next
        Return crc Xor &HFFFF
    End Function

End Class

End Namespace
