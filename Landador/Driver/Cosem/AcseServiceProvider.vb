' Reads and writes a one-byte ACSE service-provider diagnostic, framed as a length byte followed
' by a code byte. The list constructor consumes exactly those two bytes from the front of the
' caller's buffer. Bytes rebuilds the same pair and keeps an unrecognised code as raw, so it
' round-trips.
Namespace Driver.Cosem
	Friend Class AcseServiceProvider
		Enum AcseServiceProviderValues
			AcseServiceProviderNotKnowValue = -1
			[Null] = 0
			NoReasonGiven = 1
			NoCommonAcseVersion = 2
		End Enum

		Private mValue As AcseServiceProviderValues
		Private mRawCode As Byte
		Public Property Value As AcseServiceProviderValues
			Get
				Return mValue
			End Get
			Set
				mValue = Value
			End Set
		End Property

		Public Sub New()
		End Sub
		Public Sub New(bytes As List(Of Byte))
			Me.New()

			Dim len As Integer = CInt(bytes(0))
			If len <> 1 Then Throw New PduException("AcseServiceProvider: Illegal data size, expected: 1 ,found " & len.ToString)
			Dim value As Integer = CInt(bytes(1))
			If System.Enum.IsDefined(GetType(AcseServiceProviderValues), value) Then
				mValue = CType(value, AcseServiceProviderValues)
			Else
				' An unknown code keeps its raw byte so that Bytes can emit it unchanged; for
				' example, code 7 gives AcseServiceProviderNotKnowValue here and {1, 7} back.
				mValue = AcseServiceProviderValues.AcseServiceProviderNotKnowValue
				mRawCode = CByte(value)
			End If
			bytes.RemoveRange(0, 2)
		End Sub
		Public ReadOnly Property Bytes As List(Of Byte)
			Get
				If mValue = AcseServiceProviderValues.AcseServiceProviderNotKnowValue Then Return New List(Of Byte) From {1, mRawCode}
				Return New List(Of Byte) From {1, CByte(mValue)}
			End Get
		End Property
		Public Overrides Function ToString() As String
			Return mValue.ToString
		End Function
	End Class
End Namespace
