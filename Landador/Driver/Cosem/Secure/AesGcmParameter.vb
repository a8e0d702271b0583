Namespace Driver.Cosem.Secure
	''' <summary>
	''' Keys and header fields of one AES-GCM operation. The lists are copies, so changing them
	''' leaves the device's own lists alone. DecryptAesGcm fills in the header fields it reads.
	''' </summary>
	Public Class AesGcmParameter

		Public Sub New(ByVal security As Security, ByVal systemTitle As List(Of Byte), ByVal key As List(Of Byte), ByVal authenticationKey As List(Of Byte))
			Me.Security = security
			Me.SystemTitle = New List(Of Byte)(systemTitle)
			Me.Key = New List(Of Byte)(key)
			Me.AuthenticationKey = New List(Of Byte)(authenticationKey)
			Me.SecuritySuite = SecuritySuite.AesGcm128
		End Sub

		Public Property Security As Security
		Public Property SecuritySuite As SecuritySuite
		Public ReadOnly Property SystemTitle As List(Of Byte)
		Public ReadOnly Property Key As List(Of Byte)
		Public ReadOnly Property AuthenticationKey As List(Of Byte)
		Public Property InvocationCounter As UInt32
		Public Property PduType As PDU.PduType

	End Class
End Namespace
