' Decodes and encodes the ACSE service-user diagnostic as a length byte, which must be 1, followed
' by a reason code. The list constructor removes both bytes from the front of the caller's buffer
' so that the next field starts at index 0. Bytes emits the same two-byte form.
Namespace Driver.Cosem
	Friend Class AcseServiceUser
		Enum AcseServiceUserValues
			AcseServiceUserNotKnowValue = -1
			[Null] = 0
			NoReasonGiven = 1
			ApplicationContextNameNotSupported = 2
			CallingAPtitleNotRrecognized = 3
			CallingAPinvocationIdentifierNotRecognized = 4
			CallingAEqualifierNotRecognized = 5
			CallingAEinvocationIdentifierNotRecognized = 6
			CalledAPtitleNotRecognized = 7
			CalledAPinvocationIdentifierNotRecognized = 8
			CalledAEqualifierNotRecognized = 9
			CalledAEinvocationIdentifierNotRecognized = 10
			AuthenticationMechanismNameNotRecognised = 11
			AuthenticationMechanismNameRequired = 12
			AuthenticationFailure = 13
			AuthenticationRequired = 14
		End Enum

		Private mValue As AcseServiceUserValues
		Private mRawCode As Byte
		Public Property Value As AcseServiceUserValues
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
			If len <> 1 Then Throw New PduException("AcseServiceUser: Illegal data size, expected: 1 ,found " & len.ToString)
			Dim value As Integer = CInt(bytes(1))
			' IsDefined is checked on the Integer value, so codes 0 through 14 map to names. Any
			' other code, such as 20, becomes AcseServiceUserNotKnowValue, with 20 kept in
			' mRawCode.
			If System.Enum.IsDefined(GetType(AcseServiceUserValues), value) Then
				mValue = CType(value, AcseServiceUserValues)
			Else
				mValue = AcseServiceUserValues.AcseServiceUserNotKnowValue
				mRawCode = CByte(value)
			End If
			bytes.RemoveRange(0, 2)
		End Sub
		Public ReadOnly Property Bytes As List(Of Byte)
			Get
				' The marker is -1, and CByte would overflow on it, so the stored raw code is
				' written instead.
				If mValue = AcseServiceUserValues.AcseServiceUserNotKnowValue Then Return New List(Of Byte) From {1, mRawCode}
				Return New List(Of Byte) From {1, CByte(mValue)}
			End Get
		End Property
		Public Overrides Function ToString() As String
			Return mValue.ToString
		End Function
	End Class
End Namespace
