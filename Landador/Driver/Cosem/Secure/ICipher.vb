Namespace Driver.Cosem.Secure
	Friend Interface ICipher

		Sub Reset()
		Function IsCiphered() As Boolean

		Property Security() As Security

		Property SecuritySuite() As SecuritySuite

		''' <summary>
		''' System title for client and server.
		''' </summary>
		Property SystemTitle As Byte()

		''' <summary>
		''' Broadcast key
		''' </summary>
		Property BlockCipherKey As Byte()

		''' <summary>
		''' Authentication key
		''' </summary>
		Property AuthenticationKey As Byte()

		''' <summary>
		''' Dedicated key.
		''' </summary>
		Property DedicatedKey As Byte()

		''' <summary>
		''' Invocation counter.
		''' </summary>
		Property InvocationCounter As UInteger

	End Interface

	''' <summary>
	''' No member is 0, so an uninitialised CountType matches none of them.
	''' </summary>
	Friend Enum CountType
		Packet = -1
		Tag = 1
		Data = 2
	End Enum

End Namespace
