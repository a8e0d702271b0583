Namespace Driver
	''' <summary>
	''' Oggetto padre per i figli
	''' </summary>
	Public Interface IParentObject

		''' <summary>ID Meter</summary>
		ReadOnly Property ItemID() As String


		''' <summary>
		''' newVal is passed ByRef, so the implementation may replace the caller's value.
		''' </summary>
		Function WriteVarInternal(ByVal var As VarInternal, ByRef newVal As Object) As Boolean


	End Interface
End Namespace
