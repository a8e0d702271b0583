Imports System.Text

Namespace Driver.Cosem
    ''' <summary>
    ''' Base of every APDU. The values of PduType are the DLMS/COSEM APDU tags.
    ''' </summary>
    Public MustInherit Class PDU

        Public Enum PduType As Byte
            InitiateRequest = &H1
            ReadRequest = &H5
            WriteRequest = &H6
            InitiateResponse = &H8
            ReadResponse = &HC
            WriteResponse = &HD
            ConfirmedServiceError = &HE
            GloInitiateRequest = &H21
            GloReadRequest = &H25
            GloWriteRequest = &H26
            GloInitiateResponse = &H28
            GloReadResponse = &H2C
            GloWriteResponse = &H2D
            GloConfirmedServiceError = &H2E
            DedInitiateRequest = &H41
            DedReadRequest = &H45
            DedWriteRequest = &H46
            DedInitiateResponse = &H48
            DedReadResponse = &H4C
            DedWriteResponse = &H4D
            DedConfirmedServiceError = &H4E
            AssociationRequest = &H60
            AssociationResponse = &H61
            ReleaseRequest = &H62
            ReleaseResponse = &H63
            GetRequest = &HC0
            SetRequest = &HC1
            ActionRequest = &HC3
            GetResponse = &HC4
            SetResponse = &HC5
            ActionResponse = &HC7
            GloGetRequest = &HC8
            GloSetRequest = &HC9
            GloActionRequest = &HCB
            GloGetResponse = &HCC
            GloSetResponse = &HCD
            GloActionResponse = &HCF
            DedGetRequest = &HD0
            DedSetRequest = &HD1
            DedActionRequest = &HD3
            DedGetResponse = &HD4
            DedSetResponse = &HD5
            DedActionResponse = &HD7
            ExceptionResponse = &HD8
        End Enum

        ''' <summary>
        ''' Read by Type, ToString, the cipher helpers and AddCryptedMessage callers. This class
        ''' never assigns it, so it stays at 0, which has no named member, unless a derived class
        ''' sets it.
        ''' </summary>
        Protected mType As PduType
        ''' <summary>
        ''' Nothing when the parameterless constructor is used. GetBytesCrypted and
        ''' GetBytesDecrypted then return at once and leave the list untouched.
        ''' </summary>
        Protected mDisp As Dispositivo
        ''' <summary>
        ''' Set only by GetBytesCrypted or GetBytesDecrypted on a ciphered device. While it is
        ''' Nothing, AddCryptedMessage appends nothing.
        ''' </summary>
        Protected mCipherResult As Secure.CipherResult

        Public Sub New()
        End Sub

        ''' <summary>
        ''' With a device, the cipher helpers can act, but only if that device reports IsCiphered.
        ''' </summary>
        Public Sub New(ByVal disp As Dispositivo)
            mDisp = disp
        End Sub

        Public ReadOnly Property Type() As PduType
            Get
                Return mType
            End Get
        End Property

        Public MustOverride ReadOnly Property Bytes() As List(Of Byte)

        ''' <summary>
        ''' A byte with no named member prints as its number, for example "0".
        ''' </summary>
        Public Overrides Function ToString() As String
            Return mType.ToString
        End Function

        ''' <summary>
        ''' On a ciphered device, replaces the plain APDU in l by its ciphered form, after advancing
        ''' the invocation counter.
        ''' </summary>
        Protected Sub GetBytesCrypted(ByVal l As List(Of Byte))
            ' No device, or a plain one: l stays as it is, and any mCipherResult from an earlier
            ' call is kept.
            If mDisp Is Nothing OrElse Not mDisp.IsCiphered Then Return
            ' The counter advances before Encrypt, and InvocationCounter is read afterwards on the
            ' next line, so the result records the advanced value.
            mDisp.IncrementInvocationCounter()
            ' The copy is needed because l is cleared below. It keeps the plain bytes for
            ' ValueDecrypted and for Encrypt.
            Dim plain As New List(Of Byte)(l)
            Dim crypted As List(Of Byte) = mDisp.Encrypt(mType, plain)
            ' The suite is always recorded as AesGcm128 whatever the device uses. PduType holds
            ' the ciphered tag from GetCryptedType, while mType keeps the plain one.
            mCipherResult = New Secure.CipherResult With {.InvocationCounter = mDisp.InvocationCounter,
                .Security = mDisp.Security, .SecuritySuite = Secure.SecuritySuite.AesGcm128,
                .PduType = mDisp.GetCryptedType(mType)}
            mCipherResult.ValueCrypted.AddRange(crypted)
            mCipherResult.ValueDecrypted.AddRange(plain)
            ' The list is rewritten in place, so the caller's reference now holds the ciphered
            ' APDU instead of a new list.
            l.Clear()
            l.AddRange(crypted)
        End Sub

        ''' <summary>
        ''' On a ciphered device, l holds what follows the ciphered tag; it is replaced by the
        ''' plain APDU without its tag, so it starts at the subtype byte.
        ''' </summary>
        Protected Sub GetBytesDecrypted(ByVal l As List(Of Byte))
            If mDisp Is Nothing OrElse Not mDisp.IsCiphered Then Return
            ' Decrypt receives the plain tag from mType together with the bytes after the ciphered
            ' tag.
            mCipherResult = mDisp.Decrypt(mType, l)
            l.Clear()
            l.AddRange(mCipherResult.ValueDecrypted)
            ' If the deciphered value were empty, RemoveAt(0) would throw
            ' ArgumentOutOfRangeException.
            l.RemoveAt(0)
        End Sub

        ''' <summary>
        ''' The heading uses the type passed in, not mType. Output is a blank line, the heading with
        ''' a colon, then the indented CipherResult dump.
        ''' </summary>
        Protected Sub AddCryptedMessage(ByVal type As PduType, ByVal sb As StringBuilder)
            If mCipherResult Is Nothing Then Return
            sb.AppendLine()
            sb.AppendLine(Misc.AddTrattino(type.ToString & ":"))
            sb.Append(Misc.Indent(mCipherResult.ToString))
        End Sub

        ''' <summary>
        ''' Reads and removes the tag, then builds the PDU from the rest. Ciphered service tags give
        ''' the plain class, which deciphers in its constructor; a ciphered initiate gives a GloPdu.
        ''' An unknown tag gives Nothing.
        ''' </summary>
        Public Shared Function GetFromBytes(ByVal bytes As List(Of Byte), ByVal disp As Dispositivo) As PDU
            ' An empty list throws ArgumentOutOfRangeException here. Converting to the Byte enum
            ' never fails, so unknown bytes reach Case Else.
            Dim tag As PduType = CType(bytes(0), PduType)
            ' The caller's list loses its first byte even when the result is Nothing. The
            ' constructors below only see the bytes after the tag.
            bytes.RemoveAt(0)
            Select Case tag
                ' Association, release, plain initiate, error and exception tags have no ciphered
                ' form in this Select. Of these, only the association classes receive the device.
                Case PduType.AssociationRequest : Return New AssociationRequest(bytes, disp)
                Case PduType.AssociationResponse : Return New AssociationResponse(bytes, disp)
                Case PduType.ReleaseRequest : Return New ReleaseRequest(bytes)
                Case PduType.ReleaseResponse : Return New ReleaseResponse(bytes)
                Case PduType.InitiateRequest : Return New InitiateRequest(bytes)
                Case PduType.InitiateResponse : Return New InitiateResponse(bytes)
                Case PduType.ConfirmedServiceError : Return New ConfirmedServiceError(bytes)
                Case PduType.ExceptionResponse : Return New ExceptionResponse(bytes)
                ' A ciphered initiate is not handed to InitiateRequest. GloPdu gets the plain tag
                ' it stands for, so both the glo tag (&H21) and the ded tag (&H41) map to
                ' InitiateRequest.
                Case PduType.GloInitiateRequest, PduType.DedInitiateRequest
                    Return New GloPdu(disp, PduType.InitiateRequest, bytes)
                Case PduType.GloInitiateResponse, PduType.DedInitiateResponse
                    Return New GloPdu(disp, PduType.InitiateResponse, bytes)
                ' Example: tag &H25 (GloReadRequest) gives a ReadRequest built with disp from the
                ' bytes after that tag, the same class a plain &H05 gives.
                Case PduType.ReadRequest, PduType.GloReadRequest, PduType.DedReadRequest
                    Return New ReadRequest(disp, bytes)
                Case PduType.ReadResponse, PduType.GloReadResponse, PduType.DedReadResponse
                    Return New ReadResponse(disp, bytes)
                Case PduType.WriteRequest, PduType.GloWriteRequest, PduType.DedWriteRequest
                    Return New WriteRequest(disp, bytes)
                Case PduType.WriteResponse, PduType.GloWriteResponse, PduType.DedWriteResponse
                    Return New WriteResponse(disp, bytes)
                Case PduType.GetRequest, PduType.GloGetRequest, PduType.DedGetRequest
                    Return New GetRequest(disp, bytes)
                Case PduType.GetResponse, PduType.GloGetResponse, PduType.DedGetResponse
                    Return New GetResponse(disp, bytes)
                Case PduType.SetRequest, PduType.GloSetRequest, PduType.DedSetRequest
                    Return New SetRequest(disp, bytes)
                Case PduType.SetResponse, PduType.GloSetResponse, PduType.DedSetResponse
                    Return New SetResponse(disp, bytes)
                Case PduType.ActionRequest, PduType.GloActionRequest, PduType.DedActionRequest
                    Return New ActionRequest(disp, bytes)
                Case PduType.ActionResponse, PduType.GloActionResponse, PduType.DedActionResponse
                    Return New ActionResponse(disp, bytes)
                ' Tags with no case reach here, such as GloConfirmedServiceError,
                ' DedConfirmedServiceError and any byte with no named member.
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' True for 24 tags: every tag whose name ends in Response, plus the plain, glo and ded
        ''' ConfirmedServiceError tags. Undefined bytes give False.
        ''' </summary>
        Public Shared Function IsResponse(ByVal type As PduType) As Boolean
            Select Case type
                Case PduType.InitiateResponse, PduType.ReadResponse, PduType.WriteResponse, PduType.ConfirmedServiceError,
                     PduType.GloInitiateResponse, PduType.GloReadResponse, PduType.GloWriteResponse, PduType.GloConfirmedServiceError,
                     PduType.DedInitiateResponse, PduType.DedReadResponse, PduType.DedWriteResponse, PduType.DedConfirmedServiceError,
                     PduType.AssociationResponse, PduType.ReleaseResponse, PduType.GetResponse, PduType.SetResponse,
                     PduType.ActionResponse, PduType.GloGetResponse, PduType.GloSetResponse, PduType.GloActionResponse,
                     PduType.DedGetResponse, PduType.DedSetResponse, PduType.DedActionResponse, PduType.ExceptionResponse
                    Return True
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' The global-ciphering tag of a plain tag; any other tag is returned as it is.
        ''' </summary>
        Public Shared Function GetGloType(ByVal type As PduType) As PduType
            ' For initiate, read and write the glo tag is the plain tag plus &H20 (&H05 to &H25).
            ' For get, set and action it is plus &H08 (&HC0 to &HC8). Glo or ded tags come back
            ' unchanged, so a second call changes nothing.
            Select Case type
                Case PduType.InitiateRequest : Return PduType.GloInitiateRequest
                Case PduType.ReadRequest : Return PduType.GloReadRequest
                Case PduType.WriteRequest : Return PduType.GloWriteRequest
                Case PduType.InitiateResponse : Return PduType.GloInitiateResponse
                Case PduType.ReadResponse : Return PduType.GloReadResponse
                Case PduType.WriteResponse : Return PduType.GloWriteResponse
                Case PduType.ConfirmedServiceError : Return PduType.GloConfirmedServiceError
                Case PduType.GetRequest : Return PduType.GloGetRequest
                Case PduType.SetRequest : Return PduType.GloSetRequest
                Case PduType.ActionRequest : Return PduType.GloActionRequest
                Case PduType.GetResponse : Return PduType.GloGetResponse
                Case PduType.SetResponse : Return PduType.GloSetResponse
                Case PduType.ActionResponse : Return PduType.GloActionResponse
                Case Else : Return type
            End Select
        End Function

        ''' <summary>
        ''' The dedicated-ciphering tag of a plain tag; any other tag is returned as it is.
        ''' </summary>
        Public Shared Function GetDedType(ByVal type As PduType) As PduType
            ' The ded tag is the plain tag plus &H40 (&H05 to &H45), or plus &H10 for get, set and
            ' action (&HC0 to &HD0). A glo tag is returned unchanged, not turned into its ded
            ' form.
            Select Case type
                Case PduType.InitiateRequest : Return PduType.DedInitiateRequest
                Case PduType.ReadRequest : Return PduType.DedReadRequest
                Case PduType.WriteRequest : Return PduType.DedWriteRequest
                Case PduType.InitiateResponse : Return PduType.DedInitiateResponse
                Case PduType.ReadResponse : Return PduType.DedReadResponse
                Case PduType.WriteResponse : Return PduType.DedWriteResponse
                Case PduType.ConfirmedServiceError : Return PduType.DedConfirmedServiceError
                Case PduType.GetRequest : Return PduType.DedGetRequest
                Case PduType.SetRequest : Return PduType.DedSetRequest
                Case PduType.ActionRequest : Return PduType.DedActionRequest
                Case PduType.GetResponse : Return PduType.DedGetResponse
                Case PduType.SetResponse : Return PduType.DedSetResponse
                Case PduType.ActionResponse : Return PduType.DedActionResponse
                Case Else : Return type
            End Select
        End Function

    End Class
End Namespace
