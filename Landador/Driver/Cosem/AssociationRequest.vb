' Builds and parses the association request PDU that opens a connection to a device, as a sequence
' of BER-tagged fields. The first constructor fills the fields from the settings of the
' Dispositivo it is given, choosing the mechanism, challenge, context name and key; the second
' rebuilds them from received bytes. Bytes writes the fields back out in a fixed tag order and
' takes the user information through UserInformation, which wraps the InitiateRequest in a GloPdu
' when the device is ciphered. mGloPdu is shared by the parser, UserInformation and ToString, and
' each of them may replace it.
Imports System.Text
Imports Landador.Extensions
Imports Landador.Risorse

Namespace Driver.Cosem


    Friend Class AssociationRequest
        Inherits PDU

        ''' <summary>
        ''' Context-specific BER tags of the request fields; the parser switches on them and Bytes
        ''' writes them. Values with bit &amp;H20 set (&amp;HA1, &amp;HA2, &amp;HA3, &amp;HA6,
        ''' &amp;HAC, &amp;HBE) mark constructed fields whose content sits inside an inner universal
        ''' tag, while &amp;H80, &amp;H8A and &amp;H8B are primitive.
        ''' </summary>
        Private Enum ARType As Byte
            ProtocolVersion = &H80
            ApplicationContextName = &HA1
            CalledAPTitle = &HA2
            CalledAEQualifier = &HA3
            CallingAPTitle = &HA6
            ACSERequirement = &H8A
            MechanismName = &H8B
            CallingAuthenticationValue = &HAC
            UserInformation = &HBE
        End Enum

        ''' <summary>
        ''' Bytes leaves out each field that is Nothing, except the application context name and the
        ''' user information, whose absence makes Bytes throw.
        ''' </summary>
        Private mApplicationContextName As ApplicationContextName
        Private mCalledAPTitle As APTitle
        Private mCallingAPTitle As APTitle
        Private mCallingAuthenticationValue As AuthenticationValue
        Private mMechanismName As MechanismName
        Private mProtocolVersion As ProtocolVersion
        Private mSenderACSERequirements As AcseRequirement
        ''' <summary>
        ''' mInitiateRequest is the plain user-information payload; mGloPdu holds its ciphered
        ''' wrapper, set when parsing or on each read of UserInformation, and by ToString.
        ''' </summary>
        Private mInitiateRequest As InitiateRequest
        Private mGloPdu As GloPdu

        Public Property ApplicationContextName() As ApplicationContextName
            Get
                Return mApplicationContextName
            End Get
            Set(ByVal value As ApplicationContextName)
                mApplicationContextName = value
            End Set
        End Property

        Public Property CalledAPTitle() As APTitle
            Get
                Return mCalledAPTitle
            End Get
            Set(ByVal value As APTitle)
                mCalledAPTitle = value
            End Set
        End Property

        Public Property CallingAPTitle() As APTitle
            Get
                Return mCallingAPTitle
            End Get
            Set(ByVal value As APTitle)
                mCallingAPTitle = value
            End Set
        End Property

        Public Property CallingAuthenticationValue() As AuthenticationValue
            Get
                Return mCallingAuthenticationValue
            End Get
            Set(ByVal value As AuthenticationValue)
                mCallingAuthenticationValue = value
            End Set
        End Property

        Public Property MechanismName() As MechanismName
            Get
                Return mMechanismName
            End Get
            Set(ByVal value As MechanismName)
                mMechanismName = value
            End Set
        End Property

        Public Property ProtocolVersion() As ProtocolVersion
            Get
                Return mProtocolVersion
            End Get
            Set(ByVal value As ProtocolVersion)
                mProtocolVersion = value
            End Set
        End Property

        Public Property SenderACSERequirements() As AcseRequirement
            Get
                Return mSenderACSERequirements
            End Get
            Set(ByVal value As AcseRequirement)
                mSenderACSERequirements = value
            End Set
        End Property

        ''' <summary>
        ''' Returns the payload for the user-information field: Nothing when there is no
        ''' InitiateRequest, otherwise the request itself or, on a ciphered device, a GloPdu built
        ''' from its bytes.
        ''' </summary>
        Public ReadOnly Property UserInformation() As BerPDU
            Get
                If mInitiateRequest Is Nothing Then
                    Return Nothing
                Else
                    If mDisp.IsCiphered Then
                        ' Each read builds a new GloPdu and stores it in mGloPdu, replacing any
                        ' parsed one; Bytes reads this property three times.
                        mGloPdu = New GloPdu(mDisp, PduType.InitiateRequest)
                        mGloPdu.ValueDecrypted = mInitiateRequest.Bytes
                        Return New BerPDU(mGloPdu)
                    Else
                        Return New BerPDU(mInitiateRequest)
                    End If
                End If


            End Get
        End Property

        Public Property InitiateRequest() As InitiateRequest
            Get
                Return mInitiateRequest
            End Get
            Set(ByVal value As InitiateRequest)
                mInitiateRequest = value
            End Set
        End Property


        ''' <summary>
        ''' Builds an outgoing request from the device settings. The device's invocation counter
        ''' goes on from the previous association, so no nonce repeats under the same key.
        ''' </summary>
        Public Sub New(ByVal disp As Dispositivo)
            MyBase.New(disp)
            mType = PduType.AssociationRequest
            ' The InitiateRequest and an LN context name are created first, so the code below can
            ' set their members through the properties.
            mInitiateRequest = New InitiateRequest()
            mApplicationContextName = New ApplicationContextName()
            mApplicationContextName.Value = BerObjectIdentifier.ObjectIdentifierValue.LN
            ' ProtocolVersion is sent only when the device asks for it; otherwise the field stays
            ' Nothing and Bytes leaves it out.
            If disp.UseProtocolVersion Then
                mProtocolVersion = New ProtocolVersion()
                mProtocolVersion.BitVersion = True
            End If
            ' LOW_SECURITY sends the stored secret as the authentication value. GMAC and every
            ' other level except NO_SECURITY send a new client-to-server challenge instead.
            ' NO_SECURITY leaves the mechanism, value and ACSE requirements all Nothing, so none
            ' of them is written.
            Select Case mDisp.Authentication
                Case AuthenticationType.LOW_SECURITY
                    MechanismName = New MechanismName(AuthenticationType.LOW_SECURITY)
                    CallingAuthenticationValue = New AuthenticationValue(mDisp.AuthenticationValue)
                    SenderACSERequirements = New AcseRequirement()
                    SenderACSERequirements.BitAuthenticationFunctionalUnit = True

                Case AuthenticationType.HIGH_SECURITY_GMAC
                    MechanismName = New MechanismName(AuthenticationType.HIGH_SECURITY_GMAC)
                    ' The challenge is generated before CtoSChallenge is read, so the request
                    ' carries the new value and not an earlier one.
                    disp.GenerateChallenge()
                    CallingAuthenticationValue = New AuthenticationValue()
                    CallingAuthenticationValue.Value = disp.CtoSChallenge
                    SenderACSERequirements = New AcseRequirement()
                    SenderACSERequirements.BitAuthenticationFunctionalUnit = True
                    ' GMAC also sends the system title as the calling AP title; a ciphered device
                    ' sets it again below.
                    CallingAPTitle = New APTitle()
                    CallingAPTitle.Value = mDisp.SystemTitle.ToArray()
                Case AuthenticationType.NO_SECURITY
                ' Any level not matched above, HIGH_SECURITY included, is sent with the
                ' HIGH_SECURITY mechanism name.
                Case Else
                    MechanismName = New MechanismName(AuthenticationType.HIGH_SECURITY)
                    disp.GenerateChallenge()
                    CallingAuthenticationValue = New AuthenticationValue()
                    CallingAuthenticationValue.Value = disp.CtoSChallenge
                    SenderACSERequirements = New AcseRequirement()
                    SenderACSERequirements.BitAuthenticationFunctionalUnit = True
            End Select
            InitiateRequest.ProposedConformance = mDisp.Conformance
            InitiateRequest.ProposedMaxPduSize.Value = mDisp.MaxPduSize
            ' Overwrites the context name set at the top with logical (LN) or short (SN) name
            ' referencing, each with or without ciphering. Ciphered contexts also put a key into
            ' the InitiateRequest and the system title into the calling AP title.
            If mDisp.IsReferencingLN Then
                If mDisp.IsCiphered Then
                    ApplicationContextName.Value = BerObjectIdentifier.ObjectIdentifierValue.LN_WITH_CIPHERING
                    InitiateRequest.DedicatedKey = New OctetString()
                    ' Without a separate dedicated key, the block cipher key is sent in its place.
                    If mDisp.IsDedicatedKey Then
                        InitiateRequest.DedicatedKey.Value = mDisp.DedicatedKey.ToArray()
                    Else
                        InitiateRequest.DedicatedKey.Value = mDisp.BlockCipherKey.ToArray()
                    End If
                    Me.CallingAPTitle = New APTitle()
                    Me.CallingAPTitle.Value = Me.mDisp.SystemTitle.ToArray()
                Else
                    ApplicationContextName.Value = BerObjectIdentifier.ObjectIdentifierValue.LN
                End If
            Else
                If mDisp.IsCiphered Then
                    ApplicationContextName.Value = BerObjectIdentifier.ObjectIdentifierValue.SN_WITH_CIPHERING
                    InitiateRequest.DedicatedKey = New OctetString()
                    If mDisp.IsDedicatedKey Then
                        InitiateRequest.DedicatedKey.Value = mDisp.DedicatedKey.ToArray()
                    Else
                        InitiateRequest.DedicatedKey.Value = mDisp.BlockCipherKey.ToArray()
                    End If
                    Me.CallingAPTitle = New APTitle()
                    Me.CallingAPTitle.Value = Me.mDisp.SystemTitle.ToArray()

                Else
                    ApplicationContextName.Value = BerObjectIdentifier.ObjectIdentifierValue.SN
                End If
            End If

        End Sub

        Public Sub New(ByVal bytes As List(Of Byte), ByVal disp As Dispositivo)
            MyBase.New(disp)
            mType = PduType.AssociationRequest
            Dim expectedLen As Integer
            Dim unexpectedTag As Byte
            Dim berPdu As BerPDU
            ' The variable-length count is taken off the front of the list and must equal the
            ' bytes left, so a truncated or padded request is rejected before any field is read.
            expectedLen = Misc.DecodeVarLengthUnsignedInteger(bytes)
            If expectedLen <> bytes.Count Then Throw New PDUException(Me, TestiApp.BadNumberOfBytes)
            ' Each pass reads one tag byte and hands the shared list to the matching constructor,
            ' so the loop advances only by what that constructor removes. A tag with no Case is
            ' dropped, and the next byte is read as a tag.
            Do While bytes.Count > 0
                Dim tag As Byte = bytes(0)
                bytes.RemoveAt(0)

                Select Case tag
                    Case ARType.ProtocolVersion
                        mProtocolVersion = New ProtocolVersion(bytes)

                    Case ARType.ApplicationContextName
                        ' Wrapped fields: the outer length byte is dropped, the inner universal
                        ' tag is checked (&H06 here for an object identifier) and the member
                        ' constructor starts at the inner length. For A1 09 06 07 …, the 09 and 06
                        ' are removed and ApplicationContextName reads from 07.
                        bytes.RemoveAt(0) ' Remove total length byte
                        unexpectedTag = bytes(0)
                        bytes.RemoveAt(0)
                        If unexpectedTag <> &H6 Then Throw New PDUException(Me, TestiApp.UnexpectedTag.FormatWith(unexpectedTag.ToString))
                        mApplicationContextName = New ApplicationContextName(bytes)

                    Case ARType.CalledAPTitle
                        bytes.RemoveAt(0) ' Remove total length byte
                        unexpectedTag = bytes(0)
                        bytes.RemoveAt(0)
                        ' &H04 is the BER octet-string tag that wraps both AP titles and the user
                        ' information.
                        If unexpectedTag <> &H4 Then Throw New PDUException(Me, TestiApp.UnexpectedTag.FormatWith(unexpectedTag.ToString))

                        mCalledAPTitle = New APTitle(bytes)

                    Case ARType.CallingAPTitle
                        bytes.RemoveAt(0) ' Remove total length byte
                        unexpectedTag = bytes(0)
                        bytes.RemoveAt(0)
                        If unexpectedTag <> &H4 Then Throw New PDUException(Me, TestiApp.UnexpectedTag.FormatWith(unexpectedTag.ToString))

                        mCallingAPTitle = New APTitle(bytes)

                    Case ARType.CalledAEQualifier
                        ' The AE qualifier is not kept: the length byte and that many value bytes
                        ' are removed, so a length of 3 removes 4 bytes.
                        bytes.RemoveRange(0, bytes(0) + 1) ' Skip length byte and value bytes

                    Case ARType.ACSERequirement
                        mSenderACSERequirements = New AcseRequirement(bytes)

                    Case ARType.MechanismName
                        mMechanismName = New MechanismName(bytes)

                    Case ARType.CallingAuthenticationValue
                        bytes.RemoveAt(0) ' Remove total length byte
                        unexpectedTag = bytes(0)
                        bytes.RemoveAt(0)
                        ' The authentication value must arrive under inner tag &H80, the same byte
                        ' Bytes writes for it.
                        If unexpectedTag <> &H80 Then Throw New PDUException(Me, TestiApp.UnexpectedTag.FormatWith(unexpectedTag.ToString))

                        mCallingAuthenticationValue = New AuthenticationValue(bytes)

                    Case ARType.UserInformation


                        bytes.RemoveAt(0) ' Remove total length byte
                        unexpectedTag = bytes(0)
                        bytes.RemoveAt(0)
                        If unexpectedTag <> &H4 Then Throw New PDUException(Me, TestiApp.UnexpectedTag.FormatWith(unexpectedTag.ToString))

                        ' The user information holds either a plain InitiateRequest or a ciphered
                        ' PDU whose Type reports InitiateRequest; anything else is rejected.
                        berPdu = New BerPDU(bytes, mDisp)
                        If TypeOf berPdu.PDU Is InitiateRequest Then
                            mInitiateRequest = berPdu.PDU
                        Else
                            If berPdu.PDU.Type = PduType.InitiateRequest Then
                                mGloPdu = berPdu.PDU
                                ' The decrypted content must begin with the InitiateRequest tag
                                ' byte. That byte is removed from a new copy, so ValueDecrypted is
                                ' left unchanged, and the request is parsed from the rest.
                                If mGloPdu.ValueDecrypted(0) = PduType.InitiateRequest Then
                                    Dim l As New List(Of Byte)
                                    l.AddRange(mGloPdu.ValueDecrypted)
                                    l.RemoveAt(0)
                                    mInitiateRequest = New InitiateRequest(l)
                                Else
                                    Throw New PDUException(Me, TestiApp.BadPduInUserInformation)
                                End If
                            Else
                                Throw New PDUException(Me, TestiApp.BadPduInUserInformation)
                            End If
                        End If

                        berPdu = Nothing


                End Select

            Loop
        End Sub

        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                ' Writes the PDU tag and a placeholder length byte, then each field that is
                ' present. A wrapped field goes out as its tag, its content length, the inner tag
                ' and the content.
                Bytes = New List(Of Byte)
                With Bytes
                    .Add(PDU.PduType.AssociationRequest)
                    .Add(0)

                    If mProtocolVersion IsNot Nothing Then
                        .Add(ARType.ProtocolVersion)
                        .AddRange(mProtocolVersion.Bytes)
                    End If

                    If mApplicationContextName Is Nothing Then Throw New PDUException(Me, TestiApp.FieldMissing.FormatWith("ApplicationContextName"))
                    .Add(ARType.ApplicationContextName)
                    ' Count + 1 counts the &H06 inner tag byte together with the member's own
                    ' bytes.
                    .Add(mApplicationContextName.Bytes.Count + 1)
                    .Add(&H6)
                    .AddRange(mApplicationContextName.Bytes)

                    If mCalledAPTitle IsNot Nothing Then
                        .Add(ARType.CalledAPTitle)
                        .Add(mCalledAPTitle.Bytes.Count + 1)
                        .Add(&H4)
                        .AddRange(mCalledAPTitle.Bytes)
                    End If

                    If mCallingAPTitle IsNot Nothing Then
                        .Add(ARType.CallingAPTitle)
                        .Add(mCallingAPTitle.Bytes.Count + 1)
                        .Add(&H4)
                        .AddRange(mCallingAPTitle.Bytes)
                    End If

                    If mSenderACSERequirements IsNot Nothing Then
                        .Add(ARType.ACSERequirement)
                        .AddRange(mSenderACSERequirements.Bytes)
                    End If

                    If mMechanismName IsNot Nothing Then
                        .Add(ARType.MechanismName)
                        .AddRange(mMechanismName.Bytes)
                    End If

                    If mCallingAuthenticationValue IsNot Nothing Then
                        .Add(ARType.CallingAuthenticationValue)
                        .Add(mCallingAuthenticationValue.Bytes.Count + 1)
                        .Add(&H80)
                        .AddRange(mCallingAuthenticationValue.Bytes)
                    End If

                    ' UserInformation is read here for the check, again for the length and again
                    ' for the content; on a ciphered device each read builds a new GloPdu.
                    If UserInformation Is Nothing Then Throw New PDUException(Me, TestiApp.FieldMissing.FormatWith("UserInformation"))
                    .Add(ARType.UserInformation)
                    .Add(UserInformation.Bytes.Count + 1)
                    .Add(&H4)
                    .AddRange(UserInformation.Bytes)
                    ' Fills in the placeholder with the total minus the tag and length bytes, so
                    ' 60 bytes written gives 58. It is a single byte, so the content must stay
                    ' within 255 bytes.
                    Bytes.Item(1) = Bytes.Count - 2
                End With

            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As StringBuilder
            sb = New StringBuilder
            sb.AppendLine("AssociationRequest: ")
            sb.AppendLine(Misc.MemberToString("ProtocolVersion", mProtocolVersion))
            sb.AppendLine(Misc.MemberToString("ApplicationContextName", mApplicationContextName))
            sb.AppendLine(Misc.MemberToString("CalledAPTitle", mCalledAPTitle))
            sb.AppendLine(Misc.MemberToString("CallingAPTitle", mCallingAPTitle))
            sb.AppendLine(Misc.MemberToString("SenderACSERequirements", mSenderACSERequirements))
            sb.AppendLine(Misc.MemberToString("MechanismName", mMechanismName))
            sb.AppendLine(Misc.MemberToString("CallingAuthenticationValue", mCallingAuthenticationValue))


            sb.AppendLine("UserInformation: ")
            ' On a ciphered device with no wrapper yet, one is built from the InitiateRequest only
            ' for display; this sets mGloPdu as a side effect.
            If mDisp.IsCiphered Then
                If Me.mGloPdu Is Nothing Then
                    If mInitiateRequest IsNot Nothing Then
                        mGloPdu = New GloPdu(mDisp, PduType.InitiateRequest)
                        mGloPdu.ValueDecrypted = mInitiateRequest.Bytes
                    End If
                End If

                sb.AppendLine(Misc.AddTrattino("GloIniziateRequest:"))
                sb.AppendLine(Misc.Indent(Misc.MemberToString(mGloPdu)))

            End If
            sb.AppendLine(Misc.AddTrattino("IniziateRequest"))
            sb.AppendLine(Misc.Indent(Misc.MemberToString(mInitiateRequest)))

            Return sb.ToString
        End Function

    End Class

End Namespace
