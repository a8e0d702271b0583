Imports System.Security.Cryptography
Imports System.Text
Imports Landador.Extensions
Imports Landador.Risorse

Namespace Driver.Cosem

    ''' <summary>
    ''' Models the association response the meter returns. Its tag values differ from the request's;
    ''' for example, &amp;HA2 here is the result, not the called title.
    ''' </summary>
    Friend Class AssociationResponse
        Inherits PDU
        ''' <summary>
        ''' CONTEXT is the context-specific class bit. It is the ProtocolVersion tag and also the
        ''' inner tag of the authentication value.
        ''' </summary>
        Public Const CONSTRUCTED As Integer = &H20
        ''' <summary>
        ''' The enum's constructed tags are this value plus CONSTRUCTED plus a small number; for
        ''' example &amp;HA2 = &amp;H80 + &amp;H20 + 2. The primitive tags &amp;H88 and &amp;H89
        ''' lack the &amp;H20 bit.
        ''' </summary>
        Public Const CONTEXT As Integer = &H80

        ''' <summary>
        ''' The parser's Select Case dispatches on these values, and any byte not listed hits Case
        ''' Else and throws. A new field therefore needs both an enum value and a parser branch, and
        ''' a writer step if it is to be sent. ProtocolVersion shares the value &amp;H80 with the
        ''' inner tag of the authentication value, but the two are read at different positions, so
        ''' they never clash.
        ''' </summary>
        Private Enum ARType As Byte
            ProtocolVersion = CONTEXT
            ApplicationContextName = &HA1
            AssociationResult = &HA2
            ResultSourceDiagnostic = &HA3
            RespondingAPTitle = &HA4
            ACSERequirement = &H88
            MechanismName = &H89
            RespondingAuthenticationValue = &HAA
            UserInformation = &HBE
        End Enum

        Private mApplicationContextName As ApplicationContextName
        Private mAssociationResult As AssociationResult
        Private mMechanismName As MechanismName
        Private mProtocolVersion As ProtocolVersion
        Private mResponderACSERequirement As AcseRequirement
        Private mRespondingAPTitle As APTitle
        Private mRespondingAuthenticationValue As AuthenticationValue
        Private mResultSourceDiagnostic As ResultSourceDiagnostic
        ''' <summary>
        ''' At most one of this and mConfirmedServiceError is non-null after a property set. The
        ''' parser assigns the fields directly, so that clearing is not applied there.
        ''' </summary>
        Private mInitiateResponse As InitiateResponse
        Private mConfirmedServiceError As ConfirmedServiceError
        ''' <summary>
        ''' Cached ciphered wrapper. The parser stores the received one here. Each ciphered read of
        ''' UserInformation replaces it with a new one, and ToString builds one only when it is
        ''' still Nothing.
        ''' </summary>
        Private mGloPdu As GloPdu

        Public Property ApplicationContextName() As ApplicationContextName
            Get
                Return mApplicationContextName
            End Get
            Set(ByVal value As ApplicationContextName)
                mApplicationContextName = value
            End Set
        End Property

        Public Property AssociationResult() As AssociationResult
            Get
                Return mAssociationResult
            End Get
            Set(ByVal value As AssociationResult)
                mAssociationResult = value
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

        Public Property ResponderACSERequirement() As AcseRequirement
            Get
                Return mResponderACSERequirement
            End Get
            Set(ByVal value As AcseRequirement)
                mResponderACSERequirement = value
            End Set
        End Property

        Public Property RespondingAPTitle() As APTitle
            Get
                Return mRespondingAPTitle
            End Get
            Set(ByVal value As APTitle)
                mRespondingAPTitle = value
            End Set
        End Property

        ''' <summary>
        ''' Setting this property does not update mDisp.StoCChallenge. Only the parser copies the
        ''' received value onto the device.
        ''' </summary>
        Public Property RespondingAuthenticationValue() As AuthenticationValue
            Get
                Return mRespondingAuthenticationValue
            End Get
            Set(ByVal value As AuthenticationValue)
                mRespondingAuthenticationValue = value
            End Set
        End Property

        Public Property ResultSourceDiagnostic() As ResultSourceDiagnostic
            Get
                Return mResultSourceDiagnostic
            End Get
            Set(ByVal value As ResultSourceDiagnostic)
                mResultSourceDiagnostic = value
            End Set
        End Property

        ''' <summary>
        ''' A ConfirmedServiceError takes precedence over an InitiateResponse. Only the
        ''' InitiateResponse is wrapped in a GloPdu when ciphered.
        ''' </summary>
        Public ReadOnly Property UserInformation() As BerPDU
            Get
                If mConfirmedServiceError IsNot Nothing Then
                    Return New BerPDU(mConfirmedServiceError)
                Else
                    If mInitiateResponse Is Nothing Then
                        Return Nothing
                    Else
                        If mDisp.IsCiphered Then
                            ' Bytes reads this property three times. Each read builds a new
                            ' wrapper and overwrites mGloPdu, so the length and the content
                            ' written there come from separate wrappers, and both must serialize
                            ' to the same size.
                            mGloPdu = New GloPdu(mDisp, PduType.InitiateResponse)
                            mGloPdu.ValueDecrypted = mInitiateResponse.Bytes
                            Return New BerPDU(mGloPdu)
                        Else
                            Return New BerPDU(mInitiateResponse)
                        End If
                    End If
                End If
            End Get
        End Property

        Public Property InitiateResponse() As InitiateResponse
            Get
                Return mInitiateResponse
            End Get
            Set(ByVal value As InitiateResponse)
                mInitiateResponse = value
                ' InitiateResponse and ConfirmedServiceError exclude each other. Setting one to a
                ' non-null value clears the other. Setting Nothing leaves the other unchanged.
                If mInitiateResponse IsNot Nothing Then mConfirmedServiceError = Nothing
            End Set
        End Property

        Public Property ConfirmedServiceError() As ConfirmedServiceError
            Get
                Return mConfirmedServiceError
            End Get
            Set(ByVal value As ConfirmedServiceError)
                mConfirmedServiceError = value
                If mConfirmedServiceError IsNot Nothing Then mInitiateResponse = Nothing
            End Set
        End Property

        ''' <summary>
        ''' Sets mDisp itself rather than passing disp to a base constructor. Every field starts as
        ''' Nothing, so Bytes throws until ApplicationContextName, AssociationResult,
        ''' ResultSourceDiagnostic and either InitiateResponse or ConfirmedServiceError are set.
        ''' </summary>
        Public Sub New(ByVal disp As Dispositivo)
            mType = PduType.AssociationResponse
            mDisp = disp
        End Sub

        ''' <summary>
        ''' Parses a received response and consumes the caller's list from the front. Unlike the
        ''' request parser, any tag not listed aborts the parse.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte), ByVal disp As Dispositivo)
            mType = PduType.AssociationResponse
            mDisp = disp
            Dim expectedLen As Integer
            Dim unexpectedTag As Byte
            Dim berPdu As BerPDU
            ' Decoding the length moves the list past the length field. The loop then runs until
            ' the list is empty, so all remaining bytes are treated as this PDU's fields, whatever
            ' length was declared.
            expectedLen = Misc.DecodeVarLengthUnsignedInteger(bytes)
            Do While bytes.Count > 0
                ' Each pass takes one tag byte. The chosen branch must consume that field's bytes
                ' completely. For example, if a branch left one value byte behind, the next pass
                ' would read it as a tag and most likely throw in Case Else.
                Dim tag As Byte = bytes(0)
                bytes.RemoveAt(0)

                Select Case tag
                    Case ARType.ApplicationContextName
                        bytes.RemoveAt(0) ' Remove total length byte
                        unexpectedTag = bytes(0)
                        bytes.RemoveAt(0)
                        If unexpectedTag <> &H6 Then Throw New PDUException(Me, TestiApp.UnexpectedTag.FormatWith(unexpectedTag.ToString))
                        mApplicationContextName = New ApplicationContextName(bytes)

                    Case ARType.AssociationResult
                        ' The outer length byte is dropped without being checked. How many bytes
                        ' are taken after the inner tag is decided only by the nested constructor.
                        bytes.RemoveAt(0) ' Remove total length byte
                        unexpectedTag = bytes(0)
                        bytes.RemoveAt(0)
                        If unexpectedTag <> &H2 Then Throw New PDUException(Me, TestiApp.UnexpectedTag.FormatWith(unexpectedTag.ToString))
                        mAssociationResult = New AssociationResult(bytes)

                    Case ARType.ResultSourceDiagnostic
                        ' Unlike the wrapped fields, the list is handed over starting at this
                        ' field's length byte, with no inner tag checked here. This matches the
                        ' writer, which emits ResultSourceDiagnostic.Bytes with no added length or
                        ' inner tag.
                        mResultSourceDiagnostic = New ResultSourceDiagnostic(bytes)

                    Case ARType.RespondingAPTitle
                        bytes.RemoveAt(0) ' Remove total length byte
                        unexpectedTag = bytes(0)
                        bytes.RemoveAt(0)
                        If unexpectedTag <> &H4 Then Throw New PDUException(Me, TestiApp.UnexpectedTag.FormatWith(unexpectedTag.ToString))
                        Me.mRespondingAPTitle = New APTitle(bytes)
                        ' AssociationResult must have appeared earlier in the stream. On an
                        ' accepted association (value 0) with a non-empty title, the device's
                        ' server system title is replaced by the one received.
                        If AssociationResult.Value = 0 AndAlso RespondingAPTitle.Value.Length > 0 Then
                            ' Both titles are compared as strings built from their bytes, and the
                            ' device is written only when they differ. Clear and AddRange change
                            ' the device's existing list in place, so anything holding that list
                            ' sees the new title.
                            If Me.mDisp.ServerSystemTitle.ToArray.GetString <> Me.RespondingAPTitle.Value.GetString Then
                                Me.mDisp.ServerSystemTitle.Clear()
                                Me.mDisp.ServerSystemTitle.AddRange(Me.RespondingAPTitle.Value)
                            End If
                        End If

                    Case ARType.RespondingAuthenticationValue
                        bytes.RemoveAt(0) ' Remove total length byte
                        unexpectedTag = bytes(0)
                        bytes.RemoveAt(0)
                        If unexpectedTag <> CONTEXT Then Throw New PDUException(Me, TestiApp.UnexpectedTag.FormatWith(unexpectedTag.ToString))
                        mRespondingAuthenticationValue = New AuthenticationValue(bytes)
                        ' The server-to-client challenge is kept on the device for the later
                        ' high-security authentication step.
                        mDisp.StoCChallenge = mRespondingAuthenticationValue.Value

                    Case ARType.UserInformation
                        bytes.RemoveAt(0) ' Remove total length byte
                        unexpectedTag = bytes(0)
                        bytes.RemoveAt(0)
                        If unexpectedTag <> &H4 Then Throw New PDUException(Me, TestiApp.UnexpectedTag.FormatWith(unexpectedTag.ToString))
                        berPdu = New BerPDU(bytes, disp)
                        ' Order of checks: first a plain InitiateResponse, then any PDU whose type
                        ' reports InitiateResponse (treated as the ciphered wrapper), then a plain
                        ' ConfirmedServiceError. Anything else throws.
                        If TypeOf berPdu.PDU Is InitiateResponse Then
                            mInitiateResponse = berPdu.PDU
                        Else
                            ' A ciphered user information field reports type InitiateResponse. Its
                            ' decrypted payload may still be a ConfirmedServiceError, and the
                            ' leading tag is dropped in both cases.
                            If berPdu.PDU.Type = PduType.InitiateResponse Then
                                mGloPdu = berPdu.PDU
                                If mGloPdu.ValueDecrypted(0) = PduType.InitiateResponse Then
                                    ' The decrypted bytes are copied into a new list, so removing
                                    ' the tag and whatever the constructor consumes leave
                                    ' mGloPdu.ValueDecrypted intact for ToString.
                                    Dim l As New List(Of Byte)
                                    l.AddRange(mGloPdu.ValueDecrypted)
                                    l.RemoveAt(0)
                                    Me.mInitiateResponse = New InitiateResponse(l)
                                ElseIf mGloPdu.ValueDecrypted(0) = PduType.ConfirmedServiceError Then
                                    Dim l As New List(Of Byte)
                                    l.AddRange(mGloPdu.ValueDecrypted)
                                    l.RemoveAt(0)
                                    ' Assigning the field directly skips the ConfirmedServiceError
                                    ' property, so an InitiateResponse parsed from an earlier user
                                    ' information field is not cleared.
                                    Me.mConfirmedServiceError = New ConfirmedServiceError(l)
                                Else
                                    Throw New PDUException(Me, TestiApp.BadPduInUserInformation)
                                End If
                            Else
                                ' A ConfirmedServiceError can also arrive unciphered. Anything
                                ' else is rejected.
                                If TypeOf berPdu.PDU Is ConfirmedServiceError Then
                                    mConfirmedServiceError = berPdu.PDU
                                Else
                                    Throw New PDUException(Me, TestiApp.BadPduInUserInformation)
                                End If

                            End If
                        End If
                        berPdu = Nothing

                    Case ARType.ACSERequirement
                        mResponderACSERequirement = New AcseRequirement(bytes)

                    Case ARType.MechanismName
                        mMechanismName = New MechanismName(bytes)

                    Case ARType.ProtocolVersion
                        mProtocolVersion = New ProtocolVersion(bytes)

                    ' A tag that is valid only in the request, such as &HA6 for the calling title,
                    ' lands here and aborts the whole parse.
                    Case Else
                        Throw New PDUException(Me, TestiApp.UnexpectedTag.FormatWith(tag.ToString))

                End Select

            Loop
        End Sub

        ''' <summary>
        ''' Fields are always written in this fixed order, whatever order they were parsed in, and
        ''' each read builds a new list.
        ''' </summary>
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Bytes = New List(Of Byte)
                With Bytes
                    .Add(PDU.PduType.AssociationResponse)
                    ' Byte 1 is written as 0 here and filled with the body length at the end, as
                    ' in the request.
                    .Add(0)

                    If mProtocolVersion IsNot Nothing Then
                        .Add(ARType.ProtocolVersion)
                        .AddRange(mProtocolVersion.Bytes)
                    End If

                    If mApplicationContextName Is Nothing Then Throw New PDUException(Me, TestiApp.FieldMissing.FormatWith("ApplicationContextName"))
                    .Add(ARType.ApplicationContextName)
                    ' The length counts the inner &H6 tag plus the name bytes. For example, 7 name
                    ' bytes give a length of 8.
                    .Add(mApplicationContextName.Bytes.Count + 1)
                    .Add(&H6)
                    .AddRange(mApplicationContextName.Bytes)

                    ' AssociationResult, ResultSourceDiagnostic, ApplicationContextName and
                    ' UserInformation are mandatory here. ResultSourceDiagnostic is written
                    ' without an added length or inner tag, so its Bytes must already carry them.
                    If mAssociationResult Is Nothing Then Throw New PDUException(Me, TestiApp.FieldMissing.FormatWith("AssociationResult"))
                    .Add(ARType.AssociationResult)
                    ' The length counts the inner &H2 tag plus the result bytes. For example, 1
                    ' result byte gives a length of 2.
                    .Add(mAssociationResult.Bytes.Count + 1)
                    .Add(&H2)
                    .AddRange(mAssociationResult.Bytes)

                    ' The request has no counterpart to this check, since the diagnostic exists
                    ' only in the response.
                    If mResultSourceDiagnostic Is Nothing Then Throw New PDUException(Me, TestiApp.FieldMissing.FormatWith("ResultSourceDiagnostic"))
                    .Add(ARType.ResultSourceDiagnostic)
                    .AddRange(mResultSourceDiagnostic.Bytes)

                    If mRespondingAPTitle IsNot Nothing Then
                        .Add(ARType.RespondingAPTitle)
                        .Add(mRespondingAPTitle.Bytes.Count + 1)
                        .Add(&H4)
                        .AddRange(mRespondingAPTitle.Bytes)
                    End If

                    If mResponderACSERequirement IsNot Nothing Then
                        .Add(ARType.ACSERequirement)
                        .AddRange(mResponderACSERequirement.Bytes)
                    End If

                    If mMechanismName IsNot Nothing Then
                        .Add(ARType.MechanismName)
                        .AddRange(mMechanismName.Bytes)
                    End If

                    If mRespondingAuthenticationValue IsNot Nothing Then
                        .Add(ARType.RespondingAuthenticationValue)
                        .Add(mRespondingAuthenticationValue.Bytes.Count + 1)
                        ' This literal equals CONTEXT, which the parser checks on the way in.
                        ' Changing one side without the other breaks round trips.
                        .Add(&H80)
                        .AddRange(mRespondingAuthenticationValue.Bytes)
                    End If

                    ' This read returns the error when one is set, the plain or wrapped
                    ' InitiateResponse otherwise, and Nothing only when both are absent.
                    If UserInformation Is Nothing Then Throw New PDUException(Me, TestiApp.FieldMissing.FormatWith("UserInformation"))
                    .Add(ARType.UserInformation)
                    .Add(UserInformation.Bytes.Count + 1)
                    .Add(&H4)
                    .AddRange(UserInformation.Bytes)
                    ' The length covers everything after the first two bytes. For example, 30
                    ' bytes in total give a length of 28. It is a single byte, so a body over 255
                    ' bytes does not fit the Byte conversion.
                    Bytes.Item(1) = Bytes.Count - 2
                End With
            End Get
        End Property

        ''' <summary>
        ''' Printing can change state. When the device is ciphered and no wrapper is cached, a new
        ''' one built from the InitiateResponse is stored in mGloPdu.
        ''' </summary>
        Public Overrides Function ToString() As String
            Dim sb As New StringBuilder
            With sb
                .AppendLine("AssociationResponse: ")
                .AppendLine(Misc.MemberToString("ProtocolVersion", mProtocolVersion))
                .AppendLine(Misc.MemberToString("ApplicationContextName", mApplicationContextName))
                .AppendLine(Misc.MemberToString("AssociationResult", mAssociationResult))
                ' ResultSourceDiagnostic gets its own indented multi-line block. The other members
                ' go through MemberToString, which is also given Nothing when the diagnostic is
                ' missing.
                If mResultSourceDiagnostic Is Nothing Then
                    .AppendLine(Misc.MemberToString("ResultSourceDiagnostic", Nothing))
                Else
                    sb.AppendLine("- ResultSourceDiagnostic:")
                    sb.AppendLine(Misc.Indent(mResultSourceDiagnostic.ToString))
                End If
                .AppendLine(Misc.MemberToString("RespondingAPTitle", mRespondingAPTitle))
                .AppendLine(Misc.MemberToString("ResponderACSERequirement", mResponderACSERequirement))
                .AppendLine(Misc.MemberToString("MechanismName", mMechanismName))
                .AppendLine(Misc.MemberToString("RespondingAuthenticationValue", mRespondingAuthenticationValue))

                .AppendLine("UserInformation: ")
                ' When the device is ciphered, the wrapped form is shown, and it is built from the
                ' InitiateResponse if none is cached. With only an error present, "GloPdu: null"
                ' is printed.
                If mDisp.IsCiphered Then
                    If Me.mGloPdu Is Nothing Then
                        If mInitiateResponse IsNot Nothing Then
                            mGloPdu = New GloPdu(mDisp, PduType.InitiateResponse)
                            mGloPdu.ValueDecrypted = mInitiateResponse.Bytes
                        End If
                    End If

                    .AppendLine(Misc.AddTrattino("GloIniziateResponse:"))
                    ' mGloPdu is still Nothing here only when there was no cached wrapper and no
                    ' InitiateResponse to build one from, for example when only a
                    ' ConfirmedServiceError is present.
                    If mGloPdu Is Nothing Then
                        .AppendLine(Misc.Indent("GloPdu: null"))
                    Else
                        .AppendLine(Misc.Indent(mGloPdu.ToString))
                    End If

                End If
                ' The InitiateResponse line is always printed, even when it is Nothing, whether or
                ' not the device is ciphered.
                .AppendLine(Misc.AddTrattino("IniziateResponse:"))
                .AppendLine(Misc.Indent(Misc.MemberToString(mInitiateResponse)))

                ' The error block appears only when an error is set. When both this and an
                ' InitiateResponse were parsed, both are printed.
                If mConfirmedServiceError IsNot Nothing Then
                    .AppendLine(Misc.AddTrattino("ConfirmedServiceError:"))
                    .AppendLine(Misc.Indent(Misc.MemberToString(mConfirmedServiceError)))
                End If
            End With
            Return sb.ToString
        End Function
    End Class
End Namespace
