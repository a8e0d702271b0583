' Holds the HDLC link parameters (maximum information field length and window size, each for
' receive and transmit) and converts them to and from the byte block carried in SNRM and UA
' frames. The first constructor takes the values to request, and the second parses a UA
' information field. The parser starts from the field defaults and overwrites each parameter it
' finds. Bytes encodes the block that HdlcProtocol appends to SNRM. The decoder reads the same
' layout: three header bytes, then tag-length-value items from the fourth byte on.
Imports Landador.Extensions

Namespace Driver.DataLink

Friend Class HdlcNegotiation

    ' default values
    Private mMaxInfoFieldLengthReceive As UInt16 = 128
    ''' <summary>
    ''' These defaults survive in a decoded object for any parameter the UA omits, so such an object
    ''' still reports 128 and 1 rather than zero.
    ''' </summary>
    Private mMaxInfoFieldLengthTransmit As UInt16 = 128
    Private mWindowSizeReceive As UInt32 = 1
    Private mWindowSizeTransmit As UInt32 = 1
    ''' <summary>
    ''' Setup version 0 encodes the information field lengths in one byte, and any other version
    ''' uses two bytes.
    ''' </summary>
    Private mSetupVersion As Integer
    ''' <summary>
    ''' When False, Bytes returns an empty list and ToString reports "none".
    ''' </summary>
    Private mUseFrameSize As Boolean

#Region " Constructors "

    ''' <summary>
    ''' Copies the requested values unchanged, with no range check against HdlcProtocol's limits.
    ''' </summary>
    Public Sub New(ByVal setupVersion As Integer, ByVal useFrameSize As Boolean, _
        ByVal maxInfoFieldLengthReceive As UInt16, ByVal maxInfoFieldLengthTransmit As UInt16, _
        ByVal windowSizeReceive As UInt32, ByVal windowSizeTransmit As UInt32)
        mSetupVersion = setupVersion
        mUseFrameSize = useFrameSize
        mMaxInfoFieldLengthReceive = maxInfoFieldLengthReceive
        mMaxInfoFieldLengthTransmit = maxInfoFieldLengthTransmit
        mWindowSizeReceive = windowSizeReceive
        mWindowSizeTransmit = windowSizeTransmit
    End Sub

    ' decode UA Response
    Public Sub New(ByVal bytes As List(Of Byte))
        ' bytes is the whole UA information field. Any failure, including an index past the end of
        ' the list, is replaced by one generic exception, so the original message is lost.
        Try
            mUseFrameSize = True ' Always used
            ' Identificare il setup version da utilizzare
            If (bytes(2) = &H12) OrElse (bytes(2) = &HC) Then
                ' Setup Version 0
                mSetupVersion = 0
            Else
                ' Setup Version 1
                mSetupVersion = 1
            End If
            ' Read optional data
            Dim numBytes As Integer = bytes.Count
            ' Parameters start after the three header bytes. The third byte chose the setup
            ' version above: &H12 or &HC means version 0, and any other value means version 1.
            Dim index As Integer = 3
            ' Each pass must leave index on the next tag. readDataInteger and the Else branch both
            ' advance past tag, length and value.
            While index < numBytes
                Select Case bytes(index)
                    Case &H5 ' max info field length receive
                        ' A four-byte value above 65535 makes CUShort throw, which ends up as the
                        ' generic exception.
                        mMaxInfoFieldLengthReceive = CUShort(readDataInteger(bytes, index))
                    Case &H6 ' max info field length transmit
                        mMaxInfoFieldLengthTransmit = CUShort(readDataInteger(bytes, index))
                    Case &H7 ' window size receive
                        mWindowSizeReceive = readDataInteger(bytes, index)
                    Case &H8 ' window size transmit
                        mWindowSizeTransmit = readDataInteger(bytes, index)
                    Case Else ' unknown parameter: skip tag, length and value
                        ' Unknown tag: step onto its length byte, then past the length byte and
                        ' the value. For example, a tag at 3 with length 2 moves index to 4 and
                        ' then to 7.
                        index += 1
                        index += 1 + CInt(bytes(index))
                End Select
            End While
        Catch ex As Exception
            Throw New Exception("Illegal UA data!!")
        End Try
    End Sub

    ''' <summary>
    ''' Called with index on a tag byte. It reads the length byte that follows and decodes a
    ''' most-significant-first value of 1, 2 or 4 bytes, then leaves index on the byte after the
    ''' value. For example, a tag at 3 followed by 02 07 EE yields &amp;H07EE = 2030 with index 7.
    ''' </summary>
    Private Function readDataInteger(ByVal bytes As List(Of Byte), ByRef index As Integer) As UInt32
        Dim result As UInt32 = 0
        index += 1
        Select Case bytes(index)
            Case &H1
                index += 1
                result = bytes(index)
            Case &H2
                index += 1
                result = CUInt(bytes(index))
                result = result << 8
                index += 1
                result += bytes(index)
            Case &H4
                index += 1
                result = CUInt(bytes(index))
                result = result << 24
                index += 1
                result += CUInt(bytes(index)) << 16
                index += 1
                result += CUInt(bytes(index)) << 8
                index += 1
                result += CUInt(bytes(index))
            ' Any other length is skipped and the result stays 0, which HdlcProtocol treats as
            ' "not negotiated".
            Case Else
                index += CInt(bytes(index))
        End Select
        index += 1
        Return result
    End Function

#End Region

#Region " Public Properties "

    Public Property SetupVersion() As Integer
        Get
            Return mSetupVersion
        End Get
        Set(ByVal value As Integer)
            mSetupVersion = value
        End Set
    End Property

    Public Property UseFrameSize() As Boolean
        Get
            Return mUseFrameSize
        End Get
        Set(ByVal value As Boolean)
            mUseFrameSize = value
        End Set
    End Property

    Public Property MaxInfoFieldLengthReceive() As UInt16
        Get
            Return mMaxInfoFieldLengthReceive
        End Get
        Set(ByVal value As UInt16)
            mMaxInfoFieldLengthReceive = value
        End Set
    End Property

    Public Property MaxInfoFieldLengthTransmit() As UInt16
        Get
            Return mMaxInfoFieldLengthTransmit
        End Get
        Set(ByVal value As UInt16)
            mMaxInfoFieldLengthTransmit = value
        End Set
    End Property

    Public Property WindowSizeReceive() As UInt32
        Get
            Return mWindowSizeReceive
        End Get
        Set(ByVal value As UInt32)
            mWindowSizeReceive = value
        End Set
    End Property

    Public Property WindowSizeTransmit() As UInt32
        Get
            Return mWindowSizeTransmit
        End Get
        Set(ByVal value As UInt32)
            mWindowSizeTransmit = value
        End Set
    End Property

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' Produces the block in the layout the UA decoder reads. The tags are mirrored between the
    ''' two: here &amp;H5 carries transmit and &amp;H6 receive, while the decoder stores &amp;H5 as
    ''' receive and &amp;H6 as transmit. &amp;H7 and &amp;H8 are mirrored the same way.
    ''' </summary>
    Public Function Bytes() As List(Of Byte)
        Dim result As New List(Of Byte)
        If mUseFrameSize Then
            With result
                ' FormatIdentifier
                .Add(&H81)
                ' GroupIdentifierLength
                .Add(&H80)
                If mSetupVersion = 0 Then
                    ' GroupIdentifier
                    .Add(&H12)
                    ' GroupParameter - SN SetupVersion 0
                    ' max info field length transmit
                    .Add(&H5)
                    .Add(&H1)
                    ' Version 0 sends only the low byte, so a length above 255 is cut; for
                    ' example, 300 goes out as 44.
                    .Add(mMaxInfoFieldLengthTransmit.LoByte)
                    ' max info field length receive
                    .Add(&H6)
                    .Add(&H1)
                    .Add(mMaxInfoFieldLengthReceive.LoByte)
                Else
                    ' GroupIdentifier
                    .Add(&H14)
                    ' GroupParameter - SN SetupVersion 1
                    ' max info field length transmit
                    .Add(&H5)
                    ' Version 1 sends two bytes, high first, matching the two-byte branch of
                    ' readDataInteger.
                    .Add(&H2)
                    .Add(mMaxInfoFieldLengthTransmit.HiByte)
                    .Add(mMaxInfoFieldLengthTransmit.LoByte)
                    ' max info field length receive
                    .Add(&H6)
                    .Add(&H2)
                    .Add(mMaxInfoFieldLengthReceive.HiByte)
                    .Add(mMaxInfoFieldLengthReceive.LoByte)
                End If
                ' window size transmit
                .Add(&H7)
                .Add(&H4)
                ' BitConverter yields host byte order. On a little-endian host the reversal gives
                ' the most-significant-first order that the four-byte branch of readDataInteger
                ' decodes.
                Dim data() As Byte = System.BitConverter.GetBytes(mWindowSizeTransmit)
                Array.Reverse(data)
                .AddRange(data)
                ' window size receive
                .Add(&H8)
                .Add(&H4)
                data = System.BitConverter.GetBytes(mWindowSizeReceive)
                Array.Reverse(data)
                .AddRange(data)
            End With
        End If
        Return result
    End Function

    Public Overrides Function ToString() As String
        If mUseFrameSize Then
            With New System.Text.StringBuilder
                .AppendLine("HDLC Parameter Negotiation:")
                .AppendLine("- Setup Version: " & mSetupVersion)
                ' Zero lengths are left out of the text, while both window sizes are always
                ' printed.
                If mMaxInfoFieldLengthTransmit > 0 Then .AppendLine("- Frame Size Length - Transmit: " & CStr(CUInt(mMaxInfoFieldLengthTransmit)))
                If mMaxInfoFieldLengthReceive > 0 Then .AppendLine("- Frame Size Length - Receive: " & CStr(CUInt(mMaxInfoFieldLengthReceive)))
                .AppendLine("- Window Size - Transmit: " & mWindowSizeTransmit)
                .Append("- Window Size - Receive: " & mWindowSizeReceive)
                Return .ToString
            End With
        Else
            Return "HDLC Parameter Negotiation: none"
        End If
    End Function

#End Region

End Class

End Namespace
