Namespace Driver
	''' <summary>
	''' A variable of the program itself (Refresh, Active, Status, profile requests...), published
	''' like a meter variable. A write goes first to the parent's WriteVarInternal, which may change
	''' the value; the value it leaves is then stored.
	''' </summary>
	Public Class VarInternal
		Implements IVariable

		Private mValue As Object
		Private ReadOnly mParent As IParentObject
		Private ReadOnly mIsWritable As Boolean

		Public Event Updated As IVariable.UpdatedEventHandler Implements IVariable.Updated

		Public Sub New(ByVal name As String, ByVal description As String, ByVal isWritable As Boolean, ByVal initialValue As Object, ByVal parent As IParentObject)
			Me.Name = name
			Me.Description = description
			mIsWritable = isWritable
			mValue = initialValue
			mParent = parent
		End Sub

		Public ReadOnly Property Name As String Implements IVariable.Name

		Public ReadOnly Property Length As Integer = 1 Implements IVariable.Length

		Public Property Description As String Implements IVariable.Description

		Public Property Subscribed As Boolean Implements IVariable.Subscribed

		Public Property Dynamic As Boolean Implements IVariable.Dynamic

		Public ReadOnly Property IsWritable As Boolean Implements IVariable.IsWritable
			Get
				Return mIsWritable
			End Get
		End Property

		''' <summary>
		''' Nothing when the parent is a connection or the application.
		''' </summary>
		Public ReadOnly Property Dispositivo As Dispositivo
			Get
				Return TryCast(mParent, Dispositivo)
			End Get
		End Property

		Public Property Value As Object Implements IVariable.Value
			Get
				Return mValue
			End Get
			Set(ByVal value As Object)
				mValue = value
				LandadorApplicationOpc.UpdateTag(Me, Quality.Good)
				RaiseEvent Updated(Me, EventArgs.Empty)
			End Set
		End Property

		''' <summary>
		''' The protocol type of the current value; VisibleString for any type without one.
		''' </summary>
		Public ReadOnly Property Datatype As ProtocolDataType Implements IVariable.Datatype
			Get
				Select Case True
					Case TypeOf mValue Is Boolean : Return ProtocolDataType.TypeBoolean
					Case TypeOf mValue Is Date : Return ProtocolDataType.TypeDateTime
					Case TypeOf mValue Is Integer, TypeOf mValue Is [Enum] : Return ProtocolDataType.TypeInteger32
					Case TypeOf mValue Is UInteger : Return ProtocolDataType.TypeUnsigned32
					Case Else : Return ProtocolDataType.VisibleString
				End Select
			End Get
		End Property

		Public ReadOnly Property TipoDatiToString As String Implements IVariable.TipoDatiToString
			Get
				Return Datatype.ToString
			End Get
		End Property

		Public Function WriteValue(ByRef newValue As Object) As Boolean Implements IVariable.WriteValue
			If Not mIsWritable Then Return False
			If mParent IsNot Nothing AndAlso Not mParent.WriteVarInternal(Me, newValue) Then Return False
			Value = newValue
			Return True
		End Function
	End Class
End Namespace
