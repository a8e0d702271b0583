' Holds the persisted settings and runtime state of one metering device, and the security helpers
' for its DLMS/COSEM sessions. Each byte-list key or title has a hex-string twin, which is the
' form XmlSerializer stores, because the lists themselves are marked XmlIgnore. The challenge
' helpers are meant to run in order: GenerateChallenge, then the server fills StoCChallenge, then
' GetAuthenticationActionRequest, and finally IsOKAuthenticationActionResponse checks the reply
' against the same counter. The Status, Online and IsWaiting setters drive three timers. They also
' mirror values into internal variables that are created in the constructor.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Text
Imports System.Xml.Serialization
Imports System.Timers
Imports Landador.Extensions
Imports Landador.Risorse
Imports Landador.Driver.Cosem
Imports Landador.Driver.CosemIC

Namespace Driver
Partial Public Class Dispositivo
    Implements INotifyPropertyChanged, Landador.Driver.IParentObject


#Region "Public Methods - Time"

    ''' <summary>
    ''' ToLocalTime converts according to t.Kind: a Utc or Unspecified value is shifted by the
    ''' machine offset, and a Local value comes back unchanged. Without mUtcTimeZone the value is
    ''' returned as given.
    ''' </summary>
    Public Function GetLocalTime(ByVal t As DateTime) As [DateTime]
        If (mUtcTimeZone) Then
            Return t.ToLocalTime()
        Else
            Return t
        End If
    End Function

#End Region

#Region "Public Methods - Cosem security"
    Public Property Security() As Security
        Get
            Return mSecurity
        End Get
        Set(value As Security)
            mSecurity = value
        End Set
    End Property

    ''' <summary>
    ''' Raw bytes used for ciphering. The getter returns this same instance, and the hex setter
    ''' clears and refills it rather than replacing it, so references held by other code see the new
    ''' content.
    ''' </summary>
    Private mSystemTitle As New List(Of Byte)
    <XmlIgnore()>
    Public ReadOnly Property SystemTitle As List(Of Byte)
        Get
            Return mSystemTitle
        End Get
    End Property
    ''' <summary>
    ''' This is the serialized form of SystemTitle. Setting it replaces the whole list content with
    ''' the parsed bytes.
    ''' </summary>
    Public Property SystemTitleStringByte() As String
        Get
            Return mSystemTitle.ToArray().BytesToHexString()
        End Get
        Set(ByVal value As String)
            mSystemTitle.Clear()
            mSystemTitle.AddRange(value.HexStringToBytes())
        End Set
    End Property

    Private mBlockCipherKey As New List(Of Byte)
    <XmlIgnore()>
    Public ReadOnly Property BlockCipherKey As List(Of Byte)
        Get
            Return mBlockCipherKey
        End Get
    End Property
    ''' <summary>
    ''' This is the serialized twin of BlockCipherKey, and it works the same way as
    ''' SystemTitleStringByte.
    ''' </summary>
    Public Property BlockCipherKeyStringByte() As String
        Get
            Return mBlockCipherKey.ToArray().BytesToHexString()
        End Get
        Set(ByVal value As String)
            mBlockCipherKey.Clear()
            mBlockCipherKey.AddRange(value.HexStringToBytes())
        End Set
    End Property

    Private mAuthenticationKey As New List(Of Byte)
    <XmlIgnore()>
    Public ReadOnly Property AuthenticationKey As List(Of Byte)
        Get
            Return mAuthenticationKey
        End Get
    End Property
    ''' <summary>
    ''' This is the serialized twin of AuthenticationKey. The challenge code does not use these
    ''' bytes; it uses AuthenticationValue.
    ''' </summary>
    Public Property AuthenticationKeyStringByte() As String
        Get
            Return mAuthenticationKey.ToArray().BytesToHexString()
        End Get
        Set(ByVal value As String)
            mAuthenticationKey.Clear()
            mAuthenticationKey.AddRange(value.HexStringToBytes())
        End Set
    End Property

    ''' <summary>
    ''' Any stored bytes here make IsDedicatedKey true, which switches ciphering to this key and to
    ''' the dedicated PDU types.
    ''' </summary>
    Private mDedicatedKey As New List(Of Byte)
    <XmlIgnore()>
    Public ReadOnly Property DedicatedKey As List(Of Byte)
        Get
            Return mDedicatedKey
        End Get
    End Property
    Public Property DedicatedKeyStringByte() As String
        Get
            Return mDedicatedKey.ToArray().BytesToHexString()
        End Get
        Set(ByVal value As String)
            mDedicatedKey.Clear()
            mDedicatedKey.AddRange(value.HexStringToBytes())
        End Set
    End Property

    ''' <summary>
    ''' When this holds bytes, Decrypt uses it as the system title for responses in place of
    ''' SystemTitle.
    ''' </summary>
    Private mServerSystemTitle As New List(Of Byte)
    <XmlIgnore()>
    Public ReadOnly Property ServerSystemTitle() As List(Of Byte)
        Get
            Return mServerSystemTitle
        End Get
    End Property
    Public Property ServerSystemTitleStringByte() As String
        Get
            Return mServerSystemTitle.ToArray().BytesToHexString()
        End Get
        Set(ByVal value As String)
            mServerSystemTitle.Clear()
            mServerSystemTitle.AddRange(value.HexStringToBytes())
        End Set
    End Property

    ''' <summary>
    ''' These are fixed challenge bytes. GenerateChallenge uses them only when mUseCustomChallenge
    ''' is set.
    ''' </summary>
    Private mChallenge As New List(Of Byte)
    <XmlIgnore()>
    Public ReadOnly Property Challenge As List(Of Byte)
        Get
            Return mChallenge
        End Get
    End Property
    Public Property ChallengeStringByte() As String
        Get
            Return mChallenge.ToArray().BytesToHexString()
        End Get
        Set(ByVal value As String)
            mChallenge.Clear()
            mChallenge.AddRange(value.HexStringToBytes())
        End Set
    End Property
    ''' <summary>
    ''' The getter reports false while no challenge bytes are stored, even if the flag was set.
    ''' GenerateChallenge tests the raw flag instead.
    ''' </summary>
    Public Property UseCustomChallenge As Boolean
        Get
            Return mChallenge.Count > 0 AndAlso mUseCustomChallenge
        End Get
        Set(value As Boolean)
            mUseCustomChallenge = value
        End Set
    End Property
    ''' <summary>
    ''' This is set from outside after GenerateChallenge clears it. GetAuthenticationActionRequest
    ''' feeds it into the reply computation.
    ''' </summary>
    <XmlIgnore()>
    Public Property StoCChallenge() As Byte()
        Get
            Return mStoCChallenge
        End Get
        Set(ByVal value As Byte())
            mStoCChallenge = value
        End Set
    End Property
    ''' <summary>
    ''' Read-only because only GenerateChallenge assigns it. IsOKAuthenticationActionResponse uses
    ''' it to recompute the expected server reply.
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property CtoSChallenge() As Byte()
        Get
            Return mCtoSChallenge
        End Get
    End Property

    ''' <summary>
    ''' This counter is not persisted, because the InvocationCounter property is XmlIgnore, so each
    ''' new instance starts at 0.
    ''' </summary>
    Private mInvocationCounter As UInt32 = 0
    Public Sub IncrementInvocationCounter()
        ' The explicit wrap avoids VB's checked overflow exception: 4294967295 becomes 0 instead
        ' of throwing.
        If mInvocationCounter = UInt32.MaxValue Then
            mInvocationCounter = 0
        Else
            mInvocationCounter += 1
        End If
    End Sub
    <XmlIgnore()>
    Public Property InvocationCounter() As UInt32
        Get
            Return mInvocationCounter
        End Get
        Set(ByVal value As UInt32)
            mInvocationCounter = value
        End Set
    End Property

    ''' <summary>
    ''' Picks the challenge that this side will send. Landis meters get an empty array, a custom
    ''' challenge is copied from mChallenge, and otherwise DlmsChippering builds one from
    ''' mAuthentication.
    ''' </summary>
    Public Sub GenerateChallenge()
        If IsLandis Then
            mCtoSChallenge = New Byte(-1) {} ' use empty value
        Else
            If mUseCustomChallenge Then
                mCtoSChallenge = mChallenge.ToArray()
            Else
                mCtoSChallenge = Secure.DlmsChippering.GenerateChallenge(mAuthentication)
            End If
        End If
        ' Clears the server challenge so a value from an earlier association cannot be reused with
        ' the new one.
        mStoCChallenge = Nothing
    End Sub

    Public Function GetInvokeIDPriority() As InvokeIdAndPriority
        ' The invoke id is always 1. Priority is set when mPriority is 1 or bit 9 of mConformance
        ' is on, and the service-class flag is set when mServiceClass is 1.
        Return GetInvokeIDPriority(1, mPriority = 1 OrElse mConformance.Bit(9), mServiceClass = 1)
    End Function
    Public Function GetInvokeIDPriority(ByVal invokeId As Integer, ByVal priority As Boolean, ByVal serviceClass As Boolean) As InvokeIdAndPriority
        Return New InvokeIdAndPriority(invokeId, priority, serviceClass)
    End Function

    ''' <summary>
    ''' Accepts only a Normal response that carries exactly one result with Success. It then
    ''' compares the returned octet string with the value computed locally from CtoSChallenge.
    ''' </summary>
    Friend Function IsOKAuthenticationActionResponse(ByVal AR As ActionResponse) As Boolean
        If(AR.SubType = ActionResponseTypeEnum.Normal) then
            Dim ARN As ActionResponseNormal = CType(AR.Value, ActionResponseNormal)
            If(ARN.Result.Elements.Count = 1) then
                Dim SAR as SingleActionResponse = ARN.Result.Elements(0)
                if((CType(SAR.Result.Value,ActionResult.ActionResultValues)) = ActionResult.ActionResultValues.Success) then ' verify if accepted
                    ' The cast assumes the return parameters hold an OctetString. Any other type
                    ' throws an exception here rather than returning False.
                    Dim ActionResponseResult As Byte() = CType(SAR.ReturnParameters.Value, OctetString).Value
                    Dim key As Byte() = System.Text.Encoding.ASCII.GetBytes(AuthenticationValue)
                    ' The counter is read, not incremented. The check therefore matches only if it
                    ' still holds the value that GetAuthenticationActionRequest left in it.
                    Dim Challenge As Byte() = Secure.DlmsChippering.Secure(Me, InvocationCounter, CtoSChallenge, key)
                    ' A length mismatch falls through to False. With equal lengths, the first
                    ' differing byte returns False.
                    If(Challenge.Length = ActionResponseResult.Length) Then
                        For i As Integer =0 To Challenge.Length - 1
                            If Challenge(i) <> ActionResponseResult(i) Then
                                Return false
                            End If
                        Next
                        Return true
                    End If
                End If
            End If
        End If
        Return false
    End function

    ''' <summary>
    ''' Builds the action request that answers the server challenge, using the
    ''' reply-to-authentication method descriptor from AssociationLN.
    ''' </summary>
    Friend Function GetAuthenticationActionRequest() As ActionRequest
        Dim sar As New ActionRequest(me)

        Dim arn As New ActionRequestNormal()
        arn.InvokeIdAndPriority = GetInvokeIDPriority()
        With sar
            With arn
                Dim association As New AssociationLN()
                .MethodDescriptor = association.ActionReplyToHlsAuthentication()

                Dim dm_out As New Cosem.Data()
                Dim os As New OctetString()

                Dim key As Byte() = System.Text.Encoding.ASCII.GetBytes(AuthenticationValue)
                ' The increment comes before Secure is called, so the request is computed with the
                ' new counter value. For example, a counter of 5 produces a reply made with 6.
                IncrementInvocationCounter()
                Dim challenge As Byte() = Secure.DlmsChippering.Secure(Me, InvocationCounter, StoCChallenge, key)
                os.Value = challenge
                dm_out.Value = os
                .MethodInvocationParameters = dm_out
            End With
            .Value = arn
            .SubType = ActionTypeEnum.Normal
        End With

        Return sar
    End Function

    ''' <summary>
    ''' Succeeds only if the response has exactly one element and its result is Success. An empty or
    ''' multi-element response returns False.
    ''' </summary>
    Friend Function IsOKAuthenticationWriteResponse(ByVal WR As WriteResponse) As Boolean
        If (WR.Elements.Count = 1 AndAlso CType(WR.Elements(0).Type, DataAccessResult.DataAccessResultValues) = DataAccessResult.DataAccessResultValues.Success) Then
            Return True
        Else
            Return False
        End If
    End Function

    
