' Builds and parses the initiate request: three optional fields, each preceded by a flag byte,
' then the DLMS version, the conformance block and the maximum PDU size. A new request proposes
' version 6, a 24-bit conformance with all bits off and a maximum PDU size of 0. The parsing
' constructor reads the fields in the same order Bytes writes them. It starts at the first flag,
' so the leading 01 written by Bytes is not read here.
Imports System.Text

Namespace Driver.Cosem
Class InitiateRequest
    Inherits PDU

    ''' <summary>
    ''' Optional fields stay Nothing when absent, and Bytes then writes a 0 flag for them.
    ''' </summary>
    Private mDedicatedKey As OctetString = Nothing
    Private mResponseAllowed As TypeBoolean = Nothing
    Private mProposedQualityOfService As TypeInteger8 = Nothing
    Private mProposedDlmsVersionNumber As New TypeUnsigned8
    Private mProposedConformance As New Conformance(24)
    Private mProposedMaxPduSize As New TypeUnsigned16

    Public Sub New()
        mType = PduType.InitiateRequest
        mProposedDlmsVersionNumber.Value = 6
        mProposedMaxPduSize.Value = 0
    End Sub
    ''' <summary>
    ''' Each flag byte is removed. A non-zero flag means the value follows and is parsed from the
    ''' same list, while 0 leaves the field Nothing. The three mandatory values are then read in a
    ''' fixed order, so changing this order breaks round trips with Bytes.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim b1 As Byte = bytes.Item(0)
        bytes.RemoveAt(0)
        If b1 <> 0 Then
            mDedicatedKey = New OctetString(bytes)
        End If

        Dim b2 As Byte = bytes.Item(0)
        bytes.RemoveAt(0)
        If b2 <> 0 Then
            mResponseAllowed = New TypeBoolean(bytes)
        End If

        Dim b3 As Byte = bytes.Item(0)
        bytes.RemoveAt(0)
        If b3 <> 0 Then
            mProposedQualityOfService = New TypeInteger8(bytes)
        End If

        mProposedDlmsVersionNumber = New TypeUnsigned8(bytes)

        mProposedConformance = New Conformance(bytes)

        mProposedMaxPduSize = New TypeUnsigned16(bytes)

    End Sub

    ''' <summary>
    ''' For a new request with no optional fields, the output starts 01 00 00 00. It is followed by
    ''' the version bytes, the conformance bytes starting with 5F 1F, and the maximum PDU size
    ''' bytes.
    ''' </summary>
    Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim byteArray As New List(Of Byte)
            With byteArray
                .Add(&H1)   ' Initiate rq
                If Not (mDedicatedKey Is Nothing) Then
                    .Add(&H1)
                    .AddRange(mDedicatedKey.Bytes)
                Else
                    .Add(0)
                End If
                If Not (mResponseAllowed Is Nothing) Then
                    .Add(&H1)
                    .AddRange(mResponseAllowed.Bytes)
                Else
                    .Add(0)
                End If
                If Not (mProposedQualityOfService Is Nothing) Then
                    .Add(&H1)
                    .AddRange(mProposedQualityOfService.Bytes)
                Else
                    .Add(0)
                End If
                .AddRange(mProposedDlmsVersionNumber.Bytes)
                .AddRange(mProposedConformance.Bytes)
                .AddRange(mProposedMaxPduSize.Bytes)

            End With
            Return byteArray
        End Get
    End Property

    Public Property DedicatedKey() As OctetString
        Get
            Return mDedicatedKey
        End Get
        Set(ByVal value As OctetString)
            mDedicatedKey = value
        End Set
    End Property

    Public Property ResponseAllowed() As TypeBoolean
        Get
            Return mResponseAllowed
        End Get
        Set(ByVal value As TypeBoolean)
            mResponseAllowed = value
        End Set
    End Property


    Public Property ProposedQualityOfService() As TypeInteger8
        Get
            Return mProposedQualityOfService
        End Get
        Set(ByVal value As TypeInteger8)
            mProposedQualityOfService = value
        End Set
    End Property

    ''' <summary>
    ''' The setter is private, so outside code changes the version only through the object returned
    ''' here.
    ''' </summary>
    Public Property ProposedDlmsVersionNumber() As TypeUnsigned8
        Get
            Return mProposedDlmsVersionNumber
        End Get
        Private Set(ByVal value As TypeUnsigned8)
            mProposedDlmsVersionNumber = value
        End Set
    End Property

    Public Property ProposedConformance() As Conformance
        Get
            Return mProposedConformance
        End Get
        Set(ByVal value As Conformance)
            mProposedConformance = value
        End Set
    End Property

    Public Property ProposedMaxPduSize() As TypeUnsigned16
        Get
            Return mProposedMaxPduSize
        End Get
        Private Set(ByVal value As TypeUnsigned16)
            mProposedMaxPduSize = value
        End Set
    End Property

    ''' <summary>
    ''' Prints one line per field, with no line break after the last.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim s As New StringBuilder
        s.AppendLine(Misc.MemberToString("DedicatedKey", mDedicatedKey))
        s.AppendLine(Misc.MemberToString("ResponseAllowed", mResponseAllowed))
        s.AppendLine(Misc.MemberToString("ProposedQualityOfService", mProposedQualityOfService))
        s.AppendLine(Misc.MemberToString("ProposedDlmsVersionNumber", mProposedDlmsVersionNumber))
        s.AppendLine(Misc.MemberToString("ProposedConformance", mProposedConformance))
        s.Append(Misc.MemberToString("ProposedMaxPduSize", mProposedMaxPduSize))
        Return s.ToString
    End Function

End Class
End Namespace
