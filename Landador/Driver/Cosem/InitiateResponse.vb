' Holds the initiate response: an optional negotiated quality of service, then the negotiated DLMS
' version, conformance, maximum PDU size and VAA name. The parsing constructor reads these in the
' same order Bytes writes them, starting at the quality-of-service flag. Bytes also writes a
' leading 08. The default constructor sets only the PDU type, so all fields start as Nothing.
Imports System.Text

Namespace Driver.Cosem
Class InitiateResponse
    Inherits PDU

    Private mNegotiatedConformance As Conformance
    Private mNegotiatedDlmsVersionNumber As TypeUnsigned8
    Private mNegotiatedMaxPduSize As TypeUnsigned16
    Private mNegotiatedQualityOfService As TypeInteger8
    Private mVaaName As ObjectName

    ''' <summary>
    ''' The version, conformance, maximum PDU size and VAA name must all be set before Bytes is
    ''' read, because Bytes uses each of them without a Nothing check.
    ''' </summary>
    Public Sub New()
        mType = PduType.InitiateResponse
    End Sub
    Public Sub New(ByVal bytes As List(Of Byte))

        Me.New()
        ' se il valore negotiated_quality_of_service è 00, allora non è presente.
        Dim b1 As Byte = bytes.Item(0)
        bytes.RemoveAt(0)
        ' A flag of 0 means no quality of service follows and the field stays Nothing. Any other
        ' value means an 8-bit integer follows.
        If b1 <> 0 Then
            mNegotiatedQualityOfService = New TypeInteger8(bytes)
        End If

        ' The mandatory fields come next in a fixed order from the same list, so each parser must
        ' leave the list at the start of the next field.
        mNegotiatedDlmsVersionNumber = New TypeUnsigned8(bytes)

        mNegotiatedConformance = New Conformance(bytes)

        mNegotiatedMaxPduSize = New TypeUnsigned16(bytes)

        mVaaName = New ObjectName(bytes)

    End Sub

    ''' <summary>
    ''' Only quality of service is optional. When it is absent the output is 08 00, then the
    ''' version, conformance, maximum size and VAA name bytes.
    ''' </summary>
    Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim byteArray As New List(Of Byte)
            With byteArray
                .Add(&H8)
                If Not (mNegotiatedQualityOfService Is Nothing) Then
                    .Add(&H1)
                    .AddRange(mNegotiatedQualityOfService.Bytes)
                Else
                    .Add(0)
                End If
                .AddRange(mNegotiatedDlmsVersionNumber.Bytes)
                .AddRange(mNegotiatedConformance.Bytes)
                .AddRange(mNegotiatedMaxPduSize.Bytes)
                .AddRange(mVaaName.Bytes)
            End With

            Return byteArray
        End Get
    End Property

    Public Property NegotiatedConformance() As Conformance
        Get
            Return mNegotiatedConformance
        End Get
        Set(ByVal value As Conformance)
            mNegotiatedConformance = value
        End Set
    End Property

    Public Property NegotiatedDlmsVersionNumber() As TypeUnsigned8
        Get
            Return mNegotiatedDlmsVersionNumber
        End Get
        Set(ByVal value As TypeUnsigned8)
            mNegotiatedDlmsVersionNumber = value
        End Set
    End Property

    Public Property NegotiatedMaxPduSize() As TypeUnsigned16
        Get
            Return mNegotiatedMaxPduSize
        End Get
        Set(ByVal value As TypeUnsigned16)
            mNegotiatedMaxPduSize = value
        End Set
    End Property

    Public Property NegotiatedQualityOfService() As TypeInteger8
        Get
            Return mNegotiatedQualityOfService
        End Get
        Set(ByVal value As TypeInteger8)
            mNegotiatedQualityOfService = value
        End Set
    End Property

    Public Property VaaName() As ObjectName
        Get
            Return mVaaName
        End Get
        Set(ByVal value As ObjectName)
            mVaaName = value
        End Set
    End Property


    Public Overrides Function ToString() As String
        Dim s As New StringBuilder
        s.AppendLine(Misc.MemberToString("NegotiatedQualityOfService", mNegotiatedQualityOfService))
        s.AppendLine(Misc.MemberToString("NegotiatedDlmsVersionNumber", mNegotiatedDlmsVersionNumber))
        s.AppendLine(Misc.MemberToString("NegotiatedConformance", mNegotiatedConformance))
        s.AppendLine(Misc.MemberToString("NegotiatedMaxPduSize", mNegotiatedMaxPduSize))
        s.Append(Misc.MemberToString("VaaName", mVaaName))

        Return s.ToString
    End Function

End Class
End Namespace