#End Region

#Region "Public Methods - ciphering"

    ''' <summary>
    ''' A non-empty DedicatedKey takes precedence over BlockCipherKey. SystemTitle and
    ''' AuthenticationKey are passed in both cases.
    ''' </summary>
    Private Function getAesGcmParameters() As Secure.AesGcmParameter
        If IsDedicatedKey Then
            Return New Secure.AesGcmParameter(Me.Security, Me.SystemTitle, Me.DedicatedKey, Me.AuthenticationKey)
        Else
            Return New Secure.AesGcmParameter(Me.Security, Me.SystemTitle, Me.BlockCipherKey, Me.AuthenticationKey)
        End If
    End Function

    ''' <summary>
    ''' Prepares and decrypts a received ciphered payload. The returned result holds both the
    ''' ciphered and the decrypted bytes plus the header fields.
    ''' </summary>
    Public Function Decrypt(ByVal type As PDU.PduType, ByVal bytes As List(Of Byte)) As Secure.CipherResult
        Dim pa As Secure.AesGcmParameter = getAesGcmParameters()
        ' For responses, the server's own title is used when one is known. Requests, or an empty
        ' ServerSystemTitle, keep the local SystemTitle.
        If(PDU.IsResponse(type) AndAlso ServerSystemTitle.Count >0 ) then
            pa.SystemTitle.Clear()
            pa.SystemTitle.AddRange(ServerSystemTitle)
        End If
        ' Inserts the ciphered-type tag byte at the front of the caller's list. This changes the
        ' list that was passed in, and the tagged list is what gets stored and decrypted.
        bytes.Insert(0, CByte(GetCryptedType(type)))
        Dim res As New Secure.CipherResult()
        res.ValueCrypted.Clear()
        res.ValueCrypted.AddRange(bytes)
        res.ValueDecrypted.Clear()
        res.ValueDecrypted.AddRange(Secure.DlmsChippering.DecryptAesGcm(pa, bytes))

        ' These fields are read back from pa after DecryptAesGcm has run, so they reflect whatever
        ' that call stored in the parameter object.
        res.InvocationCounter = pa.InvocationCounter
        res.Security = pa.Security
        res.SecuritySuite = pa.SecuritySuite
        res.PduType = pa.PduType
        Return res
    End Function

    ''' <summary>
    ''' Unlike GetAuthenticationActionRequest, this does not increment InvocationCounter. Callers
    ''' that need a fresh counter for each frame must call IncrementInvocationCounter first.
    ''' </summary>
    Public Function Encrypt(ByVal type As PDU.PduType, ByVal bytes As List(Of Byte)) As List(Of Byte)
        Dim pa As Secure.AesGcmParameter = getAesGcmParameters()
        pa.PduType = GetCryptedType(type)
        pa.InvocationCounter = InvocationCounter
        Return Secure.DlmsChippering.EncryptAesGcm(pa, bytes)
    End Function

    ''' <summary>
    ''' Maps a plain PDU type to its dedicated-key variant when DedicatedKey holds bytes, and to its
    ''' global variant otherwise.
    ''' </summary>
    Public Function GetCryptedType(ByVal type As PDU.PduType) As PDU.PduType
        If IsDedicatedKey Then
            Return PDU.GetDedType(type)
        Else
            Return PDU.GetGloType(type)
        End If
    End Function
