' Meter stand-in (see Program.vb): the meter's COSEM application layer. It opens associations
' (AARQ/AARE: no security, LOW password, HLS by AES or GMAC, ciphering by security suite 0) and answers
' GET/SET/ACTION (LN) and Read/Write (SN) from the object table.
Imports System.Security.Cryptography
Imports System.Text

Friend Class CosemServer
    Private Shared ReadOnly AssociationLn As Byte() = {0, 0, 40, 0, 0, 255}
    Private Const ServerMaxPdu As Integer = 1024

    Private ReadOnly mName As String
    Private mAssociated As Boolean
    Private mAuthPending As Boolean
    Private mLN As Boolean = True
    Private mMechanism As Integer
    Private mClientTitle As Byte() = {}
    Private mStoC As Byte() = {}
    Private mCtoS As Byte() = {}
    Private mDedicatedKey As Byte()
    Private mMaxPdu As Integer = 65535
    Private mServerIc As UInteger
    ' the ciphered request being answered
    Private mReqCiphered As Boolean
    Private mReqSc As Byte
    Private mReqIc As UInteger
    ' a long GET in progress
    Private mBlock As Byte()
    Private mBlockNr As Integer
    Private mBlockSize As Integer

    Public Sub New(ByVal name As String)
        mName = name
    End Sub

    ''' <summary>
    ''' The answer to one APDU, or Nothing when none is due.
    ''' </summary>
    Public Function Handle(ByVal apdu As Byte()) As Byte()
        Try
            Return dispatch(apdu)
        Catch ex As Exception
            Log(mName, "bad APDU (" & ex.Message & "): " & HexOf(apdu))
            Return New Byte() {&HD8, 2, 2} ' exception-response: service-unknown, service-not-supported
        End Try
    End Function

    Private Function dispatch(ByVal apdu As Byte()) As Byte()
        Select Case apdu(0)
            Case &H60
                Return associate(apdu)
            Case &H62
                mAssociated = False
                Log(mName, "RLRQ -> RLRE")
                Return New Byte() {&H63, 3, &H80, 1, 0}
        End Select
        If Not mAssociated Then
            Log(mName, "request without association: " & HexOf(apdu, 16))
            Return New Byte() {&HD8, 1, 3}
        End If
        Dim plain As Byte() = apdu
        mReqCiphered = False
        Dim glo As Boolean = New Byte() {&H25, &H26, &HC8, &HC9, &HCB}.Contains(apdu(0))
        Dim ded As Boolean = New Byte() {&H45, &H46, &HD0, &HD1, &HD3}.Contains(apdu(0))
        If glo OrElse ded Then
            plain = Unprotect(apdu, If(ded, dedicatedKey(), Config.Ek), mClientTitle, Config.Ak, mReqSc, mReqIc)
            If plain Is Nothing Then
                Log(mName, "ciphered request: authentication tag mismatch")
                Return Nothing
            End If
            mReqCiphered = True
            Log(mName, "deciphered (SC " & mReqSc.ToString("X2") & ", IC " & mReqIc & "): " & HexOf(plain, 24))
        End If
        Dim resp As Byte() = service(plain)
        If resp IsNot Nothing AndAlso mReqCiphered AndAlso resp(0) <> &HD8 Then
            mServerIc += 1UI
            Dim tag As Integer = resp(0) + If(resp(0) >= &HC0, If(ded, &H10, 8), If(ded, &H40, &H20))
            resp = Protect(CByte(tag), mReqSc, mServerIc, If(ded, dedicatedKey(), Config.Ek), Config.SysTitle, Config.Ak, resp)
        End If
        Return resp
    End Function

    ''' <summary>
    ''' Without a dedicated key from the AARQ's InitiateRequest, this stub falls back to Config.Dk
    ''' and then to Config.Ek. Under the DLMS standard, dedicated ciphering uses only the key sent
    ''' in the InitiateRequest.
    ''' </summary>
    Private Function dedicatedKey() As Byte()
        If mDedicatedKey IsNot Nothing Then Return mDedicatedKey
        Return If(Config.Dk, Config.Ek)
    End Function

    Private Function service(ByVal p As Byte()) As Byte()
        Select Case p(0)
            Case &HC0 : Return getService(p)
            Case &HC1 : Return setService(p)
            Case &HC3 : Return actionService(p)
            Case &H5 : Return readService(p)
            Case &H6 : Return writeService(p)
        End Select
        Log(mName, "unsupported service " & p(0).ToString("X2"))
        Return New Byte() {&HD8, 2, 2}
    End Function

