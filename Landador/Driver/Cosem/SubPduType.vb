' Tags for the sub-parts of a protocol data unit: access selectors, data types, and the request
' and response variants of get, set and action.
Namespace Driver.Cosem
	Public Enum SubPduType
		None

		AttributeId
		ObjectMethodId
		AuthenticationValue
		''' <summary>
		''' The explicit &amp;H4 matches the implicit count, since None 0 through
		''' AuthenticationValue 3 come first; after BitStr 6 the members run on from 7.
		''' </summary>
		BerBitStr = &H4
		OctetString = &H5
		BitStr = &H6
		BlockNumberAccess
		ClassId
		Data
		NullData
		ObjectName
		ParametrisedAccess
		ReadDataBlockAccess
		WriteDataBlockAccess
		SequenceArray
		SequenceStructure
		SequenceOf
		TypeBcd
		TypeBoolean
		TypeDate
		TypeDateTime
		TypeEnum
		TypeFloat32
		TypeFloat64
		TypeInteger16
		TypeInteger32
		TypeInteger64
		TypeInteger8
		TypeTime
		TypeUnsigned16
		TypeUnsigned32
		TypeUnsigned64
		TypeUnsigned8
		VisibleString
		GetRequestNormal
		GetRequestNext
		GetRequestWithList
		GetResponseNormal
		GetResponseWithDataBlock
		GetResponseWithList
		SetRequestNormal
		SetRequestWithFirstDataBlock
		SetRequestWithDataBlock
		SetRequestNormalWithList
		SetRequestWithListAndWithFirstDatablock
		SetResponseNormal
		SetResponseForDataBlock
		SetResponseForLastDataBlock
		SetResponseForLastDataBlockWithList
		SetResponseWithList
		ActionRequestNormal
		ActionRequestNext
		ActionRequestWithList
		ActionRequestWithFirstBlock
		ActionRequestWithListAndFirstBlock
		ActionRequestWithBlock
		ActionResponseNormal
		ActionResponseNext
		ActionResponseWithList
		ActionResponseWithFirstBlock
		ActionResponseWithListAndFirstBlock
		ActionResponseWithBlock
		ActionResult
		SingleActionResponse
		DataAccessResult
		DataBlockG
		DataBlockGResult
		DataBlockSA
		DontCare
		GetDataResult
		SingleWriteResponse
		InvokeIdAndPriority
		EntryDescriptor
		CaptureObject
		RangeDescriptor
		''' <summary>
		''' These three reuse 5, 6 and 7, the values of OctetString, BitStr and BlockNumberAccess,
		''' so a comparison or Select Case on the number treats each pair as equal.
		''' </summary>
		BerOctetStr = &H5
		MonitoredValue = &H6
		EmergencyProfile = &H7
	End Enum
End Namespace
