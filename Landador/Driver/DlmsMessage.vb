Namespace Driver
	''' <summary>
	''' One message read from the meter: header fields plus the datasets it carried.
	''' </summary>
	Friend Class DlmsMessage
		''' <summary>
		''' Starts as None, and ToString reports whatever this field holds, so an unset message
		''' prints the None value.
		''' </summary>
		Private mType As MessageDefinitions = MessageDefinitions.None
		''' <summary>
		''' ErrorStr and ErrorMessage (mErrorMessage) are separate fields; setting one leaves the
		''' other unchanged.
		''' </summary>
		Private mErrorStr As String = String.Empty
		''' <summary>
		''' mProtocolControl, mModeControl and mBaudrate have no initializer, so they hold their
		''' type's default value until their properties are set.
		''' </summary>
		Private mProtocolControl As ProtocolControl
		Private mModeControl As ModeControl
		Private mBaudrate As Baudrate
		Private mIdentification As String = String.Empty
		Private mIdentificationLong As String = String.Empty
		Private mIsHDLC_Enabled As Boolean = False
		Private mOptionalFields As String = String.Empty
		Private mCommand As Command = Command.None
		''' <summary>
		''' No initializer, so CommandType returns Chr(0) until a value is assigned.
		''' </summary>
		Private mCommandType As Char
		''' <summary>
		''' Created together with the message and never replaced, so DataSets never returns Nothing
		''' and CleanAddresses can loop without a null check.
		''' </summary>
		Private mDataSets As New List(Of DlmsDataSet)
		Private mErrorMessage As String = String.Empty

		Public Property Type() As MessageDefinitions
			Get
				Return mType
			End Get
			Set(ByVal Value As MessageDefinitions)
				mType = Value
			End Set
		End Property

		Public Property ErrorStr() As String
			Get
				Return mErrorStr
			End Get
			Set(ByVal Value As String)
				mErrorStr = Value
			End Set
		End Property

		Public Property ProtocolControl() As ProtocolControl
			Get
				Return mProtocolControl
			End Get
			Set(ByVal Value As ProtocolControl)
				mProtocolControl = Value
			End Set
		End Property

		Public Property ModeControl() As ModeControl
			Get
				Return mModeControl
			End Get
			Set(ByVal Value As ModeControl)
				mModeControl = Value
			End Set
		End Property

		Public Property Baudrate() As Baudrate
			Get
				Return mBaudrate
			End Get
			Set(ByVal Value As Baudrate)
				mBaudrate = Value
			End Set
		End Property

		Public Property Identification() As String
			Get
				Return mIdentification
			End Get
			Set(ByVal Value As String)
				mIdentification = Value
			End Set
		End Property

		Public Property IdentificationLong() As String
			Get
				Return mIdentificationLong
			End Get
			Set(ByVal Value As String)
				mIdentificationLong = Value
			End Set
		End Property

		Public Property IsHDLC_Enabled() As Boolean
			Get
				Return mIsHDLC_Enabled
			End Get
			Set(ByVal Value As Boolean)
				mIsHDLC_Enabled = Value
			End Set
		End Property

		Public Property OptionalFields() As String
			Get
				Return mOptionalFields
			End Get
			Set(ByVal Value As String)
				mOptionalFields = Value
			End Set
		End Property

		Public Property Command() As Command
			Get
				Return mCommand
			End Get
			Set(ByVal Value As Command)
				mCommand = Value
			End Set
		End Property

		Public Property CommandType() As Char
			Get
				Return mCommandType
			End Get
			Set(ByVal Value As Char)
				mCommandType = Value
			End Set
		End Property

		''' <summary>
		''' Returns the live list, so changes made by callers affect this message.
		''' </summary>
		Friend ReadOnly Property DataSets() As List(Of DlmsDataSet)
			Get
				Return mDataSets
			End Get
		End Property

		Public Property ErrorMessage() As String
			Get
				Return mErrorMessage
			End Get
			Set(ByVal Value As String)
				mErrorMessage = Value
			End Set
		End Property

		Public Overrides Function ToString() As String
			' Only the message type is shown here; header fields and datasets are left out.
			Return mType.ToString
		End Function

		''' <summary>
		''' Strips the four-character "A-B:" prefix only for the four listed prefixes, so
		''' "1-0:1.8.0" becomes "1.8.0". ChangeAddress is used, so the parsed parts and DataType
		''' stay as they were. Other prefixes are left as they are.
		''' </summary>
		Public Sub CleanAddresses()
			' On an empty list Count - 1 is -1, so the loop body never runs.
			For i = 0 To mDataSets.Count - 1
				Dim ds As DlmsDataSet
				ds = mDataSets(i)
				' Only these exact prefixes match, so an address such as "1-3:1.8.0" keeps its
				' prefix.
				If ds.Address.StartsWith("1-1:") _
				OrElse ds.Address.StartsWith("1-2:") _
				OrElse ds.Address.StartsWith("1-0:") _
				OrElse ds.Address.StartsWith("0-0:") Then
					' Any address that matched has at least four characters, so Substring(4)
					' cannot run past its end; an address of just "0-0:" becomes an empty string.
					ds.ChangeAddress(ds.Address.Substring(4))
				End If
			Next
		End Sub
	End Class
End Namespace