#End Region

#Region "Properties"

    Public ReadOnly Property IsReferencingLN As Boolean
        Get
            Return mReferencing = ReferencingType.LN
        End Get
    End Property
    ''' <summary>
    ''' Any non-zero security setting counts as ciphered.
    ''' </summary>
    Public ReadOnly Property IsCiphered As Boolean
        Get
            Return mSecurity <> 0
        End Get
    End Property
    Public ReadOnly Property IsDedicatedKey As Boolean
        Get
            Return mDedicatedKey.Count > 0
        End Get
    End Property


    Private mTimeout As Integer = 1000
    Public Property Timeout() As Integer
        Get
            Return mTimeout
        End Get
        Set(ByVal value As Integer)
            mTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' Value in seconds. The Online and Status setters multiply it by 1000 for the timer interval,
    ''' so the default 30 gives 30000 ms.
    ''' </summary>
    Private mWatchTime As Integer = 30
    Public Property WatchTime() As Integer
        Get
            Return mWatchTime
        End Get
        Set(ByVal value As Integer)
            mWatchTime = value
        End Set
    End Property

    ''' <summary>
    ''' Turning the device off forces Status to Disconnesso. Because the Status setter checks
    ''' mAttivo, which is already False here, no other status can be set while inactive.
    ''' </summary>
    Public Property Attivo() As Boolean
        Get
            Return mAttivo
        End Get
        Set(ByVal value As Boolean)
            mAttivo = value
            VariableActive.Value = mAttivo
            If Not mAttivo Then
                Status = StatoEnum.Disconnesso
            End If
        End Set
    End Property

    Private mDescription As String = String.Empty    'descrizione del dispositivo
    Public Property Description() As String
        Get
            Return mDescription
        End Get
        Set(ByVal value As String)
            mDescription = value
        End Set
    End Property

    Private mStartAt300 As Boolean = False
    Public Property StartAt300() As Boolean
        Get
            Return mStartAt300
        End Get
        Set(ByVal value As Boolean)
            mStartAt300 = value
        End Set
    End Property

    Private mModeA As Boolean = False
    Public Property ModeA() As Boolean
        Get
            Return mModeA
        End Get
        Set(ByVal value As Boolean)
            mModeA = value
        End Set
    End Property

    Private mWaitReadout As Boolean = False
    Public Property WaitReadout() As Boolean
        Get
            Return mWaitReadout
        End Get
        Set(ByVal value As Boolean)
            mWaitReadout = value
        End Set
    End Property

    Private mSendNullString As Boolean = False
    Public Property SendNullString() As Boolean
        Get
            Return mSendNullString
        End Get
        Set(ByVal value As Boolean)
            mSendNullString = value
        End Set
    End Property

    Public Property ReadReadout2() As Boolean
        Get
            Return mReadReadout2
        End Get
        Set(ByVal value As Boolean)
            mReadReadout2 = value
        End Set
    End Property

    Public Property ReadReadout3() As Boolean
        Get
            Return mReadReadout3
        End Get
        Set(ByVal value As Boolean)
            mReadReadout3 = value
        End Set
    End Property

    Public Property ReadoutNum() As Integer
        Get
            Return mReadoutNum
        End Get
        Set(ByVal value As Integer)
            ' Only 3 through 9 are kept. Anything else, for example 2 or 10, is stored as 0.
            Select Case value
                Case 3 To 9
                    mReadoutNum = value
                Case Else
                    mReadoutNum = 0
            End Select
        End Set
    End Property

    Private mMeterType As MeterType = MeterType.Generic
    Public Property MeterType() As MeterType
        Get
            Return mMeterType
        End Get
        Set(ByVal value As Landador.Driver.MeterType)
            mMeterType = value
        End Set
    End Property

    ''' <summary>
    ''' The config is looked up on every access, so a change of MeterType is reflected at once.
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property MeterConfig As MeterConfig
        Get
            Return LandadorApplication.MetersConfig.GetMeterConfig(mMeterType)
        End Get
    End Property
    Public ReadOnly Property IsA1700() As Boolean
        Get
            Return mMeterType = MeterType.ElsterA1700i
        End Get
    End Property
    Public ReadOnly Property IsItron() As Boolean
        Get
            Return mMeterType = MeterType.Itron
        End Get
    End Property
    Public ReadOnly Property IsCewePrometer() As Boolean
        Get
            Return mMeterType = MeterType.CewePrometer
        End Get
    End Property
    Public ReadOnly Property IsEMH() As Boolean
        Get
            Return mMeterType = MeterType.EMH
        End Get
    End Property
    Public ReadOnly Property IsIskra() As Boolean
        Get
            Return mMeterType = MeterType.Iskra
        End Get
    End Property
    Public ReadOnly Property IsDPEE() As Boolean
        Get
            Return mMeterType = MeterType.DPEE
        End Get
    End Property
    Public ReadOnly Property IsLandis() As Boolean
        Get
            Return mMeterType = MeterType.Landis
        End Get
    End Property
    Public ReadOnly Property IsMetCom() As Boolean
        Get
            Return mMeterType = MeterType.MetCom
        End Get
    End Property
    Public ReadOnly Property IsHoneywellAS3x00() As Boolean
        Get
            Return mMeterType = MeterType.HoneywellAS3x00
        End Get
    End Property
    Public ReadOnly Property IsPozyton() As Boolean
        Get
            Return mMeterType = MeterType.Pozyton
        End Get
    End Property

    ''' <summary>
    ''' Always false for the Dlms protocol. Under IEC, only the listed meter types, including
    ''' Landis2, enable profile download.
    ''' </summary>
    Public ReadOnly Property IsDownlaodProfileEnabled() As Boolean
        Get
            If (Not IsProtocolIEC) Then Return False
            Select Case mMeterType
                Case MeterType.EMH, MeterType.Iskra, MeterType.Landis, MeterType.MetCom, MeterType.HoneywellAS3x00, MeterType.Landis2, MeterType.DPEE
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    Private mIecSerialParameters As New SerialParameters    'parametri per protocollo IEC
    Public Property IecSerialParameters() As SerialParameters
        Get
            Return mIecSerialParameters
        End Get
        Set(ByVal value As SerialParameters)
            mIecSerialParameters = value
        End Set
    End Property

    Private mDlmsSerialParameters As New SerialParameters   'parametri per protocollo Dlms
    Public Property DlmsSerialParameters() As SerialParameters
        Get
            Return mDlmsSerialParameters
        End Get
        Set(ByVal value As SerialParameters)
            mDlmsSerialParameters = value
        End Set
    End Property

    Public Property Readout() As Boolean
        Get
            Return mReadout
        End Get
        Set(ByVal value As Boolean)
            mReadout = value
        End Set
    End Property

    Private mProtocolType As ProtocolType = ProtocolType.IEC   'tipo di protocollo: IEC o Dlms
    Public Property ProtocolType() As ProtocolType
        Get
            Return mProtocolType
        End Get
        Set(ByVal value As ProtocolType)
            mProtocolType = value
        End Set
    End Property

    Public ReadOnly Property IsProtocolIEC() As Boolean
        Get
            Return mProtocolType = ProtocolType.IEC
        End Get
    End Property

    Private mStartWithIEC As Boolean = True
    Public Property StartWithIEC() As Boolean
        Get
            Return mStartWithIEC
        End Get
        Set(ByVal value As Boolean)
            mStartWithIEC = value
        End Set
    End Property

    Public Property IecWriteCommandW1() As Boolean
        Get
            Return mIecWriteCommandW1
        End Get
        Set(ByVal value As Boolean)
            mIecWriteCommandW1 = value
        End Set
    End Property

    Private mSapAssignmentList As New List(Of AssignmentElement)
    Public ReadOnly Property SapAssignmentList As List(Of AssignmentElement)
        Get
            Return mSapAssignmentList
        End Get
    End Property

    Private mInterfaceClassList As New InterfaceClassList
    <XmlIgnore()>
    Public ReadOnly Property InterfaceClassList As InterfaceClassList
        Get
            Return mInterfaceClassList
        End Get
    End Property

    ''' <summary>
    ''' Passing the target to all three timers makes their Elapsed events run on that object's
    ''' thread instead of a thread-pool thread.
    ''' </summary>
    <XmlIgnore()>
    Public Property Target() As ISynchronizeInvoke
        Get
            Return mTarget
        End Get
        Set(ByVal value As ISynchronizeInvoke)
            mTarget = value
            mTmrPresenza.SynchronizingObject = mTarget
            mTmrPresenzaVar.SynchronizingObject = mTarget
            tmrWait.SynchronizingObject = mTarget
        End Set
    End Property

    <XmlIgnore()>
    Public Property Connessione() As Connessione
        Get
            Return mParent
        End Get
        Set(ByVal value As Connessione)
            mParent = value
        End Set
    End Property

    ''' <summary>
    ''' Going online stops the presence timer. Going offline restarts it with WatchTime seconds, and
    ''' because its AutoReset is False it fires once per offline transition.
    ''' </summary>
    <XmlIgnore()>
    Public Property Online() As Boolean
        Get
            Return mOnline
        End Get
        Set(ByVal value As Boolean)
            If value Then
                mOnline = True
                mTmrPresenza.Stop()
            Else
                mOnline = False
                mTmrPresenza.Interval = mWatchTime * 1000
                mTmrPresenza.Start()
                Logger.WriteTrace(testoLog(TestiCommon.Offline), True)
            End If
        End Set
    End Property

    <XmlIgnore()>
    Public Property Status() As StatoEnum
        Get
            Return mStato
        End Get
        Set(ByVal value As StatoEnum)
            ' An inactive device can only be Disconnesso, whatever value is requested.
            If Not mAttivo Then
                value = StatoEnum.Disconnesso
            End If
            ' A status of 0 or Indefinito is copied to every variable, and Errore marks every
            ' variable Indefinito. Other values leave the variables' own status unchanged.
            If value = 0 OrElse value = StatoEnum.Indefinito Then
                For Each v As Variabile In Variabili
                    v.Status = value
                Next
            ElseIf value = StatoEnum.Errore Then
                For Each v As Variabile In Variabili
                    v.Status = StatoEnum.Indefinito
                Next
            End If
            ' Only Connesso keeps the repeating variable-presence timer running. It is started
            ' only if it is not already enabled, so a repeated Connesso does not reset its
            ' interval.
            If value = StatoEnum.Connesso Then
                If Not mTmrPresenzaVar.Enabled Then
                    mTmrPresenzaVar.Interval = mWatchTime * 1000
                    mTmrPresenzaVar.Start()
                End If
            Else
                mTmrPresenzaVar.Stop()
            End If
            ' VariableStatus is written only on a real change, but OnChanged is raised on every
            ' assignment, including repeated ones.
            If value <> mStato Then
                mStato = value
                VariableStatus.Value = mStato
            End If
            OnChanged()
        End Set
    End Property

    Private mVariabiliInterne As New List(Of VarInternal)

    Friend ReadOnly Property VariableRefresh() As VarInternal
        Get
            Return mVariableRefresh
        End Get
    End Property
    Friend ReadOnly Property VariableActive() As VarInternal
        Get
            Return mVariableActive
        End Get
    End Property
    Friend ReadOnly Property VariableStatus() As VarInternal
        Get
            Return mVariableStatus
        End Get
    End Property
    Friend ReadOnly Property VariableReadProfile() As VarInternal
        Get
            Return mVariableReadProfile
        End Get
    End Property
    Friend ReadOnly Property VariableProfileName() As VarInternal
        Get
            Return mVariableProfileName
        End Get
    End Property
    Public ReadOnly Property VariableProfileIsRange() As VarInternal
        Get
            Return mVariableProfileIsRange
        End Get
    End Property
    Friend ReadOnly Property VariableReadProfileFrom() As VarInternal
        Get
            Return mVariableReadProfileFrom
        End Get
    End Property
    Friend ReadOnly Property VariableReadProfileTo() As VarInternal
        Get
            Return mVariableReadProfileTo
        End Get
    End Property
    Public ReadOnly Property VariableProfileIsEntry() As VarInternal
        Get
            Return mVariableProfileIsEntry
        End Get
    End Property
    Public ReadOnly Property VariableProfileEntryFrom() As VarInternal
        Get
            Return mVariableProfileEntryFrom
        End Get
    End Property
    Public ReadOnly Property VariableProfileEntryTo() As VarInternal
        Get
            Return mVariableProfileEntryTo
        End Get
    End Property

    ''' <summary>
    ''' Creates the internal variables that expose device controls such as refresh, active and
    ''' profile-read parameters. These must exist before Status is first set, because the Status
    ''' setter writes to VariableStatus.
    ''' </summary>
    Private Sub addInternalVariables()
        mVariableRefresh = New VarInternal("Property.Refresh", String.Empty, True, False, Me)
        mVariableActive = New VarInternal("Property.Active", String.Empty, True, True, Me)
        mVariableStatus = New VarInternal("Property.Status", "0=Disconnected, 1=Connected, 2=Error", False, StatoEnum.Disconnesso, Me)
        mVariableReadProfile = New VarInternal("Property.ReadProfile", String.Empty, True, False, Me)
        mVariableProfileName = New VarInternal("Property.ProfileName", String.Empty, True, "00-00-00-00-00-00", Me)
        ' Midnight of the current day. The default profile window starts one day earlier plus one
        ' minute and ends at this midnight, so it covers the previous day.
        Dim today As Date = New Date(Now.Year, Now.Month, Now.Day)
        mVariableProfileIsRange = New VarInternal("Property.ProfileIsRange", String.Empty, True, False, Me)
        mVariableReadProfileFrom = New VarInternal("Property.ReadProfileFrom", String.Empty, True, today.AddDays(-1).AddMinutes(1), Me)
        mVariableReadProfileTo = New VarInternal("Property.ReadProfileTo", String.Empty, True, today, Me)
        mVariableProfileIsEntry = New VarInternal("Property.ProfileIsEntry", String.Empty, True, False, Me)
        ' The entry range defaults to 1 through 1. The values are UInteger (1UI) so that the
        ' variables hold unsigned values.
        mVariableProfileEntryFrom = New VarInternal("Property.ProfileEntryFrom", String.Empty, True, 1UI, Me)
        mVariableProfileEntryTo = New VarInternal("Property.ProfileEntryTo", String.Empty, True, 1UI, Me)
        mVariabiliInterne.Add(mVariableRefresh)
        mVariabiliInterne.Add(mVariableActive)
        mVariabiliInterne.Add(mVariableStatus)
        mVariabiliInterne.Add(mVariableReadProfile)
        mVariabiliInterne.Add(mVariableProfileName)
        mVariabiliInterne.Add(mVariableProfileIsRange)
        mVariabiliInterne.Add(mVariableReadProfileFrom)
        mVariabiliInterne.Add(mVariableReadProfileTo)
        mVariabiliInterne.Add(mVariableProfileIsEntry)
        mVariabiliInterne.Add(mVariableProfileEntryFrom)
        mVariabiliInterne.Add(mVariableProfileEntryTo)
    End Sub

    Private mRefreshTime As Integer = 30
    Public Property RefreshTime() As Integer
        Get
            Return mRefreshTime
        End Get
        Set(ByVal value As Integer)
            mRefreshTime = value
        End Set
    End Property

    ''' <summary>
    ''' Returns -1 when there is no connection, and also when the connection's list does not contain
    ''' this device, because IndexOf returns -1 then.
    ''' </summary>
    Public ReadOnly Property Index() As Integer
        Get
            If Connessione Is Nothing Then
                Return -1
            Else
                Return Connessione.Dispositivi.IndexOf(Me)
            End If
        End Get
    End Property

