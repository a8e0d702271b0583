Imports System.Security.Cryptography

Namespace Driver.Cosem.Secure
	''' <summary>
	''' DLMS security suite 0: AES-GCM-128 with a 12-byte tag, IV = system title (8) + invocation
	''' counter (4). The ciphered APDU is tag, length, security control byte, invocation counter,
	''' then the plain text and tag (authentication only), the cipher text (encryption only) or the
	''' cipher text and tag (both); the authenticated data is SC + AK (+ plain text when only
	''' authenticated). GCM is built here on the framework's AES in ECB mode, as .NET Framework
	''' 4.8 and Mono have no AesGcm class.
	''' </summary>
	Public NotInheritable Class DlmsChippering

		Private Const TAG_LENGTH As Integer = 12
		Private Const CHALLENGE_LENGTH As Integer = 16

		Private Sub New()
		End Sub

		''' <summary>
		''' A random client challenge for the high-security mechanisms; empty for the others.
		''' </summary>
		Public Shared Function GenerateChallenge(ByVal authentication As AuthenticationType) As Byte()
			If authentication = AuthenticationType.NO_SECURITY OrElse authentication = AuthenticationType.LOW_SECURITY Then
				Return New Byte() {}
			End If
			Dim challenge(CHALLENGE_LENGTH - 1) As Byte
			Using rng As RandomNumberGenerator = RandomNumberGenerator.Create()
				rng.GetBytes(challenge)
			End Using
			Return challenge
		End Function

		''' <summary>
		''' The HLS answer f(challenge). GMAC: SC + invocation counter + GMAC tag of SC + AK +
		''' challenge, with the device's system title, block cipher key and authentication key.
		''' Every other mechanism is sent as HIGH_SECURITY (AssociationRequest), whose answer here is
		''' the challenge ciphered with AES-128 (ECB) under key.
		''' </summary>
		Public Shared Function Secure(ByVal disp As Dispositivo, ByVal invocationCounter As UInt32, ByVal challenge As Byte(), ByVal key As Byte()) As Byte()
			If disp.Authentication = AuthenticationType.HIGH_SECURITY_GMAC Then
				Dim p As New AesGcmParameter(Security.Authentication, disp.SystemTitle, disp.BlockCipherKey, disp.AuthenticationKey) With {.InvocationCounter = invocationCounter}
				Dim sc As Byte = securityControl(p)
				Dim aad As New List(Of Byte) From {sc}
				aad.AddRange(p.AuthenticationKey)
				aad.AddRange(challenge)
				Dim tag As Byte() = GcmTag(p.Key.ToArray, getIV(p), aad.ToArray, New Byte() {})
				Dim res As New List(Of Byte) From {sc}
				res.AddRange(uintToBytes(invocationCounter))
				res.AddRange(tag.Take(TAG_LENGTH))
				Return res.ToArray
			End If
			Return EncryptAesEcb(key, challenge)
		End Function

		''' <summary>
		''' Builds the ciphered APDU (tag p.PduType) of the plain APDU in bytes.
		''' </summary>
		Public Shared Function EncryptAesGcm(ByVal p As AesGcmParameter, ByVal bytes As List(Of Byte)) As List(Of Byte)
			Dim sc As Byte = securityControl(p)
			Dim key As Byte() = p.Key.ToArray
			Dim iv As Byte() = getIV(p)
			Dim plain As Byte() = bytes.ToArray
			Dim body As New List(Of Byte) From {sc}
			body.AddRange(uintToBytes(p.InvocationCounter))
			Select Case p.Security
				Case Security.Authentication
					Dim aad As Byte() = authenticatedData(sc, p, plain)
					body.AddRange(plain)
					body.AddRange(GcmTag(key, iv, aad, New Byte() {}).Take(TAG_LENGTH))
				Case Security.Encryption
					body.AddRange(GcmCtr(key, iv, plain))
				Case Else
					Dim cipher As Byte() = GcmCtr(key, iv, plain)
					body.AddRange(cipher)
					body.AddRange(GcmTag(key, iv, authenticatedData(sc, p, New Byte() {}), cipher).Take(TAG_LENGTH))
			End Select
			Dim res As New List(Of Byte) From {CByte(p.PduType)}
			res.AddRange(Misc.EncodeVarLengthUnsignedInteger(body.Count))
			res.AddRange(body)
			Return res
		End Function

		''' <summary>
		''' Reads a ciphered APDU (tag included; the list is left as it is), stores its tag, security
		''' and invocation counter in p and returns the plain APDU. A tag that does not match throws.
		''' </summary>
		Public Shared Function DecryptAesGcm(ByVal p As AesGcmParameter, ByVal bytes As List(Of Byte)) As Byte()
			Dim l As New List(Of Byte)(bytes)
			p.PduType = CType(l(0), PDU.PduType)
			l.RemoveAt(0)
			Dim length As Integer = Misc.DecodeVarLengthUnsignedInteger(l)
			If length < 5 OrElse l.Count < length Then Throw New PduException("DecryptAesGcm: bad length " & length.ToString)
			Dim sc As Byte = l(0)
			p.Security = CType(sc And &H30, Security)
			p.SecuritySuite = CType(sc And &HF, SecuritySuite)
			p.InvocationCounter = (CUInt(l(1)) << 24) Or (CUInt(l(2)) << 16) Or (CUInt(l(3)) << 8) Or l(4)
			Dim payload As Byte() = l.GetRange(5, length - 5).ToArray
			Dim key As Byte() = p.Key.ToArray
			Dim iv As Byte() = getIV(p)
			Select Case p.Security
				Case Security.Encryption
					Return GcmCtr(key, iv, payload)
				Case Security.Authentication
					Dim plain As Byte() = payload.Take(payload.Length - TAG_LENGTH).ToArray
					checkTag(GcmTag(key, iv, authenticatedData(sc, p, plain), New Byte() {}), payload)
					Return plain
				Case Else
					Dim cipher As Byte() = payload.Take(payload.Length - TAG_LENGTH).ToArray
					checkTag(GcmTag(key, iv, authenticatedData(sc, p, New Byte() {}), cipher), payload)
					Return GcmCtr(key, iv, cipher)
			End Select
		End Function

		''' <summary>
		''' AES (ECB, no padding) of data padded with zeros to whole blocks, under key padded with
		''' zeros or cut to 16 bytes.
		''' </summary>
		Friend Shared Function EncryptAesEcb(ByVal key As Byte(), ByVal data As Byte()) As Byte()
			Dim k(15) As Byte
			Array.Copy(key, k, Math.Min(key.Length, 16))
			Dim input(((data.Length + 15) \ 16) * 16 - 1) As Byte
			Array.Copy(data, input, data.Length)
			Using enc As ICryptoTransform = createEncryptor(k)
				Dim output(input.Length - 1) As Byte
				For i As Integer = 0 To input.Length - 1 Step 16
					enc.TransformBlock(input, i, 16, output, i)
				Next
				Return output
			End Using
		End Function

		''' <summary>
		''' GCM counter mode (96-bit IV): data XOR E(K, inc32(J0)), E(K, inc32(inc32(J0)))...
		''' </summary>
		Friend Shared Function GcmCtr(ByVal key As Byte(), ByVal iv As Byte(), ByVal data As Byte()) As Byte()
			Dim res(data.Length - 1) As Byte
			Dim counterBlock(15) As Byte
			Array.Copy(iv, counterBlock, 12)
			Dim counter As UInteger = 2
			Using enc As ICryptoTransform = createEncryptor(key)
				For offset As Integer = 0 To data.Length - 1 Step 16
					Array.Copy(uintToBytes(counter), 0, counterBlock, 12, 4)
					Dim keyStream As Byte() = aesBlock(enc, counterBlock)
					For j As Integer = 0 To Math.Min(16, data.Length - offset) - 1
						res(offset + j) = data(offset + j) Xor keyStream(j)
					Next
					counter += 1UI
				Next
			End Using
			Return res
		End Function

		''' <summary>
		''' The full 16-byte GCM tag: E(K, J0) XOR GHASH(H, aad, cipher).
		''' </summary>
		Friend Shared Function GcmTag(ByVal key As Byte(), ByVal iv As Byte(), ByVal aad As Byte(), ByVal cipher As Byte()) As Byte()
			Using enc As ICryptoTransform = createEncryptor(key)
				Dim h As Byte() = aesBlock(enc, New Byte(15) {})
				Dim x(15) As Byte
				ghash(x, h, aad)
				ghash(x, h, cipher)
				Dim lengths(15) As Byte
				Array.Copy(ulongToBytes(CULng(aad.Length) * 8UL), 0, lengths, 0, 8)
				Array.Copy(ulongToBytes(CULng(cipher.Length) * 8UL), 0, lengths, 8, 8)
				ghash(x, h, lengths)
				Dim j0(15) As Byte
				Array.Copy(iv, j0, 12)
				j0(15) = 1
				Dim s As Byte() = aesBlock(enc, j0)
				For i As Integer = 0 To 15
					x(i) = x(i) Xor s(i)
				Next
				Return x
			End Using
		End Function

		Private Shared Sub checkTag(ByVal expected As Byte(), ByVal payload As Byte())
			Dim received As Byte() = payload.Skip(payload.Length - TAG_LENGTH).ToArray
			If Not expected.Take(TAG_LENGTH).SequenceEqual(received) Then
				Throw New PduException("DecryptAesGcm: authentication tag mismatch")
			End If
		End Sub

		''' <summary>
		''' X = (X xor block) * H for each 16-byte block of data, the last one padded with zeros.
		''' </summary>
		Private Shared Sub ghash(ByVal x As Byte(), ByVal h As Byte(), ByVal data As Byte())
			For offset As Integer = 0 To data.Length - 1 Step 16
				For j As Integer = 0 To Math.Min(16, data.Length - offset) - 1
					x(j) = x(j) Xor data(offset + j)
				Next
				Dim product As Byte() = gfMultiply(x, h)
				Array.Copy(product, x, 16)
			Next
		End Sub

		''' <summary>
		''' Product in GF(2^128) with the GCM bit order (NIST SP 800-38D, algorithm 1).
		''' </summary>
		Private Shared Function gfMultiply(ByVal x As Byte(), ByVal y As Byte()) As Byte()
			Dim z(15) As Byte
			Dim v As Byte() = CType(y.Clone, Byte())
			For i As Integer = 0 To 127
				If ((x(i \ 8) >> (7 - (i Mod 8))) And 1) = 1 Then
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
			Return z
		End Function

		Private Shared Function authenticatedData(ByVal sc As Byte, ByVal p As AesGcmParameter, ByVal plain As Byte()) As Byte()
			Dim aad As New List(Of Byte) From {sc}
			aad.AddRange(p.AuthenticationKey)
			aad.AddRange(plain)
			Return aad.ToArray
		End Function

		Private Shared Function securityControl(ByVal p As AesGcmParameter) As Byte
			Return CByte(p.Security) Or CByte(p.SecuritySuite)
		End Function

		Private Shared Function getIV(ByVal p As AesGcmParameter) As Byte()
			Dim iv As New List(Of Byte)(p.SystemTitle)
			iv.AddRange(uintToBytes(p.InvocationCounter))
			Return iv.ToArray
		End Function

		Private Shared Function createEncryptor(ByVal key As Byte()) As ICryptoTransform
			Dim alg As Aes = Aes.Create()
			alg.Mode = CipherMode.ECB
			alg.Padding = PaddingMode.None
			alg.Key = key
			Return alg.CreateEncryptor()
		End Function

		Private Shared Function aesBlock(ByVal enc As ICryptoTransform, ByVal block As Byte()) As Byte()
			Dim output(15) As Byte
			enc.TransformBlock(block, 0, 16, output, 0)
			Return output
		End Function

		Private Shared Function uintToBytes(ByVal value As UInteger) As Byte()
			Return {CByte(value >> 24), CByte((value >> 16) And &HFFUI), CByte((value >> 8) And &HFFUI), CByte(value And &HFFUI)}
		End Function

		Private Shared Function ulongToBytes(ByVal value As ULong) As Byte()
			Dim res(7) As Byte
			For i As Integer = 0 To 7
				res(i) = CByte((value >> (56 - 8 * i)) And &HFFUL)
			Next
			Return res
		End Function

	End Class
End Namespace
