Imports System.Text

Namespace Driver.Cosem.Secure
	''' <summary>
	''' Both forms of one ciphered APDU with the header fields it carried.
	''' </summary>
	Public Class CipherResult

		''' <summary>
		''' Both lists exist from construction and cannot be replaced, so callers fill them with
		''' AddRange, as GetBytesCrypted does.
		''' </summary>
		Public ReadOnly Property ValueCrypted As New List(Of Byte)
		Public ReadOnly Property ValueDecrypted As New List(Of Byte)
		Public Property InvocationCounter As UInt32
		Public Property Security As Security
		Public Property SecuritySuite As SecuritySuite
		Public Property PduType As PDU.PduType

		Public Overrides Function ToString() As String
			Dim sb As New StringBuilder
			sb.AppendLine(Misc.MemberToString("PduType", PduType))
			sb.AppendLine(Misc.MemberToString("Security", Security))
			sb.AppendLine(Misc.MemberToString("SecuritySuite", SecuritySuite))
			sb.AppendLine(Misc.MemberToString("InvocationCounter", InvocationCounter))
			' BitConverter gives dash-separated hex pairs; for example, bytes 1 and 171 print as
			' "01-AB".
			sb.AppendLine(Misc.MemberToString("ValueCrypted", BitConverter.ToString(ValueCrypted.ToArray)))
			sb.AppendLine(Misc.MemberToString("ValueDecrypted", BitConverter.ToString(ValueDecrypted.ToArray)))
			Return sb.ToString
		End Function

	End Class
End Namespace
