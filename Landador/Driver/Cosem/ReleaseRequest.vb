Namespace Driver.Cosem
''' <summary>
''' Release request, type 0x62: same layout as the release response, with optional 0x80 reason and
''' 0xBE user-information fields after a one-byte length.
''' </summary>
Class ReleaseRequest
    Inherits PDU

    Private mReason As ReleaseRequestReason
    Private mUserInformation As OctetString

    Public Sub New()
        mType = PduType.ReleaseRequest
    End Sub
    ''' <summary>
    ''' Consumes the whole list. GetFromBytes has taken the PDU type, so the first byte is dropped as the length, then
    ''' tagged fields are read until nothing is left.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        ' bytes(0) is the one-byte total length
        bytes.RemoveAt(0)

        While bytes.Count > 0
            Dim tag As Byte = bytes.Item(0)
            bytes.RemoveAt(0)
            Select Case tag
                Case &H80
                    mReason = New ReleaseRequestReason(bytes)
                ' The byte after 0xBE is the wrapper length and is skipped, not checked. The inner
                ' tag must be 0x04.
                Case &HBE
                    bytes.RemoveAt(0)
                    Dim t2 As Byte = bytes.Item(0)
                    bytes.RemoveAt(0)
                    Select Case t2
                        Case &H4
                            mUserInformation = New OctetString(bytes)
                        Case Else
                            ' Se il tag non e' conosciuto solleva eccezione
                            Throw New PduException("ReleaseRequest: Unexpected tag 2 - " & t2.ToString)
                    End Select
                Case Else
                    ' Se il tag non e' conosciuto solleva eccezione
                    Throw New PduException("ReleaseRequest: Unexpected tag 1 " & tag.ToString)
            End Select
        End While
    End Sub


    Overrides ReadOnly Property Bytes As List(Of Byte)
        Get
            Dim byteArray As New List(Of Byte)
            With byteArray
                .Add(&H62)
                .Add(&H0)   ' riservato per la lunghezza
                If Not (Reason Is Nothing) Then
                    .Add(&H80)
                    .AddRange(Reason.Bytes)
                End If

                If Not (UserInformation Is Nothing) Then
                    .Add(&HBE)
                    .Add(UserInformation.Bytes.Count + 1)
                    .Add(&H4)
                    .AddRange(UserInformation.Bytes)
                End If

                ' The length is written only after the body is complete and counts every byte
                ' after the first two. Tags must stay before this line to be counted.
                byteArray.Item(1) = (byteArray.Count - 2)
            End With

            Return byteArray
        End Get
    End Property

    Public Property Reason() As ReleaseRequestReason
        Get
            Return mReason
        End Get
        Set(ByVal value As ReleaseRequestReason)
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
