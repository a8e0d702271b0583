Namespace Driver
	''' <summary>
	''' Takes an item as a string and returns an IVariable, the counterpart of the removal delegate
	''' below, which takes an IVariable.
	''' </summary>
	Public Delegate Function AddDynamicItemDelegate(ByVal item As String) As IVariable
	Public Delegate Sub RemoveDynamicItemDelegate(ByVal item As IVariable)

	Public Interface IVariable
		ReadOnly Property IsWritable As Boolean
		''' <summary>
		''' Unlike this setter, WriteValue reports success as a Boolean.
		''' </summary>
		Property Value() As Object
		ReadOnly Property TipoDatiToString() As String
		''' <summary>
		''' newValue is passed ByRef, so the implementation may replace the caller's value.
		''' </summary>
		Function WriteValue(ByRef newValue As Object) As Boolean
		Property Subscribed As Boolean
		Property Dynamic As Boolean
		Property Description As String
		ReadOnly Property Name As String
		ReadOnly Property Datatype As ProtocolDataType
		ReadOnly Property Length As Integer
		''' <summary>
		''' The sender is typed Object, so handlers must cast it before using IVariable members.
		''' </summary>
		Event Updated(ByVal sender As Object, ByVal e As EventArgs)
	End Interface
End Namespace