#End Region

#Region "Stato e fase dispositivo"

    Private mFase As Fase = Fase.Start
    <XmlIgnore()>
    Friend Property Fase() As Fase
        Get
            Return mFase
        End Get
        Set(ByVal value As Fase)
            ' Logs only actual phase changes, so repeated assignments of the same phase do not
            ' flood the trace.
            If mFase <> value Then
                mFase = value
                Logger.WriteTrace(testoLog(TestiApp.Fase & " = " & mFase.ToString()), True)
            End If
        End Set
    End Property

    Private mIsWaiting As Boolean = False 'il dispositivo non deve lavorare fino a quando un timer spegne questo flag
    <XmlIgnore()>
    Public Property IsWaiting() As Boolean
        Get
            Return mIsWaiting
        End Get
        Set(ByVal value As Boolean)
            ' The lock keeps the flag, the timer restart and the clock-flag reset consistent when
            ' several threads set this at once.
            SyncLock Me
                mIsWaiting = value
                If mIsWaiting Then
                    'avvio timer
                    If (mRefreshTime = 0) Then
                        tmrWait.Interval = 100
                    Else
                        tmrWait.Interval = mRefreshTime * 1000
                    End If
                    tmrWait.Start()
                    ' Each new wait cycle allows one more clock update, because IsClockToUpdate
                    ' sets this flag once it returns True.
                    mClockToUpdateAlreadyDone = False
                End If
            End SyncLock
        End Set
    End Property

    Private mResponseOnSetMode As Boolean = True
    Public Property ResponseOnSetMode() As Boolean
        Get
            Return mResponseOnSetMode
        End Get
        Set(ByVal value As Boolean)
            mResponseOnSetMode = value
        End Set
    End Property

    Private mSleepAfterSetMode As Integer = 300
    Public Property SleepAfterSetMode() As Integer
        Get
            Return mSleepAfterSetMode
        End Get
        Set(ByVal value As Integer)
            mSleepAfterSetMode = value
        End Set
    End Property


    Private mTask As MeterTask = MeterTask.None
    <XmlIgnore()>
    Public Property Task() As MeterTask
        Get
            Return mTask
        End Get
        Set(ByVal value As MeterTask)
            If mTask <> value Then
                mTask = value
                Logger.WriteTrace(testoLog("Task = " & mTask.ToString), True)
            End If
        End Set
    End Property

