Imports Landador.Driver
Imports Landador.Driver.Cosem

Public Class CosemTests

	''' <summary>
	''' The parsers take a List(Of Byte), so HexList wraps the same conversion.
	''' </summary>
	Private Shared Function Hex(ByVal text As String) As Byte()
		Return text.Split(" "c).Select(Function(h) Convert.ToByte(h, 16)).ToArray()
	End Function

	Private Shared Function HexList(ByVal text As String) As List(Of Byte)
		Return New List(Of Byte)(Hex(text))
	End Function

	' GET-Request-Normal, invoke id 1 with priority and confirmed service: class 3, 1.0.1.8.0.255, attribute 2.
	Private Const GetRequestBytes As String = "C0 01 C1 00 03 01 00 01 08 00 FF 02 00"
	' GET-Response-Normal carrying double-long-unsigned 12345.
	Private Const GetResponseBytes As String = "C4 01 C1 00 06 00 00 30 39"

	''' <summary>
	''' Builds the request that GetRequestBytes encodes; what its Bytes returns depends on the
	''' Dispositivo's security settings.
	''' </summary>
	Private Shared Function NewGetRequest(ByVal disp As Dispositivo) As GetRequest
		Dim ad As New AttributeDescriptor(New OctetString(Hex("01 00 01 08 00 FF")), CosemIC.ClassID.Register, 2)
		Dim normal As New GetRequestNormal With {.InvokeIdAndPriority = New InvokeIdAndPriority(1, True, True), .AttributeDescriptor = ad}
		Return New GetRequest(disp) With {.SubType = GetTypeEnum.Normal, .Value = normal}
	End Function

	''' <summary>
	''' A device with authentication and encryption and a fixed system title, block cipher key and
	''' authentication key, so ciphered output repeats for a given counter.
	''' </summary>
	Private Shared Function NewCipheredDevice() As Dispositivo
		Dim disp As New Dispositivo With {.Security = Security.AuthenticationEncryption}
		disp.SystemTitle.AddRange(Hex("4D 4D 4D 00 00 BC 61 4E"))
		disp.BlockCipherKey.AddRange(Hex("00 01 02 03 04 05 06 07 08 09 0A 0B 0C 0D 0E 0F"))
		disp.AuthenticationKey.AddRange(Hex("D0 D1 D2 D3 D4 D5 D6 D7 D8 D9 DA DB DC DD DE DF"))
		Return disp
	End Function

	<Fact>
	Public Sub AesGcmMatchesTheNistTestVector()
		' GCM specification test case 4 (AES-128, 96-bit IV, with additional data).
		Dim key = Hex("FE FF E9 92 86 65 73 1C 6D 6A 8F 94 67 30 83 08")
		Dim iv = Hex("CA FE BA BE FA CE DB AD DE CA F8 88")
		Dim plain = Hex("D9 31 32 25 F8 84 06 E5 A5 59 09 C5 AF F5 26 9A 86 A7 A9 53 15 34 F7 DA 2E 4C 30 3D 8A 31 8A 72 " &
			"1C 3C 0C 95 95 68 09 53 2F CF 0E 24 49 A6 B5 25 B1 6A ED F5 AA 0D E6 57 BA 63 7B 39")
		Dim aad = Hex("FE ED FA CE DE AD BE EF FE ED FA CE DE AD BE EF AB AD DA D2")
		' Encryption and tag are computed in separate calls; the tag covers the additional data
		' and the cipher text, and it must match the expected 16 bytes.
		Dim cipher = Secure.DlmsChippering.GcmCtr(key, iv, plain)
		Assert.Equal(Hex("42 83 1E C2 21 77 74 24 4B 72 21 B7 84 D0 D4 9C E3 AA 21 2F 2C 02 A4 E0 35 C1 7E 23 29 AC A1 2E " &
			"21 D5 14 B2 54 66 93 1C 7D 8F 6A 5A AC 84 AA 05 1B A3 0B 39 6A 0A AC 97 3D 58 E0 91"), cipher)
		Assert.Equal(Hex("5B C9 4F BC 32 21 A5 DB 94 FA E9 5A E7 12 1A 47"), Secure.DlmsChippering.GcmTag(key, iv, aad, cipher))
	End Sub

	<Fact>
	Public Sub GetRequestAndResponseRoundTripThroughGetFromBytes()
		Dim disp As New Dispositivo()
		' A default Dispositivo sends the request unciphered, byte for byte as GetRequestBytes.
		Assert.Equal(Hex(GetRequestBytes), NewGetRequest(disp).Bytes.ToArray)

		Dim req = Assert.IsType(Of GetRequest)(PDU.GetFromBytes(HexList(GetRequestBytes), disp))
		Dim normal = Assert.IsType(Of GetRequestNormal)(req.Value)
		' The descriptor alone is the class, logical name and attribute, without the request's
		' tag, type or invoke id.
		Assert.Equal(Hex("00 03 01 00 01 08 00 FF 02"), normal.AttributeDescriptor.Bytes.ToArray)
		Assert.Equal(Hex(GetRequestBytes), req.Bytes.ToArray)

		Dim res = Assert.IsType(Of GetResponse)(PDU.GetFromBytes(HexList(GetResponseBytes), disp))
		Dim result = Assert.IsType(Of GetResponseNormal)(res.Value).Result
		Assert.Equal(GetDataResult.GetDataResultType.Data, result.Type)
		' The four data bytes 00 00 30 39 are &H3039 = 3*4096 + 3*16 + 9 = 12345, returned as a
		' UInteger.
		Assert.Equal(CObj(12345UI), result.Data.Value.GetValue)
		Assert.Equal(Hex(GetResponseBytes), res.Bytes.ToArray)

		' The same result in a read response (SN) starts with its type, and a release response parses back.
		Dim read As New ReadResponse(disp)
		read.Elements.Add(result)
		' After its two leading bytes, the read response carries the same six result bytes that
		' end GetResponseBytes.
		Assert.Equal(Hex("0C 01 00 06 00 00 30 39"), read.Bytes.ToArray)
		Assert.Equal(CObj(12345UI), Assert.IsType(Of ReadResponse)(PDU.GetFromBytes(read.Bytes, disp)).Elements(0).Data.Value.GetValue)
		Dim release = Assert.IsType(Of ReleaseResponse)(PDU.GetFromBytes(HexList("63 03 80 01 00"), disp))
		Assert.Equal(Hex("63 03 80 01 00"), release.Bytes.ToArray)

		' An unknown tag gives Nothing rather than an exception.
		Assert.Null(PDU.GetFromBytes(HexList("FF 00"), disp))
	End Sub

	<Fact>
	Public Sub CipheredGetRequestAdvancesTheCounterAndDecipheres()
		Dim disp = NewCipheredDevice()
		disp.InvocationCounter = 5
		Dim ciphered = NewGetRequest(disp).Bytes

		' glo-get-request, length, SC (authenticated and encrypted, suite 0), counter, 13 cipher bytes, 12 tag bytes.
		Assert.Equal(6UI, disp.InvocationCounter)
		Assert.Equal(Hex("C8 1E 30 00 00 00 06"), ciphered.Take(7).ToArray)
		' Thirty-two bytes: the tag and length byte, then 30 = 1 security control + 4 counter + 13
		' cipher + 12 tag.
		Assert.Equal(32, ciphered.Count)
		Assert.NotEqual(Hex(GetRequestBytes), ciphered.Skip(7).Take(13))

		' The same device's keys decipher and check the APDU, giving back the plain request.
		Dim back = Assert.IsType(Of GetRequest)(PDU.GetFromBytes(New List(Of Byte)(ciphered), disp))
		Assert.Equal(Hex("00 03 01 00 01 08 00 FF 02"), DirectCast(back.Value, GetRequestNormal).AttributeDescriptor.Bytes.ToArray)

		' A second request uses the next counter, so the same plain text ciphers differently.
		Dim second = NewGetRequest(disp).Bytes
		Assert.Equal(Hex("C8 1E 30 00 00 00 07"), second.Take(7).ToArray)
		Assert.NotEqual(ciphered.Skip(7), second.Skip(7))
	End Sub

	<Fact>
	Public Sub TamperedCipheredApduIsRejected()
		Dim disp = NewCipheredDevice()
		Dim ciphered = NewGetRequest(disp).Bytes
		' Byte 10 lies among the 13 cipher bytes at offsets 7 to 19, so the tag check fails and
		' parsing throws PduException.
		ciphered(10) = ciphered(10) Xor CByte(1)
		Assert.Throws(Of PduException)(Sub() PDU.GetFromBytes(ciphered, disp))
	End Sub

	<Fact>
	Public Sub CipheredAssociationRequestCarriesAGloInitiateThatParsesBack()
		Dim disp = NewCipheredDevice()
		disp.InvocationCounter = 9
		Dim aarq = New AssociationRequest(disp).Bytes
		' The counter goes on from the last association; user information holds glo-initiate-request, SC 30, counter 9.
		Assert.Equal(9UI, disp.InvocationCounter)
		' BitConverter.ToString writes bytes as hex pairs joined by hyphens, so the ciphered user
		' information is searched for as text.
		Assert.Contains("BE-34-04-32-21-30-30-00-00-00-09-", BitConverter.ToString(aarq.ToArray))

		Dim back = Assert.IsType(Of AssociationRequest)(PDU.GetFromBytes(New List(Of Byte)(aarq), disp))
		' Without a dedicated key the block cipher key travels in the dedicated-key field.
		Assert.Equal(disp.BlockCipherKey.ToArray, back.InitiateRequest.DedicatedKey.Value)
	End Sub

	<Fact>
	Public Sub GmacHlsAnswerCarriesSecurityControlCounterAndTwelveByteTag()
		Dim disp = NewCipheredDevice()
		disp.Authentication = AuthenticationType.HIGH_SECURITY_GMAC
		Dim challenge = Hex("50 36 77 52 4A 32 31 46")
		' Counter 1, the challenge and no data.
		Dim answer = Secure.DlmsChippering.Secure(disp, 1UI, challenge, New Byte() {})
		' Seventeen bytes: security control &H10, four counter bytes, and the GMAC tag cut to 12
		' of its 16 bytes.
		Assert.Equal(17, answer.Length)
		Assert.Equal(Hex("10 00 00 00 01"), answer.Take(5).ToArray)
		' The tag is the GMAC of SC + AK + challenge under the block cipher key.
		Dim aad As New List(Of Byte) From {&H10}
		aad.AddRange(disp.AuthenticationKey)
		aad.AddRange(challenge)
		' The IV is the 8-byte system title followed by the 4-byte counter.
		Dim iv = disp.SystemTitle.Concat(Hex("00 00 00 01")).ToArray
		Assert.Equal(Secure.DlmsChippering.GcmTag(disp.BlockCipherKey.ToArray, iv, aad.ToArray, New Byte() {}).Take(12), answer.Skip(5))
	End Sub

End Class
