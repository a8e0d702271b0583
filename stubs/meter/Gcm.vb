' Meter stand-in (see Program.vb): AES-GCM (DLMS security suite 0) built on AES in ECB mode, as
' .NET Framework 4.8 and Mono have no AesGcm class.
Imports System.Security.Cryptography

Friend Module Gcm

    Private Function encryptor(ByVal key As Byte()) As ICryptoTransform
        Dim a As Aes = Aes.Create()
        a.Mode = CipherMode.ECB
        a.Padding = PaddingMode.None
        a.Key = key
        Return a.CreateEncryptor()
    End Function

    Private Function block(ByVal enc As ICryptoTransform, ByVal input As Byte()) As Byte()
        Dim output(15) As Byte
        enc.TransformBlock(input, 0, 16, output, 0)
        Return output
    End Function

    ''' <summary>
    ''' AES-128 ECB of data padded with zeros to whole blocks, under key padded or cut to 16 bytes.
    ''' </summary>
    Public Function AesEcb(ByVal key As Byte(), ByVal data As Byte()) As Byte()
        Dim k(15) As Byte
        Array.Copy(key, k, Math.Min(16, key.Length))
        Dim input(((data.Length + 15) \ 16) * 16 - 1) As Byte
        Array.Copy(data, input, data.Length)
        Dim output(input.Length - 1) As Byte
        Using enc As ICryptoTransform = encryptor(k)
            For i As Integer = 0 To input.Length - 1 Step 16
                enc.TransformBlock(input, i, 16, output, i)
            Next
        End Using
        Return output
    End Function

    ''' <summary>
    ''' GCM counter mode with a 96-bit IV: the first block uses counter 2.
    ''' </summary>
    Public Function Ctr(ByVal key As Byte(), ByVal iv As Byte(), ByVal data As Byte()) As Byte()
        Dim result(data.Length - 1) As Byte
        Dim counter(15) As Byte
        Array.Copy(iv, counter, 12)
        Using enc As ICryptoTransform = encryptor(key)
            For offset As Integer = 0 To data.Length - 1 Step 16
                Array.Copy(Be32(offset \ 16 + 2), 0, counter, 12, 4)
                Dim ks As Byte() = block(enc, counter)
                For j As Integer = 0 To Math.Min(16, data.Length - offset) - 1
                    result(offset + j) = data(offset + j) Xor ks(j)
                Next
            Next
        End Using
        Return result
    End Function

    ''' <summary>
    ''' The 16-byte GCM tag of aad and cipher text.
    ''' </summary>
    Public Function Tag(ByVal key As Byte(), ByVal iv As Byte(), ByVal aad As Byte(), ByVal cipher As Byte()) As Byte()
        Using enc As ICryptoTransform = encryptor(key)
            Dim h As Byte() = block(enc, New Byte(15) {})
            Dim x(15) As Byte
            ghash(x, h, aad)
            ghash(x, h, cipher)
            ghash(x, h, Cat(New Byte() {0, 0, 0, 0}, Be32(aad.Length * 8), New Byte() {0, 0, 0, 0}, Be32(cipher.Length * 8)))
            Dim j0(15) As Byte
            Array.Copy(iv, j0, 12)
            j0(15) = 1
            Dim s As Byte() = block(enc, j0)
            For i As Integer = 0 To 15
                x(i) = x(i) Xor s(i)
            Next
            Return x
        End Using
    End Function

    Private Sub ghash(ByVal x As Byte(), ByVal h As Byte(), ByVal data As Byte())
        For offset As Integer = 0 To data.Length - 1 Step 16
            For j As Integer = 0 To Math.Min(16, data.Length - offset) - 1
                x(j) = x(j) Xor data(offset + j)
            Next
            ' x = x * h in GF(2^128), bits taken from the most significant end
            Dim z(15) As Byte
            Dim v As Byte() = CType(h.Clone, Byte())
            For i As Integer = 0 To 127
                If ((x(i \ 8) >> (7 - i Mod 8)) And 1) = 1 Then
                    For k As Integer = 0 To 15
                        z(k) = z(k) Xor v(k)
                    Next
                End If
                Dim lsb As Boolean = (v(15) And 1) = 1
                For k As Integer = 15 To 1 Step -1
                    v(k) = CByte((v(k) >> 1) Or ((v(k - 1) And 1) << 7))
                Next
                v(0) = CByte(v(0) >> 1)
                If lsb Then v(0) = v(0) Xor CByte(&HE1)
            Next
            Array.Copy(z, x, 16)
        Next
    End Sub

    ''' <summary>
    ''' A ciphered APDU: tag, length, security control, invocation counter, then the plain text and
    ''' tag (authentication only), the cipher text (encryption only) or the cipher text and tag.
    ''' </summary>
    Public Function Protect(ByVal apduTag As Byte, ByVal sc As Byte, ByVal ic As UInteger, ByVal key As Byte(),
                            ByVal sysTitle As Byte(), ByVal ak As Byte(), ByVal plain As Byte()) As Byte()
        Dim iv As Byte() = Cat(sysTitle, Be32(ic))
        Dim body As Byte()
        Select Case sc And &H30
            Case &H10
                body = Cat(plain, Tag(key, iv, Cat(New Byte() {sc}, ak, plain), New Byte() {}).Take(12).ToArray)
            Case &H20
                body = Ctr(key, iv, plain)
            Case Else
                Dim c As Byte() = Ctr(key, iv, plain)
                body = Cat(c, Tag(key, iv, Cat(New Byte() {sc}, ak), c).Take(12).ToArray)
        End Select
        Return Cat(New Byte() {apduTag}, Len(body.Length + 5), New Byte() {sc}, Be32(ic), body)
    End Function

    ''' <summary>
    ''' The plain APDU of a ciphered one, or Nothing when its tag does not match; sc and ic are read.
    ''' </summary>
    Public Function Unprotect(ByVal apdu As Byte(), ByVal key As Byte(), ByVal sysTitle As Byte(), ByVal ak As Byte(),
                              ByRef sc As Byte, ByRef ic As UInteger) As Byte()
        Dim pos As Integer = 1
        Dim length As Integer = ReadLen(apdu, pos)
        sc = apdu(pos)
        ic = (CUInt(apdu(pos + 1)) << 24) Or (CUInt(apdu(pos + 2)) << 16) Or (CUInt(apdu(pos + 3)) << 8) Or apdu(pos + 4)
        Dim payload As Byte() = apdu.Skip(pos + 5).Take(length - 5).ToArray
        Dim iv As Byte() = Cat(sysTitle, Be32(ic))
        Select Case sc And &H30
            Case &H10
                Dim plain As Byte() = payload.Take(payload.Length - 12).ToArray
                If Not Tag(key, iv, Cat(New Byte() {sc}, ak, plain), New Byte() {}).Take(12).SequenceEqual(payload.Skip(plain.Length)) Then Return Nothing
                Return plain
            Case &H20
                Return Ctr(key, iv, payload)
            Case Else
                Dim c As Byte() = payload.Take(payload.Length - 12).ToArray
                If Not Tag(key, iv, Cat(New Byte() {sc}, ak), c).Take(12).SequenceEqual(payload.Skip(c.Length)) Then Return Nothing
                Return Ctr(key, iv, c)
        End Select
    End Function

End Module
