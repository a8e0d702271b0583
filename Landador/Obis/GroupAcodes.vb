Namespace Obis
	''' <summary>
	''' OBIS value group A (the media). All matches any A; it equals no real A value.
	''' </summary>
	Public Enum GroupAcodes
		All = -1
		Abstract = 0
		Electricity = 1
		HeatCostAllocator = 4
		Cooling = 5
		Heat = 6
		Gas = 7
		ColdWater = 8
		HotWater = 9
	End Enum
End Namespace
