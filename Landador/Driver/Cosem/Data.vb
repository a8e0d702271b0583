' Wraps one typed data value: a leading type byte followed by the value's own encoding. The list
' constructor reads and removes the type byte, then passes the rest of the shared buffer to the
' matching value class, which consumes its own bytes. Bytes reverses this by putting the type byte
' in front of the value's bytes. Setting Value keeps the type byte in step by mapping the value's
' SubPduType back to a DataType.
Imports Landador.Extensions
Namespace Driver.Cosem
	Public Class Data
		Inherits SubPDU

		''' <summary>
		''' These are the tag numbers as written on the wire. Values 7, 8, 11, 12, 14 and 19 have no
		''' member, so the constructor rejects them.
		''' </summary>
		Enum DataType As Byte
			NullData = 0
			SequenceArray = 1
			SequenceStructure = 2
			TypeBoolean = 3
			BitString = 4
			TypeInteger32 = 5
			TypeUnsigned32 = 6
			OctetString = 9
			VisibleString = 10
			TypeBcd = 13
			TypeInteger8 = 15
			TypeInteger16 = 16
			TypeUnsigned8 = 17
			TypeUnsigned16 = 18
			TypeInteger64 = 20
			TypeUnsigned64 = 21
			TypeEnum = 22
			TypeFloat32 = 23
			TypeFloat64 = 24
			TypeDateTime = 25
			TypeDate = 26
			TypeTime = 27
			DontCare = 255

			ArrayUnsigned8 = 200
			ArrayUnsigned16 = 201
			ArrayUnsigned32 = 202
			ArrayUnsigned64 = 203

			ArrayInteger8 = 204
			ArrayInteger16 = 205
			ArrayInteger32 = 206
			ArrayInteger64 = 207
		End Enum
		''' <summary>
		''' The tag is kept apart from mValue so that Bytes can emit it. The Type setter changes it
		''' without touching mValue.
		''' </summary>
		Private mType As DataType
		Private mValue As SubPdu

		Public Sub New()
			MyBase.New(SubPduType.Data)
		End Sub
		''' <summary>
		''' The constructor consumes the type byte itself, and each value constructor then consumes
		''' its own encoding, so afterwards the list starts at whatever followed. For example, {17,
		''' 42, ...} selects TypeUnsigned8 and passes {42, ...} on.
		''' </summary>
		Public Sub New(bytes As List(Of Byte))
			Me.new()

			Dim value As Byte = bytes(0)
			bytes.RemoveAt(0)
			' The check is made on the Byte value, so 255 maps to DontCare. An undefined tag such
			' as 7 throws after it has already been removed.
			if System.Enum.IsDefined(getType(DataType), value) then
				mType = CType(value, DataType)
				select case mType
					Case DataType.NullData
						mValue = New NullData(bytes)
					Case DataType.SequenceArray
						mValue = New SequenceArray(bytes)
					Case DataType.SequenceStructure
						mValue = New SequenceStructure(bytes)
					Case DataType.TypeBoolean
						mValue = New TypeBoolean(bytes)
					Case DataType.BitString
						mValue = New BitStr(bytes)
					Case DataType.TypeInteger32
						mValue = New TypeInteger32(bytes)
					Case DataType.TypeUnsigned32
						mValue = New TypeUnsigned32(bytes)
					Case DataType.OctetString
						mValue = New OctetString(bytes)
					Case DataType.VisibleString
						mValue = new VisibleString(bytes)
					Case DataType.TypeBcd
						mvalue = new TypeBcd(bytes)
					Case DataType.TypeInteger8
						mValue = new TypeInteger8(bytes)
					Case DataType.TypeInteger16
						mValue = new TypeInteger16(bytes)
					Case DataType.TypeUnsigned8
						mValue = new TypeUnsigned8(bytes)
					Case DataType.TypeUnsigned16
						mValue = new TypeUnsigned16(bytes)
					Case DataType.TypeInteger64
						mValue = new TypeInteger64(bytes)
					Case DataType.TypeUnsigned64
						mValue = new TypeUnsigned64(bytes)
					Case DataType.TypeEnum
						mValue = new TypeEnum(bytes)
					Case DataType.TypeFloat32
						mValue = new TypeFloat32(bytes)
					Case DataType.TypeFloat64
						mValue = new TypeFloat64(bytes)
					Case DataType.TypeDateTime
						mValue = new TypeDateTime(bytes)
					Case Datatype.TypeDate
						mValue = new TypeDate(bytes)
					Case DataType.TypeTime
						mValue = new TypeTime(bytes)
					Case DataType.DontCare
						mValue = new DontCare(bytes)
					Case Else
				End Select
			Else
				Throw New PduException(Me, Landador.Risorse.TestiApp.IllegalValueFound.FormatWith(value.ToString))
			End If
		End Sub
		Public Property Type As DataType
			Get
				Return mType
			End Get
			Set
				mType = Value
			End Set
		End Property
		Public Property Value As SubPdu
			Get
				return mValue
			End Get
			Set(value As SubPdu)
				' Assigning a value also rewrites mType so that Bytes emits the tag for the
				' value's kind. Value must not be Nothing, because its SubPduType is read.
				mValue = Value
				mType = getTypeFromSubPduType(Value.SubPduType)
			End Set
		End Property
		''' <summary>
		''' Maps a value's SubPduType to its wire tag. Any kind without a case here, such as
		''' DataAccessResult, falls to Else and is tagged NullData (0).
		''' </summary>
		Private Function getTypeFromSubPduType(value As SubPduType) As DataType
			Select Case value
				Case SubPduType.NullData
					getTypeFromSubPduType = DataType.NullData
				Case SubPduType.SequenceArray
					getTypeFromSubPduType = DataType.SequenceArray
				Case SubPduType.SequenceStructure
					getTypeFromSubPduType = DataType.SequenceStructure
				Case SubPDuType.TypeBoolean
					getTypeFromSubPduType = DataType.TypeBoolean
				Case SubPduType.BitStr
					getTypeFromSubPduType = DataType.BitString
				Case SubPduType.TypeInteger32
					getTypeFromSubPduType = DataType.TypeInteger32
				Case SubPduType.TypeUnsigned32
					getTypeFromSubPduType = DataType.TypeUnsigned32
				Case SubPduType.OctetString
					getTypeFromSubPduType = DataType.OctetString
				Case SubPduType.VisibleString
					getTypeFromSubPduType = DataType.VisibleString
				Case SubPduType.TypeBcd
					getTypeFromSubPduType = DataType.TypeBcd
				Case subpdutype.TypeInteger8
					getTypeFromSubPduType = DataType.TypeInteger8
				Case Subpdutype.TypeInteger16
					getTypeFromSubPduType = DataType.TypeInteger16
				Case subpdutype.TypeUnsigned8
					getTypeFromSubPduType = DataType.TypeUnsigned8
				Case subpdutype.TypeUnsigned16
					getTypeFromSubPduType = DataType.TypeUnsigned16
				Case subpdutype.TypeInteger64
					getTypeFromSubPduType = DataType.TypeInteger64
				Case subpdutype.TypeUnsigned64
					getTypeFromSubPduType = DataType.TypeUnsigned64
				Case subpdutype.TypeEnum
					getTypeFromSubPduType = DataType.TypeEnum
				Case subpdutype.TypeFloat32
					getTypeFromSubPduType = DataType.TypeFloat32
				Case subpdutype.TypeFloat64
					getTypeFromSubPduType = DataType.TypeFloat64
				Case SubPduType.TypeDateTime
					getTypeFromSubPduType = DataType.TypeDateTime
				Case SubPduType.TypeDate
					getTypeFromSubPduType = DataType.TypeDate
				Case SubPduType.TypeTime
					getTypeFromSubPduType = DataType.TypeTime
				Case SubPduType.DontCare
					getTypeFromSubPduType = DataType.DontCare

				Case Else
					getTypeFromSubPduType = DataType.NullData
			End Select
		End Function
		<Xml.Serialization.XmlIgnore> _
		Public Overrides ReadOnly Property Bytes As List(Of Byte)
			Get
				' The tag comes first, followed by the value's own encoding; for example, an
				' unsigned-8 value whose Bytes are {42} gives {17, 42}.
				Dim lst As New List(Of Byte) From {CByte(mType)}
				lst.AddRange(mValue.Bytes)
				Return lst
			End Get
		End Property
		Public Overrides Function ToString() As String
			Dim sb As New Text.StringBuilder
			' The text opens with a line break, so Type and Value start on a new line below any
			' preceding label.
			sb.AppendLine
			sb.AppendLine(Misc.MemberToString("Type", mType.ToString))
			sb.Append(Misc.MemberToString("Value", mValue))
			Return sb.ToString
		End Function

		Public Overrides Function GetValue() As Object
			Return mValue
		End Function

		''' <summary>
		''' Both branches delegate to the wrapped value, so a bit string gives the same text as any
		''' other type.
		''' </summary>
		Public Overrides ReadOnly Property ValueToString As String
			Get
				Select Case mType
					Case DataType.BitString
						return mValue.ValueToString
					Case Else
						Return mValue.ValueToString
				End Select
			End Get
		End Property
	End Class
End Namespace
