' Reads and writes the release response as a structure starting with 63. It holds an optional
' reason under tag 80 and optional user information, an octet string under tag BE and then 04.
' Parsing drops the length byte and reads tagged fields until the list is empty, so it consumes
' all remaining bytes. Bytes fills in the length byte last, once the body is known.
Namespace Driver.Cosem
Class ReleaseResponse
    Inherits PDU

    Private mReason As ReleaseResponseReason
    Private mUserInformation As OctetString

    Public Sub New()
        mType = PduType.ReleaseResponse
    End Sub
    Public Sub New(ByVal bytes As List(Of Byte))

        ' Sets the PDU type before the tagged fields are read.
        Me.New()

        ' GetFromBytes has taken the PDU type: bytes(0) is the one-byte total length
        bytes.RemoveAt(0)

        ' An unknown tag at either level throws PduException, and a repeated tag overwrites the
        ' earlier field.
        While bytes.Count > 0
            Dim tag As Byte = bytes.Item(0)
            bytes.RemoveAt(0)
            Select Case tag
                Case &H80
                    mReason = New ReleaseResponseReason(bytes)
                Case &HBE
                    ' The byte after BE is its length and is skipped. The 04 tag is then checked
                    ' and removed before the octet string is read.
                    bytes.RemoveAt(0)
                    Dim t2 As Byte = bytes.Item(0)
                    bytes.RemoveAt(0)
                    Select Case t2
                        Case &H4
                            mUserInformation = New OctetString(bytes)
                        Case Else
                            ' Se il tag non e' conosciuto solleva eccezione
                            Throw New PduException("ReleaseResponse: Unexpected tag 2 - " & t2.ToString)
                    End Select
                Case Else
                    ' Se il tag non e' conosciuto solleva eccezione
                    Throw New PduException("ReleaseResponse: Unexpected tag 1 " & tag.ToString)
            End Select
        End While
    End Sub

    Overrides ReadOnly Property Bytes As List(Of Byte)
        Get
            Dim byteArray As New List(Of Byte)
            With byteArray
                .Add(&H63)
                .Add(&H0)   ' riservato per la lunghezza
                If Not (Reason Is Nothing) Then
                    .Add(&H80)
                    .AddRange(Reason.Bytes)
                End If
                If Not (UserInformation Is Nothing) Then
                    .Add(&HBE)
                    ' The inner length counts the 04 tag plus the octet string bytes.
                    .Add(UserInformation.Bytes.Count + 1)
                    .Add(&H4)
                    .AddRange(UserInformation.Bytes)
                End If
                ' The length counts everything after the first two bytes and is a single byte, so
                ' the body must stay within 255 bytes. With neither field set the result is 63 00.
                byteArray.Item(1) = (byteArray.Count - 2)
            End With
            Return byteArray
        End Get
    End Property

    Public Property Reason() As ReleaseResponseReason
        Get
            Return mReason
        End Get
        Set(ByVal value As ReleaseResponseReason)
            mReason = value
        End Set
    End Property

    Public Property UserInformation() As OctetString
        Get
            Return mUserInformation
        End Get
        Set(ByVal value As OctetString)
            mUserInformation = value
        End Set
    End Property
End Class
End Namespace