#Region "Association"

    Private Function associate(ByVal apdu As Byte()) As Byte()
        Dim pos As Integer = 1
        ReadLen(apdu, pos)
        Dim context As Byte = 1
        Dim auth As Byte() = {}
        Dim user As Byte() = Nothing
        mClientTitle = New Byte() {}
        mMechanism = 0
        While pos < apdu.Length
            Dim tag As Byte = apdu(pos)
            pos += 1
            Dim l As Integer = ReadLen(apdu, pos)
            Dim v As Byte() = apdu.Skip(pos).Take(l).ToArray
            pos += l
            Select Case tag
                Case &HA1 : context = v(v.Length - 1)
                Case &HA6 : mClientTitle = v.Skip(2).ToArray
                Case &H8B : mMechanism = v(v.Length - 1)
                Case &HAC : auth = v.Skip(2).ToArray
                Case &HBE : user = v.Skip(2).ToArray
            End Select
        End While
        mAssociated = False
        mAuthPending = False
        mBlock = Nothing
        mDedicatedKey = Nothing
        mLN = (context = 1 OrElse context = 3)
        Dim ciphered As Boolean = context >= 3
        mCtoS = auth

        ' user-information: an initiate request, plain or ciphered
        Dim initiate As Byte() = user
        Dim sc As Byte = &H30
        Dim ic As UInteger
        Dim cipherTag As Byte = 0
        If user IsNot Nothing AndAlso (user(0) = &H21 OrElse user(0) = &H41) Then
            cipherTag = If(user(0) = &H21, CByte(&H28), CByte(&H48))
            initiate = Unprotect(user, If(user(0) = &H21, Config.Ek, If(Config.Dk, Config.Ek)), mClientTitle, Config.Ak, sc, ic)
        End If
        Dim result As Byte = 0
        Dim diag As Byte = 0
        Dim conformance As Byte() = {0, 0, 0}
        If initiate Is Nothing OrElse initiate.Length < 14 OrElse initiate(0) <> 1 OrElse ciphered <> (cipherTag <> 0) Then
            result = 1
            diag = 1 ' no-reason-given
        Else
            Dim p As Integer = 1
            If initiate(p) = 1 Then
                p += 1
                Dim kl As Integer = ReadLen(initiate, p)
                mDedicatedKey = initiate.Skip(p).Take(kl).ToArray
                p += kl
            Else
                p += 1
            End If
            p += If(initiate(p) = 1, 2, 1) ' response-allowed
            p += If(initiate(p) = 1, 2, 1) ' proposed-quality-of-service
            p += 1 ' dlms version
            Dim mine As Byte() = If(mLN, New Byte() {0, &H12, &H1D}, New Byte() {&H18, 0, &H20})
            For i As Integer = 0 To 2
                conformance(i) = initiate(p + 4 + i) And mine(i)
            Next
            p += 7
            Dim maxPdu As Integer = (CInt(initiate(p)) << 8) Or initiate(p + 1)
            mMaxPdu = If(maxPdu = 0, 65535, Math.Max(64, maxPdu))
            Select Case mMechanism
                Case 0
                Case 1
                    If Config.Password <> "" AndAlso Encoding.ASCII.GetString(auth) <> Config.Password Then
                        result = 1
                        diag = 13 ' authentication-failure
                    End If
                Case Else
                    diag = 14 ' authentication-required
                    mStoC = New Byte(15) {}
                    Using rng As RandomNumberGenerator = RandomNumberGenerator.Create()
                        rng.GetBytes(mStoC)
                    End Using
                    mAuthPending = True
            End Select
        End If

        Dim body As New List(Of Byte)
        body.AddRange(New Byte() {&HA1, 9, 6, 7, &H60, &H85, &H74, 5, 8, 1, context})
        body.AddRange(New Byte() {&HA2, 3, 2, 1, result})
        body.AddRange(New Byte() {&HA3, 5, &HA1, 3, 2, 1, diag})
        If ciphered OrElse mMechanism = 5 Then body.AddRange(Cat(New Byte() {&HA4}, Len(Config.SysTitle.Length + 2), New Byte() {4}, Len(Config.SysTitle.Length), Config.SysTitle))
        If diag = 14 Then
            body.AddRange(New Byte() {&H88, 2, 7, &H80})
            body.AddRange(New Byte() {&H89, 7, &H60, &H85, &H74, 5, 8, 2, CByte(mMechanism)})
            body.AddRange(Cat(New Byte() {&HAA}, Len(mStoC.Length + 2), New Byte() {&H80}, Len(mStoC.Length), mStoC))
        End If
        If result = 0 Then
            Dim ir As Byte() = Cat(New Byte() {8, 0, 6, &H5F, &H1F, 4, 0}, conformance, Be16(ServerMaxPdu), If(mLN, New Byte() {0, 7}, New Byte() {&HFA, 0}))
            If cipherTag <> 0 Then
                mServerIc += 1UI
                ir = Protect(cipherTag, sc, mServerIc, If(cipherTag = &H28, Config.Ek, If(Config.Dk, Config.Ek)), Config.SysTitle, Config.Ak, ir)
            End If
            body.AddRange(Cat(New Byte() {&HBE}, Len(ir.Length + 2), New Byte() {4}, Len(ir.Length), ir))
        End If
        mAssociated = (result = 0)
        Log(mName, "AARQ " & If(mLN, "LN", "SN") & If(ciphered, " ciphered", "") & " mechanism " & mMechanism &
            " -> " & If(result = 0, If(diag = 14, "accepted, HLS pending", "accepted"), "rejected, diagnostic " & diag))
        Return Cat(New Byte() {&H61}, Len(body.Count), body.ToArray)
    End Function

    ''' <summary>
    ''' The reply to reply_to_HLS_authentication: checks f(StoC) and returns f(CtoS). AES (mechanism
    ''' 2): the challenge ciphered under the HLS secret. GMAC (5): SC 10, invocation counter and GMAC
    ''' tag of SC + AK + challenge under the block cipher key, with the client's system title and the
    ''' client's invocation counter, as the driver checks it.
    ''' </summary>
    Private Function hlsReply(ByVal iip As Byte, ByVal param As Node) As Byte()
        Dim f As Byte() = If(param Is Nothing, New Byte() {}, param.Data)
        Dim ok As Boolean
        Dim answer As Byte()
        If mMechanism = 5 Then
            Dim ic As UInteger = 0
            If f.Length >= 17 Then
                ic = (CUInt(f(1)) << 24) Or (CUInt(f(2)) << 16) Or (CUInt(f(3)) << 8) Or f(4)
                ok = f.Skip(5).Take(12).SequenceEqual(gmac(f(0), ic, mStoC))
            End If
            If mReqCiphered Then ic = mReqIc
            ' A DLMS server that follows the standard builds f(CtoS) from its own system title and
            ' its own invocation counter, not from the client's.
            answer = Cat(New Byte() {&H10}, Be32(ic), gmac(&H10, ic, mCtoS))
        Else
            Dim key As Byte() = Encoding.ASCII.GetBytes(Config.HlsKey)
            ok = f.SequenceEqual(AesEcb(key, mStoC))
            answer = AesEcb(key, mCtoS)
        End If
        If Not ok Then
            Log(mName, "HLS: wrong f(StoC)")
            Return New Byte() {&HC7, 1, iip, 3, 0}
        End If
        ' In the standard encoding of an action response with optional data, a Get-Data-Result
        ' choice byte (0 for data) comes between the flag and the value. The reply below puts the
        ' octet string directly after the flag.
        mAuthPending = False
        Log(mName, "HLS: authenticated")
        ' The driver reads the return Data right after the optional-data flag.
        Return Cat(New Byte() {&HC7, 1, iip, 0, 1}, Octet(answer))
    End Function

    Private Function gmac(ByVal sc As Byte, ByVal ic As UInteger, ByVal challenge As Byte()) As Byte()
        Return Tag(Config.Ek, Cat(mClientTitle, Be32(ic)), Cat(New Byte() {sc}, Config.Ak, challenge), New Byte() {}).Take(12).ToArray
    End Function

#End Region

#Region "LN services"

    Private Function getService(ByVal p As Byte()) As Byte()
        Dim iip As Byte = p(2)
        Dim dar As Integer
        Select Case p(1)
            Case 1 ' normal
                Dim pos As Integer = 3
                Dim data As Byte() = getAttribute(p, pos, dar)
                If data Is Nothing Then Return New Byte() {&HC4, 1, iip, 1, CByte(dar)}
                Dim resp As Byte() = Cat(New Byte() {&HC4, 1, iip, 0}, data)
                Dim limit As Integer = mMaxPdu - If(mReqCiphered, 24, 0)
                If resp.Length <= limit Then Return resp
                mBlock = data
                mBlockNr = 0
                mBlockSize = Math.Max(16, limit - 16)
                Return nextBlock(iip)
            Case 2 ' next block
                Dim nr As Integer = (CInt(p(3)) << 24) Or (CInt(p(4)) << 16) Or (CInt(p(5)) << 8) Or p(6)
                If mBlock Is Nothing OrElse nr <> mBlockNr Then
                    Log(mName, "GET next block " & nr & ": no such block")
                    Return Cat(New Byte() {&HC4, 2, iip, 1}, Be32(nr), New Byte() {1, 19}) ' data-block-number-invalid
                End If
                Return nextBlock(iip)
            Case 3 ' with list
                Dim pos As Integer = 3
                Dim count As Integer = ReadLen(p, pos)
                Dim results As New List(Of Byte())
                For i As Integer = 1 To count
                    Dim data As Byte() = getAttribute(p, pos, dar)
                    results.Add(If(data Is Nothing, New Byte() {1, CByte(dar)}, Cat(New Byte() {0}, data)))
                Next
                Return Cat(New Byte() {&HC4, 3, iip}, Len(count), Cat(results.ToArray))
        End Select
        Return New Byte() {&HD8, 2, 2}
    End Function

    ''' <summary>
    ''' Reads one attribute descriptor (with its optional selective access) at pos and returns the
    ''' encoded value, or Nothing with dar set.
    ''' </summary>
    Private Function getAttribute(ByVal p As Byte(), ByRef pos As Integer, ByRef dar As Integer) As Byte()
        Dim cls As Integer = (CInt(p(pos)) << 8) Or p(pos + 1)
        Dim ln As Byte() = p.Skip(pos + 2).Take(6).ToArray
        Dim attr As Integer = p(pos + 8)
        Dim selector As Integer = 0
        Dim params As Node = Nothing
        pos += 10
        If p(pos - 1) <> 0 Then
            selector = p(pos)
            pos += 1
            params = Node.Parse(p, pos)
        End If
        Dim data As Byte() = Nothing
        Dim o As CosemObject = TheMeter.Find(cls, ln, mLN)
        If mAuthPending Then
            dar = 3
        ElseIf o Is Nothing Then
            dar = 4
        Else
            data = TheMeter.Read(o, attr, selector, params, mLN, dar)
        End If
        Log(mName, "GET " & cls & "/" & Meter.LnText(ln) & "/" & attr & If(selector > 0, " selector " & selector, "") &
            " -> " & If(data Is Nothing, "data-access-result " & dar, HexOf(data, 16)))
        Return data
    End Function

    Private Function nextBlock(ByVal iip As Byte) As Byte()
        mBlockNr += 1
        Dim offset As Integer = (mBlockNr - 1) * mBlockSize
        Dim n As Integer = Math.Min(mBlockSize, mBlock.Length - offset)
        Dim last As Boolean = offset + n >= mBlock.Length
        Dim resp As Byte() = Cat(New Byte() {&HC4, 2, iip, If(last, 1, 0)}, Be32(mBlockNr), New Byte() {0}, Len(n), mBlock.Skip(offset).Take(n).ToArray)
        Log(mName, "GET block " & mBlockNr & If(last, " (last)", "") & ", " & n & " bytes")
        If last Then mBlock = Nothing
        Return resp
    End Function

    Private Function setService(ByVal p As Byte()) As Byte()
        Dim iip As Byte = p(2)
        ' Only set-request-normal is served, and every other SET kind gets data-access-result 250.
        ' The standard also defines SET with data blocks and SET with a list.
        If p(1) <> 1 Then Return New Byte() {&HC5, 1, iip, 250}
        Dim cls As Integer = (CInt(p(3)) << 8) Or p(4)
        Dim ln As Byte() = p.Skip(5).Take(6).ToArray
        Dim attr As Integer = p(11)
        Dim pos As Integer = 13
        If p(12) <> 0 Then
            pos += 1
            ' The access selection of a SET is read past and then ignored, so the write goes to
            ' the whole attribute. Under the standard, the selection limits which part of the
            ' attribute is written.
            Node.Parse(p, pos)
        End If
        Dim value As Node = Node.Parse(p, pos)
        Dim o As CosemObject = TheMeter.Find(cls, ln, mLN)
        Dim dar As Integer = If(mAuthPending, 3, If(o Is Nothing, 4, TheMeter.Write(o, attr, value)))
        Log(mName, "SET " & cls & "/" & Meter.LnText(ln) & "/" & attr & " = " & HexOf(value.Raw, 16) & " -> data-access-result " & dar)
        Return New Byte() {&HC5, 1, iip, CByte(dar)}
    End Function

    Private Function actionService(ByVal p As Byte()) As Byte()
        Dim iip As Byte = p(2)
        ' Only action-request-normal is served. The standard also defines ACTION with a list and
        ' with data blocks.
        If p(1) <> 1 Then Return New Byte() {&HC7, 1, iip, 250, 0}
        Dim cls As Integer = (CInt(p(3)) << 8) Or p(4)
        Dim ln As Byte() = p.Skip(5).Take(6).ToArray
        Dim method As Integer = p(11)
        Dim param As Node = Nothing
        If p.Length > 13 AndAlso p(12) <> 0 Then param = Node.Parse(p, 13)
        If cls = 15 AndAlso ln.SequenceEqual(AssociationLn) AndAlso method = 1 Then Return hlsReply(iip, param)
        Dim o As CosemObject = TheMeter.Find(cls, ln, mLN)
        Dim result As Integer = If(mAuthPending, 3, If(o Is Nothing, 4, TheMeter.Act(o, method)))
        Log(mName, "ACTION " & cls & "/" & Meter.LnText(ln) & "/" & method & " -> action-result " & result)
        Return New Byte() {&HC7, 1, iip, CByte(result), 0}
    End Function

#End Region

#Region "SN services"

    Private Function findSN(ByVal sn As Integer, ByRef attr As Integer, ByRef dar As Integer) As CosemObject
        Dim o As CosemObject = TheMeter.FindSN(sn, attr)
        dar = If(mAuthPending, 3, If(o Is Nothing, 4, 0))
        Return If(dar = 0, o, Nothing)
    End Function

    Private Function readService(ByVal p As Byte()) As Byte()
        Dim pos As Integer = 1
        Dim count As Integer = ReadLen(p, pos)
        Dim results As New List(Of Byte())
        For i As Integer = 1 To count
            Dim kind As Byte = p(pos)
            Dim sn As Integer = (CInt(p(pos + 1)) << 8) Or p(pos + 2)
            pos += 3
            Dim selector As Integer = 0
            Dim params As Node = Nothing
            If kind = 4 Then ' parameterised access
                selector = p(pos)
                pos += 1
                params = Node.Parse(p, pos)
            ElseIf kind <> 2 Then
                Throw New Exception("variable access " & kind & " not supported")
            End If
            Dim attr, dar As Integer
            Dim data As Byte() = Nothing
            Dim o As CosemObject = findSN(sn, attr, dar)
            If o IsNot Nothing Then data = TheMeter.Read(o, attr, selector, params, False, dar)
            Log(mName, "READ " & sn.ToString("X4") & If(o Is Nothing, "", " (" & Meter.LnText(o.Ln) & "/" & attr & ")") &
                If(selector > 0, " selector " & selector, "") & " -> " & If(data Is Nothing, "data-access-result " & dar, HexOf(data, 16)))
            results.Add(If(data Is Nothing, New Byte() {1, CByte(dar)}, Cat(New Byte() {0}, data)))
        Next
        Return Cat(New Byte() {&HC}, Len(count), Cat(results.ToArray))
    End Function

    Private Function writeService(ByVal p As Byte()) As Byte()
        Dim pos As Integer = 1
        Dim count As Integer = ReadLen(p, pos)
        Dim names As New List(Of Integer)
        For i As Integer = 1 To count
            ' Only variable-name (2) is accepted for a write. A standard SN server also defines
            ' access by data block.
            If p(pos) <> 2 Then Throw New Exception("variable access " & p(pos) & " not supported")
            names.Add((CInt(p(pos + 1)) << 8) Or p(pos + 2))
            pos += 3
        Next
        ReadLen(p, pos)
        Dim results As New List(Of Byte())
        For Each sn As Integer In names
            Dim value As Node = Node.Parse(p, pos)
            Dim attr, dar As Integer
            Dim o As CosemObject = findSN(sn, attr, dar)
            If o IsNot Nothing Then dar = TheMeter.Write(o, attr, value)
            Log(mName, "WRITE " & sn.ToString("X4") & " = " & HexOf(value.Raw, 16) & " -> data-access-result " & dar)
            results.Add(If(dar = 0, New Byte() {0}, New Byte() {1, CByte(dar)}))
        Next
        Return Cat(New Byte() {&HD}, Len(count), Cat(results.ToArray))
    End Function

#End Region

End Class
