' Shared helpers for date truncation and rounding, localized day and measure names, meter status
' text, and mapping COSEM data types to database column types. FileDateTimeFormat and
' StatusToString depend on the running application's language setting and loaded constants.
Imports Landador.Driver
Imports Landador.Extensions

Module modHelper

	''' <summary>
	''' Anchored: the local part and the domain each start and end with a word character, and the
	''' last label has 2 to 4 word characters.
	''' </summary>
	Public Const EMAIL_PATTERN As String = "^((\w[-._\w]*\w@\w[-._\w]*\w\.\w{2,4}))$"
	Public Anno2000 As New Date(2000, 1, 1)

	Public Function GetEndOfNextMonth() As Date
		' Midnight of the first day of the month after next, the instant right after next month
		' ends: any day in March gives 1 May.
		Return New Date(Now.Year, Now.Month, 1).AddMonths(2)
	End Function

	Public Function GetDayWithoutHous(ByVal d As Date) As Date
		Return New DateTime(d.Year, d.Month, d.Day)
	End Function

	Public Function GetTimeHHmmss(ByVal d As Date) As Date
		Return New DateTime(d.Year, d.Month, d.Day, d.Hour, d.Minute, d.Second)
	End Function
	Public Function GetTimeHHmm(ByVal d As Date) As Date
		Return New DateTime(d.Year, d.Month, d.Day, d.Hour, d.Minute, 0)
	End Function

	Public ReadOnly Property HourFormat() As String
		Get
			Return "HH:mm"
		End Get
	End Property

	Public ReadOnly Property FileDateTimeFormat() As String
		Get
			' Dots separate hours and minutes because ':' is not allowed in Windows file names;
			' the day and month order follows the language.
			Return If(modMain.LandadorApplication.Setting.Language = Languages.Italiano, "dd-MM-yyyy HH.mm", "MM-dd-yyyy HH.mm")
		End Get
	End Property

	''' <summary>
	''' Truncates to the start of its quarter hour: 10:37:42 gives 10:30:00. Minutes of 0, 15, 30 or
	''' 45 match no branch and only lose their seconds.
	''' </summary>
	Public Function GetDateTimeNormalized15(ByVal d As Date) As Date
		d = New Date(d.Year, d.Month, d.Day, d.Hour, d.Minute, 0)
		Dim m As Integer = d.Minute
		If m > 0 AndAlso m < 15 Then
			d = d.AddMinutes(0 - m)
		ElseIf m > 15 AndAlso m < 30 Then
			d = d.AddMinutes(0 - m + 15)
		ElseIf m > 30 AndAlso m < 45 Then
			d = d.AddMinutes(0 - m + 30)
		ElseIf m > 45 AndAlso m < 60 Then
			d = d.AddMinutes(0 - m + 45)
		End If
		Return d
	End Function

	Public Function GetDateTimeNormalized(ByVal d As Date, ByVal minuti As Integer) As Date
		d = New Date(d.Year, d.Month, d.Day, d.Hour, d.Minute, 0)
		' Steps below 1 become 1; steps 1 to 5 and 10, 15, 20, 30 or 60 are kept, and any other
		' value becomes 15, so 7 gives 15.
		If minuti < 1 Then minuti = 1
		If minuti > 5 AndAlso minuti <> 10 AndAlso minuti <> 15 AndAlso minuti <> 20 AndAlso minuti <> 30 AndAlso minuti <> 60 Then minuti = 15
		' Rounds down to a multiple of the step within the hour: 10:37 with step 10 gives 10:30,
		' and with step 60 gives 10:00.
		Dim m As Integer = d.Minute Mod minuti
		d = d.AddMinutes(0 - m)
		Return d
	End Function

	Public Function GetDateTime(ByVal dtDate As DateTimePicker, ByVal dtTime As DateTimePicker) As Date
		Return New DateTime(dtDate.Value.Year, dtDate.Value.Month, dtDate.Value.Day, dtTime.Value.Hour, dtTime.Value.Minute, 0)
	End Function

	Public Function GetMeasureName(ByVal misura As Misure) As String
		' The resource key is "Misure_" plus the enum member name; a missing key yields Nothing.
		Return Driver.TestiMisure.ResourceManager.GetString("Misure_" & misura.ToString)
	End Function

	Public Function GetTime2000(ByVal t As Date) As Date
		Return New DateTime(2000, 1, 1, t.Hour, t.Minute, 0)
	End Function

	''' <summary>
	''' 1 to 6 map to the first six day strings in order; any other value, including 0 and 7, gives
	''' the seventh.
	''' </summary>
	Public Function DayToString(ByVal d As Integer) As String
		Select Case d
			Case 1 : Return Risorse.TestiApp.Lunedì
			Case 2 : Return Risorse.TestiApp.Martedì
			Case 3 : Return Risorse.TestiApp.Mercoledì
			Case 4 : Return Risorse.TestiApp.Giovedì
			Case 5 : Return Risorse.TestiApp.Venerdì
			Case 6 : Return Risorse.TestiApp.Sabato
			Case Else : Return Risorse.TestiApp.Domenica
		End Select
	End Function

	Public Function DayToStringShort(ByVal d As Integer) As String
		Select Case d
			Case 1 : Return "lun"
			Case 2 : Return "mar"
			Case 3 : Return "mer"
			Case 4 : Return "gio"
			Case 5 : Return "ven"
			Case 6 : Return "sab"
			Case Else : Return "dom"
		End Select
	End Function

	Public Function StatusToString(ByVal metertype As Driver.MeterType, ByVal stato As Integer) As String
		Return StatusToString(metertype, stato.ToUInteger)
	End Function

	Public Function StatusToString(ByVal metertype As Driver.MeterType, ByVal stato As UInteger) As String
		Dim ris As String = String.Empty
		Dim i As Integer
		Dim sep As String = ", "
		' Only status rows whose Meter text equals the meter type's name apply.
		Dim vect = modMain.LandadorApplication.Config.Constants.StatusValues.Where(Function(v) v.Meter = metertype.ToString).ToList
		For i = 0 To vect.Count - 1
			If stato.Bit(vect(i).Bit) Then ris &= vect(i).Description & sep
		Next
		If Utils.Converter.GetBit(stato, 31) Then ris &= "No Data" & sep
		If ris.IsNotEmptyOrWhiteSpace Then
			' Removes the trailing ", " left by the last append, so a row "A" on bit 0 plus bit 31
			' gives "A, No Data".
			ris = ris.RemoveRight(2)
		End If
		Return ris
	End Function

	''' <summary>
	''' Widens integers so each fits a signed database type: unsigned 8- and 16-bit and Int32 go to
	''' 64-bit, and unsigned 32-bit and 64-bit types go to 128-bit. Unmapped types return -1 cast to
	''' the enum.
	''' </summary>
	Public Function ConvertDataType(ByVal t As Cosem.Data.DataType) As Landador.Data.DatabaseDataType
		Select Case t
			Case Cosem.Data.DataType.TypeDateTime, Cosem.Data.DataType.TypeDate, Cosem.Data.DataType.TypeTime : Return Landador.Data.DatabaseDataType.TypeDateTime
			Case Cosem.Data.DataType.TypeFloat32 : Return Landador.Data.DatabaseDataType.TypeFloat32
			Case Cosem.Data.DataType.TypeFloat64 : Return Landador.Data.DatabaseDataType.TypeFloat64
			Case Cosem.Data.DataType.TypeInteger16, Cosem.Data.DataType.TypeInteger8 : Return Landador.Data.DatabaseDataType.TypeInteger32
			Case Cosem.Data.DataType.TypeInteger32, Cosem.Data.DataType.TypeUnsigned8, Cosem.Data.DataType.TypeUnsigned16 : Return Landador.Data.DatabaseDataType.TypeInteger64
			Case Cosem.Data.DataType.TypeUnsigned32, Cosem.Data.DataType.TypeInteger64, Cosem.Data.DataType.TypeUnsigned64 : Return Landador.Data.DatabaseDataType.TypeInteger128
			Case Cosem.Data.DataType.VisibleString, Cosem.Data.DataType.OctetString : Return Landador.Data.DatabaseDataType.TypeString
			Case Else : Return CType(-1, Landador.Data.DatabaseDataType)
		End Select
	End Function

End Module