#End Region


#Region "Modem"

    Private mModemEnabled As Boolean = False
    Public Property ModemEnabled() As Boolean
        Get
            Return mModemEnabled
        End Get
        Set(ByVal value As Boolean)
            mModemEnabled = value
        End Set
    End Property

    Private mModemTelephon As String = String.Empty
    Public Property ModemTelephon() As String
        Get
            Return mModemTelephon
        End Get
        Set(ByVal value As String)
            mModemTelephon = value
        End Set
    End Property

    Private mModemTimeout As Integer = 0
    Public Property ModemTimeout As Integer
        Get
            Return mModemTimeout
        End Get
        Set(ByVal value As Integer)
            mModemTimeout = value
        End Set
    End Property

    Private mModemUseATD As Boolean = False
    Public Property ModemUseATD As Boolean
        Get
            Return mModemUseATD
        End Get
        Set(ByVal value As Boolean)
            mModemUseATD = value
        End Set
    End Property

    ''' <summary>
    ''' Needs a COM connection, the modem enabled and a non-empty phone number. It reads Connessione
    ''' without a null check, so a connection must be assigned first.
    ''' </summary>
    Public ReadOnly Property IsModem As Boolean
        Get
            Return Connessione.TipoConnessione = TipiConnessione.ConnCOM AndAlso ModemEnabled AndAlso ModemTelephon.Length > 0
        End Get
    End Property

