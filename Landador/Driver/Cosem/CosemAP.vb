' Runs the client side of a COSEM application association over a data link: each request method
' builds a PDU, logs it and hands its bytes to the link, while hdlcDataInd decodes every incoming
' frame and handles it by association state and then by the last command sent. Results and errors
' reach the caller only through the delegate properties, so callers set those before issuing
' requests. OpenReq needs the link in NRM, and the data services need the Associated state. That
' state is reached after an accepted association response and, if the meter asks for
' authentication, one more write or action exchange. mLastCommand, mAttributeDescriptorList,
' mGetIndex, mGetDataResultList and mData hold the state of one outstanding request across frames,
' so a new request overwrites what the previous one left there.
Imports System.Collections.Generic
Imports Landador.Driver.DataLink
Imports Landador.Driver.Cosem
Imports Landador.DriverIO

Namespace Driver.Cosem
Friend Class CosemAP
    ''' <summary>
    ''' The confirmation delegates are plain fields, not events; each On* helper checks for Nothing,
    ''' so a result with no handler set is dropped without notice.
    ''' </summary>
    Private mOpenCon As EventHandler
    Private mReleaseCon As EventHandler
    Private mReadGetCon As ReadGetConEventHandler
    Private mWriteCon As WriteConEventHandler
    Private mActionCon As ActionConEventHandler
    Private mSetCon As SetConEventHandler
    Private mErrorCallback As MsgEventHandler = Nothing
    Private mLogCallback As LogMsgEventHandler = Nothing

    ''' <summary>
    ''' Set once in the constructor; assigning its DataInd replaces whatever receive handler the
    ''' link had before.
    ''' </summary>
    Private ReadOnly mDataLink As Landador.Driver.DataLink.DataLink
    Private mState As CosemState = CosemState.Idle
    ''' <summary>
    ''' Records which service the outstanding request belongs to; in the Associated state
    ''' hdlcDataInd uses it to decide which response type is valid.
    ''' </summary>
    Private mLastCommand As Commands = Commands.None

    Private Enum Commands
        None
        OpenReq
        ReleaseReq
        ReadReq
        GetReq
        WriteReq
        SetReq
        ActionReq
    End Enum

    ''' <summary>
    ''' Joins the raw data of a block-transfer get response across GetTypeEnum.Next frames until the
    ''' last block arrives.
    ''' </summary>
    Private ReadOnly mData As New List(Of Byte)
    ''' <summary>
    ''' Position in mAttributeDescriptorList of the descriptor whose Get-Request-Normal is
    ''' outstanding when descriptors are fetched one at a time.
    ''' </summary>
    Private mGetIndex As Integer
    ''' <summary>
    ''' Descriptors of the current get or set; its Count decides when a sequence of single gets is
    ''' complete.
    ''' </summary>
    Private mAttributeDescriptorList As New List(Of AttributeDescriptor)
    ''' <summary>
    ''' Results gathered so far for a sequence of Get-Request-Normal calls; passed to ReadGetCon
    ''' once it holds one entry per descriptor.
    ''' </summary>
    Private ReadOnly mGetDataResultList As New List(Of GetDataResult)
    Private mOnlyGetRequestNormal As Boolean
    ''' <summary>
    ''' Supplies the device-specific parts: invoke-id and priority values, authentication values and
    ''' requests, and checks on authentication replies.
    ''' </summary>
    Private ReadOnly mDisp As Dispositivo

    Public Sub New(ByVal dataLink As Landador.Driver.DataLink.DataLink, ByVal dispositivo As Dispositivo)
        mDisp = dispositivo
        mDataLink = dataLink
        ' From here on, every frame the link delivers is decoded by hdlcDataInd.
        mDataLink.DataInd = AddressOf hdlcDataInd
    End Sub

    Public Property OpenCon() As EventHandler
        Get
            Return mOpenCon
        End Get
        Set(ByVal value As EventHandler)
            mOpenCon = value
        End Set
    End Property
    Public Property ReleaseCon() As EventHandler
        Get
            Return mReleaseCon
        End Get
        Set(ByVal value As EventHandler)
            mReleaseCon = value
        End Set
    End Property
    Public Property ReadGetCon() As ReadGetConEventHandler
        Get
            Return mReadGetCon
        End Get
        Set(ByVal value As ReadGetConEventHandler)
            mReadGetCon = value
        End Set
    End Property
    Public Property WriteCon() As WriteConEventHandler
        Get
            Return mWriteCon
        End Get
        Set(ByVal value As WriteConEventHandler)
            mWriteCon = value
        End Set
    End Property
    Public Property ActionCon() As ActionConEventHandler
        Get
            Return mActionCon
        End Get
        Set(ByVal value As ActionConEventHandler)
            mActionCon = value
        End Set
    End Property
    Public Property SetCon() As SetConEventHandler
        Get
            Return mSetCon
        End Get
        Set(ByVal value As SetConEventHandler)
            mSetCon = value
        End Set
    End Property
    Public Property ErrorCallback As MsgEventHandler
        Get
            Return mErrorCallback
        End Get
        Set(ByVal value As MsgEventHandler)
            mErrorCallback = value
        End Set
    End Property
    Public Property LogCallback As LogMsgEventHandler
        Get
            Return mLogCallback
        End Get
        Set(value As LogMsgEventHandler)
            ' Assigning Nothing drops every combined handler; any other value is added to the
            ' existing ones instead of replacing them, so a handler assigned twice is called
            ' twice.
            If value Is Nothing Then
                mLogCallback = Nothing
            Else
                mLogCallback = CType([Delegate].Combine(mLogCallback, value), LogMsgEventHandler) ' Robust for multiple handlers
            End If
        End Set
    End Property

    Public Property State() As CosemState
        Get
            Return mState
        End Get
        Private Set(ByVal value As CosemState)
            ' The setter only stores the value; no callback is raised on a state change.
            If mState <> value Then
                mState = value
            End If
        End Set
    End Property

    Public ReadOnly Property DataLink() As Landador.Driver.DataLink.DataLink
        Get
            Return mDataLink
        End Get
    End Property

    'set this property to perform only Get Request Normal services
    Public Property OnlyGetRequestNormal() As Boolean
        Get
            Return mOnlyGetRequestNormal
        End Get
        Set(value As Boolean)
            mOnlyGetRequestNormal = value
        End Set
    End Property

    Protected Sub OnReadGetCon(ByVal elements As List(Of GetDataResult))
        If mReadGetCon IsNot Nothing Then
            Dim e As New ReadGetConEventArgs(elements)
            mReadGetCon(Me, e)
        End If
    End Sub

    Protected Sub OnWriteCon(ByVal elements As List(Of SingleWriteResponse))
        If mWriteCon IsNot Nothing Then
            Dim e As New WriteConEventArgs(elements)
            mWriteCon(Me, e)
        End If
    End Sub

    Protected Sub OnSetCon(ByVal elements As System.Collections.Generic.List(Of DataAccessResult))
        If mSetCon IsNot Nothing Then
            Dim e As New SetConEventArgs(elements)
            mSetCon(Me, e)
        End If
    End Sub

    Protected Sub OnActionCon(ByVal elements As List(Of SingleActionResponse))
        If mActionCon IsNot Nothing Then
            Dim e As New ActionConEventArgs(elements)
            mActionCon(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' ErrorCallback receives both ExceptionResponse texts and the messages of exceptions caught in
    ''' hdlcDataInd.
    ''' </summary>
    Protected Sub OnError(ByVal strError As String)
        If mErrorCallback IsNot Nothing Then
            Dim e As New MsgEventArgs(strError)
            mErrorCallback(Me, e)
        End If
    End Sub
    Protected Sub OnOpenCon()
        If mOpenCon IsNot Nothing Then
            Dim e As EventArgs = EventArgs.Empty
            mOpenCon(Me, e)
        End If
    End Sub
    Protected Sub OnReleaseCon()
        If mReleaseCon IsNot Nothing Then
            Dim e As EventArgs = EventArgs.Empty
            mReleaseCon(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' Puts a hex dump of the frame before the decoded text; BitConverter writes bytes as
    ''' dash-separated pairs, e.g. {&amp;HC0, &amp;H01} becomes "C0-01". send is True for outgoing
    ''' frames and False for received ones.
    ''' </summary>
    Protected Overridable Sub OnLog(ByVal bytes() As Byte, ByVal message As String, send As Boolean)
        If mLogCallback IsNot Nothing Then
            Dim e As New LogMsgEventArgs("COSEM Frame - " & "Bytes: " & BitConverter.ToString(bytes) & vbCrLf & message, send)
            mLogCallback(Me, e)
        End If
    End Sub

    ''' <summary>
    ''' Variant for status messages that have no frame bytes.
    ''' </summary>
    Protected Overridable Sub OnLog(ByVal message As String, send As Boolean)
        If mLogCallback IsNot Nothing Then
            Dim e As New LogMsgEventArgs("COSEM Frame" & vbCrLf & message, send)
            mLogCallback(Me, e)
        End If
    End Sub

    Public Sub OpenReq()
        ' If either condition fails, the call is ignored and no callback follows.
        If mState = CosemState.Idle AndAlso mDataLink.State = DataLinkState.NRM Then
            ' The state is set before sending, so the reply is handled by the AssociationPendig
            ' branch of hdlcDataInd.
            State = CosemState.AssociationPendig
            mLastCommand = Commands.OpenReq
            Dim associationRequest As New AssociationRequest(mDisp)
            Dim bytes() As Byte = associationRequest.Bytes.ToArray()
            OnLog(bytes, associationRequest.ToString, True)
            mDataLink.DataReq(bytes)
        End If
    End Sub

    Public Sub ReleaseReq(ByVal useRLRQ_RE As Boolean)
        If mState = CosemState.Associated AndAlso mDataLink.State = DataLinkState.NRM Then
            ' With useRLRQ_RE a release request is sent, and ReleaseCon fires when the
            ' ReleaseResponse arrives. Without it the association is dropped locally: no frame is
            ' sent and ReleaseCon fires at once.
            If useRLRQ_RE Then
                State = CosemState.AssociationReleasePendig
                mLastCommand = Commands.ReleaseReq
                Dim releaseRequest As New ReleaseRequest
                releaseRequest.Reason = New ReleaseRequestReason() With {.Value = ReleaseRequestReason.ReleaseRequestReasonValues.Normal}
                Dim bytes() As Byte = releaseRequest.Bytes.ToArray
                OnLog(bytes, releaseRequest.ToString, True)
                mDataLink.DataReq(bytes)
            Else
                mLastCommand = Commands.None
                State = CosemState.Idle
                OnReleaseCon()
            End If
        End If
    End Sub

    Public Sub ReadReq(ByVal listOfVAS As List(Of VariableAccessSpecification))
        ' Outside the Associated state the request is ignored and no confirmation follows.
        If State = CosemState.Associated Then
            mLastCommand = Commands.ReadReq
            Dim rdReq As New ReadRequest(mDisp)
            rdReq.Elements.AddRange(listOfVAS)
            Dim bytes() As Byte = rdReq.Bytes.ToArray
            OnLog(bytes, rdReq.ToString, True)
            mDataLink.DataReq(bytes)
        End If
    End Sub

    Public Sub WriteReq(ByVal listOfVAS As List(Of VariableAccessSpecification), ByVal listOfData As List(Of Data))
        ' AssociationPendig is accepted because hdlcDataInd sends the authentication reply through
        ' this method before the association is complete.
        If mState = CosemState.Associated OrElse mState = CosemState.AssociationPendig Then
            mLastCommand = Commands.WriteReq
            Dim wrReq As New WriteRequest(mDisp)
            wrReq.ListOfVariableAccessSpecification.AddRange(listOfVAS)
            wrReq.ListOfData.AddRange(listOfData)
            Dim bytes() As Byte = wrReq.Bytes.ToArray
            OnLog(bytes, wrReq.ToString, True)
            mDataLink.DataReq(bytes)
        End If
    End Sub

    Public Sub GetReq(ByVal ad As AttributeDescriptor, ByVal sad As SelectiveAccessDescriptor)
        ' The list is reset before the state check, so even a refused call discards the previous
        ' descriptors.
        mAttributeDescriptorList.Clear()
        mAttributeDescriptorList.Add(ad)
        If mState = CosemState.Associated Then
            mLastCommand = Commands.GetReq
            mData.Clear()
            Dim getReq As New GetRequest(mDisp)
            mGetDataResultList.Clear()
            Dim getRequestNormal As New GetRequestNormal
            ' Each request takes a fresh invoke-id and priority value from the device object.
            getRequestNormal.InvokeIdAndPriority = mDisp.GetInvokeIDPriority
            getRequestNormal.AttributeDescriptor = mAttributeDescriptorList(0)
            ' sad is sent as given; the list overload below sends no selective access.
            getRequestNormal.AccessSelection = sad
            ' With one descriptor in the list and mGetIndex at 0, the first GetResponseNormal
            ' completes the request.
            mGetIndex = 0
            getReq.SubType = GetTypeEnum.Normal
            getReq.Value = getRequestNormal
            Dim bytes() As Byte = getReq.Bytes.ToArray
            OnLog(bytes, getReq.ToString, True)
            mDataLink.DataReq(bytes)
            getReq = Nothing
        End If
    End Sub

    Public Sub GetReq(ByVal listOfAT As List(Of AttributeDescriptor))
        ' The caller's list is copied, so the single GetReq and SetReq below do not clear it.
        mAttributeDescriptorList = New List(Of AttributeDescriptor)(listOfAT)
        If mState = CosemState.Associated Then
            mLastCommand = Commands.GetReq
            mData.Clear()
            Dim getReq As New GetRequest(mDisp)
            ' Only the first descriptor is requested now; hdlcDataInd requests the rest in order
            ' as each response arrives.
            If mAttributeDescriptorList.Count = 1 OrElse mOnlyGetRequestNormal Then 'ask for one with Get-Request-Normal
                mGetDataResultList.Clear()
                Dim getRequestNormal As New GetRequestNormal
                getRequestNormal.InvokeIdAndPriority = mDisp.GetInvokeIDPriority
                getRequestNormal.AttributeDescriptor = mAttributeDescriptorList(0)
                mGetIndex = 0
                getReq.SubType = GetTypeEnum.Normal
                getReq.Value = getRequestNormal
            Else ' ask for all with Get-Request-With-List
                ' All descriptors go into one request, each wrapped without a selection; the reply
                ' carries every result at once.
                Dim getRequestWithList As New GetRequestWithList
                With getRequestWithList
                    .InvokeIdAndPriority = mDisp.GetInvokeIDPriority
                    .AttributeDescriptorList = New ListOfAttributeDescriptorWithSelection
                    For Each value As AttributeDescriptor In mAttributeDescriptorList
                        .AttributeDescriptorList.Elements.Add(New AttributeDescriptorWithSelection(value))
                    Next
                End With
                getReq.SubType = GetTypeEnum.WithList
                getReq.Value = getRequestWithList
            End If 'list.count
            Dim bytes() As Byte = getReq.Bytes.ToArray
            OnLog(bytes, getReq.ToString, True)
            mDataLink.DataReq(bytes)
            getReq = Nothing
        End If
    End Sub

    Public Sub SetReq(ByVal attributeDescriptor As AttributeDescriptor, ByVal data As Data) 'sets also "Value"
        ' Outside the Associated state the request is ignored.
        If mState = CosemState.Associated Then
            mLastCommand = Commands.SetReq
            ' Shares the list with the get services.
            mAttributeDescriptorList.Clear()
            mAttributeDescriptorList.Add(attributeDescriptor)
            Dim setRequest As New SetRequest(mDisp)
            Dim setRequestNormal As New SetRequestNormal
            setRequestNormal.InvokeIdAndPriority = mDisp.GetInvokeIDPriority
            setRequestNormal.AttributeDescriptor = mAttributeDescriptorList(0)
            setRequestNormal.Value = data

            setRequest.Value = setRequestNormal
            setRequest.SubType = SetTypeEnum.Normal
            Dim bytes() As Byte = setRequest.Bytes.ToArray
            OnLog(bytes, setRequest.ToString, True)
            mDataLink.DataReq(bytes)
            setRequest = Nothing
        End If
    End Sub

#Region "Action Service (ACSE)"

    ''' <summary>
    ''' mip is sent as the method's invocation parameters; the reply reaches ActionCon as the
    ''' elements of an ActionResponseNormal.
    ''' </summary>
    Public Sub ActionReq(ByVal md As MethodDescriptor, ByVal mip As Data)
        If mState = CosemState.Associated Then
            mLastCommand = Commands.ActionReq
            mData.Clear()
            Dim actionReq As New ActionRequest(mDisp)
            mGetDataResultList.Clear()
            Dim actionRequestNormal As New ActionRequestNormal
            actionRequestNormal.InvokeIdAndPriority = mDisp.GetInvokeIDPriority
            actionRequestNormal.MethodDescriptor = md
            actionRequestNormal.MethodInvocationParameters = mip
            mGetIndex = 0
            actionReq.SubType = ActionTypeEnum.Normal
            actionReq.Value = actionRequestNormal
            Dim bytes() As Byte = actionReq.Bytes.ToArray
            OnLog(bytes, actionReq.ToString, True)
            mDataLink.DataReq(bytes)
            actionReq = Nothing
        End If
    End Sub
#End Region

#Region "Data Reception"

    ''' <summary>
    ''' Called only inside hdlcDataInd's Try block, where the CosemException handler turns it into
    ''' an ErrorCallback message, so the exception never leaves this class.
    ''' </summary>
    Private Sub throwCosemException(ByVal message As String)
        Dim e As New CosemException(message)
        Throw e
    End Sub

    ''' <summary>
    ''' Decodes each frame from the link into a PDU, logs it, and then handles it by mState and,
    ''' once Associated, by mLastCommand. A PDU that does not fit is reported as an error; during
    ''' association it also returns the state to Idle.
    ''' </summary>
    Private Sub hdlcDataInd(ByVal sender As Object, ByVal e As DriverIO.DataEventArgs)
        Try
            Dim AsduBytes As New List(Of Byte)
            AsduBytes.AddRange(e.Bytes)
            Dim PDUReceived As PDU = PDU.GetFromBytes(AsduBytes, mDisp)
            OnLog(e.Bytes, PDUReceived.ToString(), False) 'new PDU LOG
            Select Case mState
                Case CosemState.AssociationPendig
                    If TypeOf PDUReceived Is AssociationResponse Then
                        Dim r As AssociationResponse = DirectCast(PDUReceived, AssociationResponse)
                        ' An accepted association can still require authentication; the
                        ' association is complete here only when the diagnostic does not ask for
                        ' it.
                        If r.AssociationResult.Value = AssociationResult.AssociationResultValues.accepted Then
                            If r.ResultSourceDiagnostic.AcseServiceUser.Value = AcseServiceUser.AcseServiceUserValues.AuthenticationRequired Then
                                OnLog("Authenticating", False)
                                ' The IsLandis path answers the challenge by writing an encrypted
                                ' value; the other path sends the action request that the device
                                ' object builds. In both cases mState stays AssociationPendig, and
                                ' the reply is handled by the WriteResponse or ActionResponse
                                ' branch below.
                                If mDisp.IsLandis Then
                                    'LANDIS-GYR
                                    Dim lndCosmIC As New CosemIC.AssociationSN

                                    Dim listofData As New List(Of Data)

                                    ' Combines the configured authentication value, ASCII-encoded,
                                    ' with the responding authentication value from the
                                    ' association response.
                                    Dim longname As Byte() = Misc.EncryptLandisGyrHighLevelAuthentication(System.Text.Encoding.ASCII.GetBytes(mDisp.AuthenticationValue), r.RespondingAuthenticationValue.Value.ToArray)

                                    Dim hlsAuth As New Data With {.Value = New OctetString(longname), .Type = Data.DataType.OctetString}
                                    listofData.Add(hlsAuth)
                                    'send write request
                                    WriteReq(lndCosmIC.ListOfVASreplyToHlsAuthentication, listofData)

                                Else
                                    ' mLastCommand is set directly because this request bypasses
                                    ' ActionReq, which would refuse it outside the Associated
                                    ' state.
                                    Dim actionReq As ActionRequest = mDisp.GetAuthenticationActionRequest
                                    mLastCommand = Commands.ActionReq
                                    Dim bytes() As Byte = actionReq.Bytes.ToArray
                                    OnLog(bytes, actionReq.ToString, True)
                                    mDataLink.DataReq(bytes)
                                    actionReq = Nothing
                                End If
                            Else
                                State = CosemState.Associated
                                OnOpenCon()
                            End If
                        Else
                            ' A rejected association returns to Idle so OpenReq can be called
                            ' again.
                            State = CosemState.Idle
                            throwCosemException(r.ToString)
                        End If
                    ElseIf TypeOf PDUReceived Is WriteResponse Then
                        'LANDIS-GYR
                        Dim r As WriteResponse = DirectCast(PDUReceived, WriteResponse)
                        ' The device object decides whether the write result means authentication
                        ' succeeded.
                        If mDisp.IsOKAuthenticationWriteResponse(r) Then
                            State = CosemState.Associated
                            OnOpenCon()
                        Else
                            State = CosemState.Idle
                            throwCosemException(r.ToString)
                        End If
                    ElseIf TypeOf PDUReceived Is ActionResponse Then
                        'ISKRA
                        Dim r As ActionResponse = DirectCast(PDUReceived, ActionResponse)
                        ' The device object decides whether the action result means authentication
                        ' succeeded.
                        If mDisp.IsOKAuthenticationActionResponse(r) Then
                            State = CosemState.Associated
                            OnOpenCon()
                        Else
                            State = CosemState.Idle
                            throwCosemException(r.ToString)
                        End If
                    Else
                        ' Any other PDU while waiting ends the attempt and returns the state to
                        ' Idle.
                        State = CosemState.Idle
                        throwCosemException("Association Response expected!")
                    End If
                Case CosemState.Associated
                    ' An ExceptionResponse is reported whatever the last command was, and
                    ' mLastCommand is left unchanged.
                    If TypeOf PDUReceived Is ExceptionResponse Then
                        Dim exception As ExceptionResponse = DirectCast(PDUReceived, ExceptionResponse)
                        OnError(exception.ToString)
                        Return
                    End If
                    Select Case mLastCommand
                        Case Commands.ReadReq
                            If TypeOf PDUReceived Is ReadResponse Then
                                Dim r As ReadResponse = DirectCast(PDUReceived, ReadResponse)
                                OnReadGetCon(r.Elements)
                            Else
                                throwCosemException("ReadResponse expected!")
                            End If
                        Case Commands.WriteReq
                            If TypeOf PDUReceived Is WriteResponse Then
                                Dim r As WriteResponse = DirectCast(PDUReceived, WriteResponse)
                                OnWriteCon(r.Elements)
                            Else
                                throwCosemException("WriteResponse expected!")
                            End If
                        Case Commands.SetReq
                            If TypeOf PDUReceived Is SetResponse Then
                                Dim r As SetResponse = DirectCast(PDUReceived, SetResponse)
                                ' Only the normal subtype is decoded; its single result is wrapped
                                ' in a one-item list so SetCon always receives a list.
                                Select Case r.SubType
                                    Case SetTypeEnum.Normal
                                        Dim rn As SetResponseNormal = DirectCast(r.Value, SetResponseNormal)
                                        Dim list As New List(Of DataAccessResult)
                                        list.Add(rn.Result)
                                        OnSetCon(list)
                                    Case Else
                                        throwCosemException("Not implemented!")
                                End Select
                            Else
                                ' A ConfirmedServiceError reply is reported with its own text
                                ' instead of the generic message.
                                Dim error0 As ConfirmedServiceError = TryCast(PDUReceived, ConfirmedServiceError)
                                If error0 IsNot Nothing Then
                                    throwCosemException(error0.ToString)
                                Else
                                    throwCosemException("SetResponse expected!")
                                End If
                            End If
                        Case Commands.GetReq
                            If TypeOf PDUReceived Is GetResponse Then
                                Dim r As GetResponse = DirectCast(PDUReceived, GetResponse)
                                Select Case r.SubType
                                    Case GetTypeEnum.Normal
                                        Dim rg As GetResponseNormal = CType(r.Value, GetResponseNormal)
                                        mGetDataResultList.Add(rg.Result)
                                        mGetIndex += 1
                                        ' Example with three descriptors fetched one at a time:
                                        ' the first response gives Count 1 and mGetIndex 1, so
                                        ' descriptor 1 is requested next. The second gives 2 and
                                        ' 2, so descriptor 2 is requested. The third gives Count
                                        ' 3, equal to the list, and ReadGetCon fires with all
                                        ' three results.
                                        If mGetDataResultList.Count = mAttributeDescriptorList.Count Then
                                            OnReadGetCon(mGetDataResultList)
                                        Else
                                            Dim getReq1 As New GetRequest(mDisp)
                                            Dim getRequestNormal1 As New GetRequestNormal() With {.InvokeIdAndPriority = mDisp.GetInvokeIDPriority, .AttributeDescriptor = mAttributeDescriptorList(mGetIndex)}
                                            getReq1.SubType = GetTypeEnum.Normal
                                            getReq1.Value = getRequestNormal1
                                            ' Keeps the next response routed to this GetReq
                                            ' branch.
                                            mLastCommand = Commands.GetReq
                                            Dim bytes() As Byte = getReq1.Bytes.ToArray
                                            OnLog(bytes, getReq1.ToString, True)
                                            mDataLink.DataReq(bytes)
                                            getReq1 = Nothing
                                        End If
                                    Case GetTypeEnum.WithList
                                        Dim wList As GetResponseWithList = CType(r.Value, GetResponseWithList)
                                        ' The with-list reply already holds one result per
                                        ' descriptor and is passed on directly.
                                        OnReadGetCon(wList.Result.Elements)
                                    ' This reply carries one data block of a result too long for a
                                    ' single frame.
                                    Case GetTypeEnum.Next
                                        Dim rn As GetResponseWithDataBlock = CType(r.Value, GetResponseWithDataBlock)
                                        ' Block payloads are appended in arrival order; GetReq
                                        ' cleared mData, so only this request's blocks collect
                                        ' here.
                                        mData.AddRange(rn.Result.Result.RowData.Value)
                                        If rn.Result.LastBlock.Value Then
                                            ' On the last block the joined bytes become one Data
                                            ' result, which then counts as one descriptor's
                                            ' result, just like a GetResponseNormal.
                                            Dim d As New Data(mData)
                                            Dim getResult As New GetDataResult() With {.Type = GetDataResult.GetDataResultType.Data, .Data = d}
                                            If mAttributeDescriptorList.Count = 1 OrElse mOnlyGetRequestNormal Then 'ask for one with Get-Request-Normal
                                                mGetDataResultList.Add(getResult)
                                                mGetIndex += 1
                                                If mGetDataResultList.Count = mAttributeDescriptorList.Count Then
                                                    OnReadGetCon(mGetDataResultList)
                                                Else
                                                    Dim getReq2 As New GetRequest(mDisp)
                                                    Dim getRequestNormal1 As New GetRequestNormal() With {.InvokeIdAndPriority = mDisp.GetInvokeIDPriority, .AttributeDescriptor = mAttributeDescriptorList(mGetIndex)}
                                                    getReq2.SubType = GetTypeEnum.Normal
                                                    getReq2.Value = getRequestNormal1
                                                    mLastCommand = Commands.GetReq
                                                    Dim bytes() As Byte = getReq2.Bytes.ToArray
                                                    OnLog(bytes, getReq2.ToString, True)
                                                    mDataLink.DataReq(bytes)
                                                    getReq2 = Nothing
                                                End If
                                            Else 'ask for all with Get-Request-With-List
                                                ' In the with-list case the assembled block is
                                                ' delivered alone as a one-item list.
                                                Dim list = New List(Of GetDataResult) From {getResult}
                                                OnReadGetCon(list)
                                            End If 'list.count
                                        Else
                                            ' Not the last block yet, so the next one is requested
                                            ' by sending back the block number just received;
                                            ' mLastCommand stays GetReq, so the reply returns
                                            ' here.
                                            Dim getReq1 As New GetRequest(mDisp)
                                            getReq1.SubType = GetTypeEnum.Next
                                            Dim getRequestNext As New GetRequestNext With {.InvokeIdAndPriority = mDisp.GetInvokeIDPriority, .BlockNumber = rn.Result.BlockNumber}
                                            getReq1.Value = getRequestNext
                                            Dim bytes() As Byte = getReq1.Bytes.ToArray
                                            OnLog(bytes, getReq1.ToString, True)
                                            mDataLink.DataReq(bytes)
                                            getReq1 = Nothing
                                        End If
                                End Select
                            Else
                                throwCosemException("GetResponse expected!")
                            End If
                        Case Commands.ActionReq
                            If TypeOf PDUReceived Is ActionResponse Then
                                Dim ar As ActionResponse = DirectCast(PDUReceived, ActionResponse)
                                Select Case ar.SubType
                                    Case ActionResponseTypeEnum.Normal
                                        Dim rn As ActionResponseNormal = CType(ar.Value, ActionResponseNormal)
                                        OnActionCon(rn.Result.Elements)
                                    Case Else
                                        throwCosemException("Not implemented!")
                                End Select
                            Else
                                throwCosemException("ActionResponse expected!")
                            End If
                        ' Reached when no data service is outstanding, for example when
                        ' mLastCommand is still OpenReq after the association was accepted.
                        Case Else
                            throwCosemException("Bad last command!")
                    End Select 'mLastCommand
                Case CosemState.AssociationReleasePendig
                    ' Any other PDU during release is ignored, and the state stays
                    ' AssociationReleasePendig.
                    If TypeOf PDUReceived Is ReleaseResponse Then
                        mLastCommand = Commands.None
                        State = CosemState.Idle
                        OnReleaseCon()
                    End If
                ' Frames that arrive in Idle are only logged above.
                Case Else
            End Select 'state
        Catch ce As CosemException
            ' Both handlers add the received frame in hex so the error can be matched to its
            ' bytes; a CosemException shows only its message, any other exception, including a
            ' decode failure in PDU.GetFromBytes, its full text.
            OnError(vbCrLf & ce.Message & vbCrLf & " (" & BitConverter.ToString(e.Bytes) & ")")
        Catch ex As Exception
            OnError(ex.ToString & vbCrLf & " (" & BitConverter.ToString(e.Bytes) & ")")
        End Try
    End Sub


#End Region
End Class
End Namespace
