' Holds a one-byte data-access result code. The list constructor takes and removes the first byte
' of the shared buffer and throws PduException when the code has no enum member. Bytes writes that
' single byte back.
Imports Landador.Extensions
Namespace Driver.Cosem
	Public Class DataAccessResult
		Inherits SubPDU

		Enum DataAccessResultValues As byte
			Success = 0
			HardwareFault = 1
			TemporaryFailure = 2
			ReadWriteDenied = 3
			ObjectUndefined = 4
			ObjectClassInconsistent = 9
			ObjectUnavailable = 11
			TypeUnmatched = 12
			ScopeOfAccessViolated = 13
			DataBlockUnavailable = 14
			LongGetOrReadAborted = 15
			NoLongGetOrReadInProgress = 16
			LongSetOrWriteAborted = 17
			NoLongSetOrWriteInProgress = 18
			DataBlockNumberInvalid = 19
			OtherReason = 250
		End Enum

		Private mValue As DataAccessResultValues
		Public Property Value As DataAccessResultValues
			Get
				Return mValue
			End Get
			Set
				mValue = Value
			End Set
		End Property

		Public Sub New()
			MyBase.New(SubPduType.DataAccessResult)
		End Sub
		Public Sub New(bytes As List(Of Byte))
			Me.New
			Dim value As Byte = bytes(0)
			bytes.RemoveAt(0)
			' Codes 5 to 8, 10, 20 to 249 and 251 to 255 are undefined and rejected. The byte has
			' already been removed when the exception is thrown.
			If System.Enum.IsDefined(GetType(DataAccessResultValues), value) Then
				mValue = CType(value, DataAccessResultValues)
			Else
				Throw New PduException(Me, Landador.Risorse.TestiApp.IllegalValueFound.FormatWith(value.ToString))
			End If
		End Sub
		Public Overrides ReadOnly Property Bytes As List(Of Byte)
			Get
				Return New List(Of Byte) From {CByte(mValue)}
			End Get
		End Property
		Public Overrides Function ToString() As String
			Return mValue.ToString
		End Function

		Public Overrides Function GetValue() As Object
			Return mValue
		End Function
	End Class
End Namespace