#End Region

#Region "Time update"

    Public Property ClockVariableName As String
        Get
            ' The getter also clears a stored name that is null or that names no existing
            ' variable. After that, the field stays empty until it is set again.
            If String.IsNullOrEmpty(mClockVariableName) Then
                mClockVariableName = String.Empty
            ElseIf GetVariabile(mClockVariableName) Is Nothing Then
                mClockVariableName = String.Empty
            End If
            Return mClockVariableName
        End Get
        Set(value As String)
            mClockVariableName = value
        End Set
    End Property
    <XmlIgnore()>
    Public ReadOnly Property ClockVariable() As Landador.Driver.Variabile
        Get
            If mClockVariableName.IsEmptyOrWhiteSpace() Then
                Return Nothing
            Else
                Return GetVariabile(mClockVariableName)
            End If
        End Get
    End Property

    ''' <summary>
    ''' ClockDiffMin and ClockDiffMax are compared against a difference in seconds in
    ''' IsClockToUpdate.
    ''' </summary>
    Private mClockDiffMin As Integer = MAX_NUMERO_RIGHE_P
    Public Property ClockDiffMin As Integer
        Get
            Return mClockDiffMin
        End Get
        Set(value As Integer)
            mClockDiffMin = value
        End Set
    End Property
    Private mClockDiffMax As Integer = 60       'default update max delta 60s
    Public Property ClockDiffMax As Integer
        Get
            Return mClockDiffMax
        End Get
        Set(value As Integer)
            mClockDiffMax = value
        End Set
    End Property
    Private mEnableClockDiffMax As Boolean = True
    Public Property EnableClockDiffMax As Boolean
        Get
            Return mEnableClockDiffMax
        End Get
        Set(value As Boolean)
            mEnableClockDiffMax = value
        End Set
    End Property

    Private mClockToUpdateAlreadyDone As Boolean = False
    ''' <summary>
    ''' Returns True at most once per wait cycle. For example, with a minimum of 10 and a maximum of
    ''' 60, a meter clock 45 s away from its read time gives True. A 5 s gap, or a 90 s gap while
    ''' the maximum is enabled, gives False.
    ''' </summary>
    Public Function IsClockToUpdate() As Boolean
        If Not mClockToUpdateAlreadyDone Then
            If Not ClockVariableName.IsEmptyOrWhiteSpace() Then
                Dim clockVar As Variabile = Me.ClockVariable
                ' A DateTime compared with Nothing is its default value, so this skips a clock
                ' variable that has never been read.
                If Not clockVar.LastReadTime = Nothing Then
                    If TypeOf clockVar.Value Is DateTime Then
                        Dim DiffSecs As Double = Math.Abs((CType(clockVar.Value, DateTime) - clockVar.LastReadTime).TotalSeconds)
                        ' The difference must be strictly above the minimum. The upper bound
                        ' applies only while EnableClockDiffMax is True.
                        Dim res As Boolean = DiffSecs > mClockDiffMin AndAlso (Not mEnableClockDiffMax OrElse DiffSecs < mClockDiffMax)
                        If (res) Then mClockToUpdateAlreadyDone = True
                        Return res
                    End If
                End If
            End If
        End If
        Return False
    End Function
#End Region

#Region "On Demand profile"
    Private mFormGenericProfileIndex As Integer = -1
    Public Property FormGenericProfileIndex As Integer
        Get
            Return mFormGenericProfileIndex
        End Get
        Set(value As Integer)
            mFormGenericProfileIndex = value
        End Set
    End Property
    Public Property SelectByRange As Boolean
        Get
            Return mSelectByRange
        End Get
        Set(value As Boolean)
            mSelectByRange = value
        End Set
    End Property
    Public Property SelectByEntry As Boolean
        Get
            Return mSelectByEntry
        End Get
        Set(value As Boolean)
            mSelectByEntry = value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the profile list from scratch, keeping object-list entries whose ClassID is 7. The
    ''' cast throws if such an entry's instance is not a ProfGeneric.
    ''' </summary>
    Public Sub UpdateGenericProfile()
        mGenericProfileList.Clear()
        For Each ole As ObjectListElement In mObjectList
            If ole.ClassID = 7 Then
                mGenericProfileList.Add(CType(ole.ClassInstance, ProfGeneric))
            End If
        Next
    End Sub


#End Region

    Public Sub New()
        ' The internal variables are created first, because the Status assignment below writes to
        ' VariableStatus.
        addInternalVariables()
        ' Sets the field directly rather than going through the Online setter, so the presence
        ' timer is not started and no offline message is logged.
        mOnline = True
        mTmrPresenza.AutoReset = False
        ' The variable-presence timer repeats while the device is connected. The device-presence
        ' and wait timers fire once each time they are started.
        mTmrPresenzaVar.AutoReset = True
        tmrWait.AutoReset = False
        Status = StatoEnum.Disconnesso
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function

    Friend Function testoLog(ByVal msg As String) As String
        ' Delegates formatting to the parent connection, so a parent must be set before anything
        ' logs.
        Return mParent.testoLog(Me, msg)
    End Function
End Class
End Namespace
