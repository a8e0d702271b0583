' Holds one variable of a device (Dispositivo): its current value, status, last read time and any
' pending write. Incoming raw values pass through Value to setValue, which parses them by protocol
' (IEC 62056-21 text or a Cosem object list element) and data type, then applies Scaling. Writes
' pass through WriteValue, which unscales with Scaling.GetRowValue, converts to the configured
' type and, for non-IEC devices, wraps the result in a Cosem data object before setting Scrivi.
' Setting Status or calling SetLastReadTime pushes an OPC quality, notifies the parent device and
' raises Updated. Changing TipoDati, Datatype or Length resets the value to a typed default, so
' they must be set before a real value is assigned.
Imports Landador.Driver.Cosem
Imports Landador.Driver.CosemIC
Imports Landador.Driver
Imports Landador.Extensions

Namespace Driver
''' <summary>
''' Variabili di un Dispositivo
''' </summary>
''' <remarks></remarks>
Public Class Variabile
    Implements IVariable

	''' <summary>
	''' Range limits for a refresh time; the upper bound 60*24*7 = 10080 is a week counted in
	''' minutes.
	''' </summary>
	Public Const RefreshTimeMin As Integer = 0
	Public Const RefreshTimeMax As Integer = 60 * 24 * 7 'one week


	''' <summary>
	''' Both accessors read the global application object on every call instead of caching it.
	''' </summary>
	Private ReadOnly Property LandadorApplication As LandadorApplication
		Get
			Return Landador.modMain.LandadorApplication
		End Get
	End Property
	Private ReadOnly Property Logger As McLog.Log
		Get
			Return Landador.modMain.LandadorApplication.Logger
		End Get
	End Property

	Private mName As String
	Private mDescription As String = String.Empty
	Private mHandle As Integer
	Private mAttivo As Boolean
	Private mHasTimestamp As Boolean
	Private mSecondoValoreIec As Boolean
	Private mParent As Dispositivo

	Private mIndirizzo As String ' For drivers other than Cosem this is the obis code or logical name plus the attribute id
	Private mTipoDati As Integer

	''' <summary>
	''' Current value after setValue's parsing and scaling; its CLR type follows mTipoDati, or it is
	''' the raw input when parsing fails.
	''' </summary>
	Private mValue As Object
	''' <summary>
	''' mScrivi marks a converted value waiting to be written and mInScrittura a write in progress;
	''' both are cleared whenever Status is set to anything but Connesso.
	''' </summary>
	Private mScrivi As Boolean
	Private mInScrittura As Boolean
	Private ReadOnly mValoreDaScrivere As Object
	''' <summary>
	''' Value staged by WriteValue: a plain .NET value for IEC devices, a Cosem data object
	''' (TypeUnsigned16, OctetString, ...) for others.
	''' </summary>
	Private mValueToWrite As Object


	Protected mSottoscritta As Boolean
	''' <summary>
	''' Time of the last good read; Nothing (DateTime.MinValue) when not connected, which
	''' LastReadTimeToString and SecTrascorsi treat as never read.
	''' </summary>
	Private mLastReadTime As Date
	Private mStato As StatoEnum

	''' <summary>
	''' Never Nothing after construction: New creates it and ScalingXML's setter replaces Nothing
	''' with a fresh instance.
	''' </summary>
	Private mScaling As Scaling

	Protected mDynamic As Boolean


	Public Event Updated As IVariable.UpdatedEventHandler Implements IVariable.Updated
	''' <summary>
	''' Raises Updated with empty arguments; inside this class it is called right after the parent's
	''' OnVarChanged.
	''' </summary>
	Friend Sub OnUpdated()
		Dim e As EventArgs = EventArgs.Empty
		RaiseEvent Updated(Me, e)
	End Sub

	''' <summary>
	''' The setter stamps the read time (now when Connesso, cleared otherwise), maps the status to
	''' an OPC quality, stores it, notifies the parent and listeners, and drops write state when not
	''' connected. Exceptions are logged, not rethrown, so if the OPC update throws, mStato keeps
	''' its old value.
	''' </summary>
	<Xml.Serialization.XmlIgnore()>
	Public Property Status() As StatoEnum
		Get
			Return mStato
		End Get
		Set(ByVal value As StatoEnum)
			Try
				If value = StatoEnum.Connesso Then
					mLastReadTime = System.DateTime.Now
				Else
					mLastReadTime = Nothing
				End If

				' The OPC tag is updated before mStato is assigned; a status with no case here
				' updates no tag but is still stored.
				Select Case value
					Case StatoEnum.Connesso
						LandadorApplicationOpc.UpdateTag(Me, Quality.Good)
					Case StatoEnum.Disconnesso
						LandadorApplicationOpc.UpdateTag(Me, Quality.NotConnected)
					Case StatoEnum.Errore
						LandadorApplicationOpc.UpdateTag(Me, Quality.Bad)
					Case StatoEnum.Indefinito
						LandadorApplicationOpc.UpdateTag(Me, Quality.Uncertain)
					Case StatoEnum.LastKnowValue
						LandadorApplicationOpc.UpdateTag(Me, Quality.LastKnownValue)
				End Select

				mStato = value

				' The parent notification and Updated happen only for variables attached to a
				' device.
				If mParent IsNot Nothing Then
					mParent.OnVarChanged()
					Me.OnUpdated()
				End If

				' Any status but Connesso discards a queued or running write.
				If value <> StatoEnum.Connesso Then
					mScrivi = False
					mInScrittura = False
				End If

			Catch ex As Exception
				LandadorApplication.Logger.WriteException(ex.ToString, True)
			End Try
		End Set
	End Property

	''' <summary>
	''' Records a read stamped with a supplied time instead of the local clock: pushes Good quality
	''' with that timestamp and sets mStato directly, bypassing the Status setter, so write flags
	''' stay as they are and no second tag update is sent.
	''' </summary>
	Public Sub SetLastReadTime(timestamp As DateTime)
		Try
			mLastReadTime = timestamp
			LandadorApplicationOpc.UpdateTagWithTimestamp(Me, Quality.Good, mLastReadTime)
			mStato = StatoEnum.Connesso

			If mParent IsNot Nothing Then
				mParent.OnVarChanged()
				Me.OnUpdated()
			End If
		Catch ex As Exception
			LandadorApplication.Logger.WriteException(ex.ToString, True)
		End Try
	End Sub

	''' <summary>
	''' Only elements of Cosem class 4 are cast to ExtendedRegister and give their CaptureTime
	''' through the ByRef argument; for any other class the argument is left unchanged and False is
	''' returned.
	''' </summary>
	Friend Function TryTimestampIsValid(ByRef timestamp As DateTime) As Boolean
		If mElement.ClassID = 4 Then
			Dim iregister = CType(mElement.ClassInstance, ExtendedRegister)
			timestamp = iregister.CaptureTime
			Return True
		End If

		Return False
	End Function

	''' <summary>
	''' Copies by XML round trip through a memory stream, so only serialized state survives:
	''' XmlIgnore members such as Value, Status, Parent and the write flags come back at their
	''' defaults, and the clone starts without a parent device.
	''' </summary>
	Public Function DeepClone() As Variabile
		Dim writer As New IO.MemoryStream()

		Dim x As New Xml.Serialization.XmlSerializer(Me.GetType)
		x.Serialize(writer, Me)
		writer.Position = 0

		Dim cloned As Variabile = CType(x.Deserialize(writer), Variabile)
		Return cloned
	End Function

#Region "PROPRIETA"
	''' <summary>
	''' Dotted path connection.device.variable; empty when detached or when the device has no
	''' connection, whereas ToString falls back to shorter forms.
	''' </summary>
	Friend ReadOnly Property ItemID() As String
		Get
			If Dispositivo Is Nothing Then
				Return String.Empty
			ElseIf Dispositivo.Connessione Is Nothing Then
				Return String.Empty
			Else
				Return Dispositivo.Connessione.Name & "." & Dispositivo.Name & "." & Name
			End If
		End Get
	End Property

	Public ReadOnly Property Scaling() As Scaling
		Get
			Return mScaling
		End Get
	End Property

	''' <summary>
	''' Scaling is written out only when enabled; returning Nothing omits the element. The setter
	''' turns Nothing into a fresh Scaling and rebinds a loaded one to this variable as Parent.
	''' </summary>
	<Xml.Serialization.XmlElement(ElementName:="Scaling")>
	Public Property ScalingXML() As Scaling
		Get
			If mScaling.Enabled Then
				Return Me.mScaling
			Else
				Return Nothing
			End If
		End Get
		Set(ByVal value As Scaling)
			If value Is Nothing Then
				Me.mScaling = New Scaling(Me)
			Else
				Me.mScaling = value
				Me.mScaling.Parent = Me
			End If
		End Set
	End Property

	''' <summary>
	''' Tells whether scaling is switched on, not whether the type allows it (see IsScalable).
	''' </summary>
	Public ReadOnly Property IsScaling() As Boolean
		Get
			Return mScaling.Enabled
		End Get
	End Property

	''' <summary>
	''' Booleans, bit strings, visible strings, date-times and unsigned-16 arrays are excluded;
	''' every other type code, including ones not named here, counts as scalable.
	''' </summary>
	Friend ReadOnly Property IsScalable() As Boolean
		Get
			Select Case mTipoDati
				Case ProtocolDataType.TypeBoolean, ProtocolDataType.BitString,
				 ProtocolDataType.VisibleString, ProtocolDataType.TypeDateTime, ProtocolDataType.ArrayUnsigned16
					Return False
				Case Else
					Return True
			End Select
		End Get
	End Property

	''' <summary>
	''' Setting an element links it back to this variable, so assigning Nothing would fail on that
	''' back-link; New always supplies an empty element.
	''' </summary>
	Private mElement As ObjectListElement
	Public Property Element() As ObjectListElement
		Get
			Return mElement
		End Get
		Set(ByVal value As ObjectListElement)
			mElement = value
			mElement.Variabile = Me
		End Set
	End Property

	''' <summary>
	''' Not serialized; the setter goes through setValue, so reading back may give a different type
	''' or number than was assigned.
	''' </summary>
	<Xml.Serialization.XmlIgnore()>
	Public Property Value() As Object Implements IVariable.Value
		Get
			Return mValue
		End Get
		Set(ByVal value As Object)
			setValue(value)

		End Set
	End Property

	''' <summary>
	''' Display text chosen by mTipoDati: raw bytes as comma-separated values, arrays through
	''' Misc.ArrayToString, dates with the project's date-time formats. Apart from the default
	''' branch, each case calls mValue.GetType and so expects mValue to be set.
	''' </summary>
	Public ReadOnly Property ValoreToString() As String
		Get
			Select Case mTipoDati
				Case ProtocolDataType.OctetString
					If mValue.GetType Is GetType(Byte()) Then
						Return Misc.ByteArrayToStrComma(TryCast(mValue, Byte()))
					ElseIf mValue.GetType Is GetType(List(Of Byte)) Then
						Dim list As List(Of Byte) = CType(mValue, List(Of Byte))
						Return Misc.ByteArrayToStrComma(list.ToArray)
					Else
						Return mValue.ToString
					End If
				Case ProtocolDataType.ArrayFloat32, ProtocolDataType.ArrayFloat64, ProtocolDataType.ArrayInteger16,
					 ProtocolDataType.ArrayInteger32, ProtocolDataType.ArrayInteger64, ProtocolDataType.ArrayInteger8,
					 ProtocolDataType.ArrayUnsigned16, ProtocolDataType.ArrayUnsigned32, ProtocolDataType.ArrayUnsigned64,
					 ProtocolDataType.ArrayUnsigned8
					Return Misc.ArrayToString(mValue)
				Case ProtocolDataType.BitString
					If mValue.GetType Is GetType(Boolean()) Then
						Dim list As Boolean() = CType(mValue, Boolean())
						' Bit strings print as 0/1 separated by semicolons; CInt(True) is -1 in
						' VB, hence Math.Abs, so {True, False, True} gives "[1;0;1]" once the
						' trailing semicolon is cut.
						Dim t As String = "["
						If list.Length = 0 Then
							Return "[]"
						Else
							For I As Integer = 0 To list.Length - 1
								t &= Math.Abs(CInt(list(I))).ToString & ";"
							Next
							t = t.Substring(0, t.Length - 1) & "]"
							Return t
						End If
					Else
						Return mValue.ToString
					End If
				Case ProtocolDataType.TypeDateTime '25
					If mValue.GetType Is GetType(Date) Then
						Dim d As Date = DirectCast(mValue, Date)
						Dim df = CType(LandadorApplication.Progetto.OpzioniProgetto.DateTimeFormat.DateTimeMs, String)
						Return d.ToString(df)
					ElseIf mValue.GetType Is GetType(Byte()) Then
						Return Misc.ByteArrayToStrComma(TryCast(mValue, Byte()))
					Else
						Return mValue.ToString
					End If
				Case ProtocolDataType.TypeDate '26
					If mValue.GetType Is GetType(Date) Then
						Dim d As Date = DirectCast(mValue, Date)
						Dim df = CType(LandadorApplication.Progetto.OpzioniProgetto.DateTimeFormat.Date, String)
						Return d.ToString(df)
					ElseIf mValue.GetType Is GetType(Byte()) Then
						Return Misc.ByteArrayToStrComma(TryCast(mValue, Byte()))
					Else
						Return mValue.ToString
					End If
				Case ProtocolDataType.TypeTime '27
					If mValue.GetType Is GetType(Date) Then
						Dim d As Date = DirectCast(mValue, Date)
						Dim df = CType(LandadorApplication.Progetto.OpzioniProgetto.DateTimeFormat.TimeMs, String)
						Return d.ToString(df)
					ElseIf mValue.GetType Is GetType(Byte()) Then
						Return Misc.ByteArrayToStrComma(TryCast(mValue, Byte()))
					Else
						Return mValue.ToString
					End If
				Case Else
					If mValue Is Nothing Then
						Return String.Empty
					ElseIf IsArray(mValue) Then
						' Arrays of types not listed above defer to the Cosem element's own string
						' form rather than mValue.
						Return mElement.ValueString
					Else
						Return mValue.ToString
					End If
			End Select
		End Get
	End Property

	''' <summary>
	''' A description starting with '=' holds a formula: the text after '=' up to the first ';' is
	''' returned trimmed, e.g. "=@(4,1)*2;kW" gives "@(4,1)*2". Without a ';' the remainder is
	''' returned untrimmed, and without '=' the result is empty.
	''' </summary>
	Private Function getExpression() As String
		' " (5.6.3;13.9.1)@(4;1,1)/@(4;2,2) "
		If mDescription.StartsWith("=") Then
			Dim idx As Integer = mDescription.IndexOf(";"c)
			If idx = -1 Then
				Return mDescription.Substring(1)
			Else
				Return mDescription.Substring(1, idx - 1).Trim
			End If
		Else
			Return String.Empty
		End If
	End Function

	''' <summary>
	''' Collects the text between each "@(" and the following ")": for "@(4,1)/@(2,0)" it returns
	''' {"4,1", "2,0"}. Each "@" is expected to be followed by "(" and a later ")", since pos + 2
	''' skips both characters.
	''' </summary>
	Private Function getExpressionValues(ByVal expression As String) As List(Of String)
		Dim vals As New List(Of String)
		Dim pos As Integer = 0
		Do
			pos = expression.IndexOf("@"c, pos)
			If pos = -1 Then Exit Do

			Dim e As Integer = expression.IndexOf(")"c, pos)
			Dim iname As String = expression.Substring(pos + 2, e - pos - 2)
			vals.Add(iname)

			pos = e + 1
		Loop
		Return vals
	End Function

	''' <summary>
	''' Each part is a comma-separated path of indices into the nested Object() value: "4,1" reads
	''' val(4)(1) and "1,2,0" reads val(1)(2)(0); the leaf goes through CDbl. Any other number of
	''' indices throws, which setValue catches and logs.
	''' </summary>
	Private Function getPartValues(ByVal val As Object, ByVal parti As List(Of String)) As List(Of Double)
		' vals come @buffer(16,0)
		Dim vals As New List(Of Double)
		Dim arr As Object() = CType(val, Object())
		For J As Integer = 0 To parti.Count - 1
			Dim parts = parti(J).Split(","c)
			If parts.Length = 2 Then
				Dim r = CInt(parts(0))
				Dim arr1 As Object() = CType(arr(r), Object())
				Dim c = CInt(parts(1))
				Dim x As Double = CDbl(arr1(c))
				vals.Add(x)
			ElseIf parts.Length = 3 Then 'for structure composed by array we need this kind of expression
				Dim r = CInt(parts(0))
				Dim arr0 As Object() = CType(arr(r), Object())
				Dim c = CInt(parts(1))
				Dim arr1 As Object() = CType(arr0(c), Object())
				Dim m = CInt(parts(2))
				Dim x As Double = CDbl(arr1(m))
				vals.Add(x)
			Else
				Throw New Exception("Bad Expression!")
			End If
		Next
		Return vals
	End Function

	''' <summary>
	''' IEC devices: date, time and float-array types are parsed from text and stored without
	''' scaling, keeping the raw input when a parse fails. Cosem devices: the element's data type
	''' decides; enums, bit strings, structures and sequence arrays return early without scaling,
	''' octet strings may be decoded, and the rest is coerced to the configured type. Whatever falls
	''' through, including a variable with no parent, goes through Scaling.
	''' </summary>
	Private Sub setValue(ByVal s As Object)
		Dim sval = s
		If mParent IsNot Nothing Then
			If mParent.IsProtocolIEC Then

				Select Case mTipoDati
					Case ProtocolDataType.TypeTime '27
						Dim t As Date
						If IEC62056_21.TryParseTime(s.ToString, mParent.TimeFormat, mParent.TimeFormatShort, t) Then
							mValue = t
						Else
							mValue = s
						End If
					Case ProtocolDataType.TypeDate '26
						Dim t As Date
						If IEC62056_21.TryParseDate(s.ToString, mParent.DateFormat, t) Then
							mValue = t
						Else
							mValue = s
						End If
					Case ProtocolDataType.TypeDateTime '25
						Dim t As Date
						If IEC62056_21.TryParseDateTime(s.ToString, mParent.DateTimeFormat, mParent.DateTimeFormatShort, t) Then
							mValue = t
						Else
							mValue = s
						End If
					Case ProtocolDataType.ArrayFloat32 '208
						Dim a() As Single = {}
						' mLength gives the expected element count for Float32 arrays; the Float64
						' parser is not given a length.
						If IEC62056_21.TryParseArrayFloat32(s.ToString, mLength, a) Then
							mValue = a
						Else
							mValue = s
						End If
					Case ProtocolDataType.ArrayFloat64 '209
						Dim a() As Double = {}
						If IEC62056_21.TryParseArrayFloat64(s.ToString, a) Then
							mValue = a
						Else
							mValue = s
						End If
					Case Else
						' Other IEC types skip parsing and go straight to scaling with the raw
						' value.
						GoTo tryScalingLable
				End Select
				Return

			Else

				' From here on the Cosem element's data type picks the branch; mTipoDati only
				' steers octet-string decoding and the final coercion.
				If mElement.DataType = Cosem.Data.DataType.TypeEnum Then
					mValue = CByte(sval)
					Return
				End If

				If mElement.DataType = Cosem.Data.DataType.BitString Then
					Dim listabool As List(Of Boolean) = CType(sval, List(Of Boolean))
					mValue = listabool.ToArray
					Return
				End If

				If mElement.DataType = Cosem.Data.DataType.SequenceStructure Then
					mValue = sval
					Return
				End If

				' A sequence array with a formula in the description becomes one number: each
				' @(path) is replaced by the addressed element in invariant culture, then the text
				' is evaluated. E.g. "@(0,1)/@(1,1)" over {{1,10},{2,4}} becomes "10/4" = 2.5.
				If mElement.DataType = Cosem.Data.DataType.SequenceArray Then
					Dim sExpression As String = Me.getExpression
					If sExpression.IsNotEmptyOrWhiteSpace Then
						Try
							Dim variabiliDaSostituire As List(Of String) = Me.getExpressionValues(sExpression)
							Dim valoriDaSostituire As List(Of Double) = Me.getPartValues(sval, variabiliDaSostituire)
							For I = 0 To variabiliDaSostituire.Count - 1
								sExpression = sExpression.Replace("@(" & variabiliDaSostituire.Item(I) & ")", valoriDaSostituire.Item(I).ToString(Globalization.CultureInfo.InvariantCulture))
							Next
							' mTipoDati is changed through the field rather than the property, so
							' valoreIniziale does not run and the evaluated Double is kept.
							mTipoDati = ProtocolDataType.TypeFloat32
							mValue = LandadorApplication.Evaluator.EvalDouble(sExpression)
						Catch ex As Exception
							LandadorApplication.Logger.WriteException(ex.ToString, True)
						End Try
					Else
						mValue = sval
					End If
					Return
				End If

				' Raw bytes under an octet-string element are decoded per mTipoDati when long
				' enough: at least 4 bytes for 32-bit integers, 12 for a date-time converted to
				' the device's local time. TypeDate and TypeTime also take the 12-byte date-time
				' form, else 5 or 4 bytes for a plain date or time. Shorter buffers or unlisted
				' types fall through to the coercion below.
				If mElement.DataType = Cosem.Data.DataType.OctetString AndAlso sval.GetType Is GetType(Byte()) Then
					Dim bList As New List(Of Byte)
					bList.AddRange(CType(sval, Byte()))
					Try
						Select Case mTipoDati
							Case ProtocolDataType.TypeUnsigned32
								If bList.Count >= 4 Then
									Dim temp As New TypeUnsigned32(bList)
									mValue = temp.Value
									Return
								End If
							Case ProtocolDataType.TypeInteger32
								If bList.Count >= 4 Then
									Dim temp As New TypeInteger32(bList)
									mValue = temp.Value
									Return
								End If
							Case ProtocolDataType.TypeDateTime '25
								If bList.Count >= 12 Then
									Dim temp As New TypeDateTime(bList)
									mValue = mParent.GetLocalTime(temp.Value)
									Return
								End If
							Case ProtocolDataType.TypeDate '26
								If bList.Count >= 12 Then
									Dim temp As New TypeDateTime(bList)
									mValue = mParent.GetLocalTime(temp.Value)
									Return
								ElseIf bList.Count >= 5 Then
									Dim temp As New TypeDate(bList)
									mValue = temp.Value
									Return
								End If
							Case ProtocolDataType.TypeTime '27
								If bList.Count >= 12 Then
									Dim temp As New TypeDateTime(bList)
									mValue = mParent.GetLocalTime(temp.Value)
									Return
								ElseIf bList.Count >= 4 Then
									Dim temp As New TypeTime(bList)
									mValue = temp.Value
									Return
								End If
							Case ProtocolDataType.VisibleString '10
								Dim tempVisibleString As New VisibleString() With {.Value = bList.ToArray}
								mValue = tempVisibleString.ValueString
								Return
						End Select
					Catch ex As Exception
						mParent.testoLog("Variable {0} error: {1}".FormatWith(mName, ex.Message))
						mValue = sval
						Return
					End Try
				End If

				' Coerces sval to the CLR type matching Datatype with VB conversions, e.g. a
				' Double 3.7 under TypeInteger16 becomes Short 4. A failed conversion is ignored
				' and the unconverted value is scaled as it is.
				Try
					Select Case Datatype
						Case ProtocolDataType.TypeBoolean
							If sval.GetType IsNot GetType(Boolean) Then
								sval = CBool(sval)
							End If
						Case ProtocolDataType.TypeInteger8
							If sval.GetType IsNot GetType(SByte) Then
								sval = CSByte(sval)
							End If
						Case ProtocolDataType.TypeUnsigned8
							If sval.GetType IsNot GetType(Byte) Then
								sval = CByte(sval)
							End If
						Case ProtocolDataType.TypeInteger16
							If sval.GetType IsNot GetType(Int16) Then
								sval = CShort(sval)
							End If
						Case ProtocolDataType.TypeUnsigned16
							If sval.GetType IsNot GetType(UInt16) Then
								sval = CUShort(sval)
							End If
						Case ProtocolDataType.TypeInteger32
							If sval.GetType IsNot GetType(Int32) Then
								sval = CInt(sval)
							End If
						Case ProtocolDataType.TypeUnsigned32
							If sval.GetType IsNot GetType(UInt32) Then
								sval = CUInt(sval)
							End If
						Case ProtocolDataType.TypeInteger64
							If sval.GetType IsNot GetType(Int64) Then
								sval = CLng(sval)
							End If
						Case ProtocolDataType.TypeUnsigned64
							If sval.GetType IsNot GetType(UInt64) Then
								sval = CULng(sval)
							End If
						Case ProtocolDataType.TypeFloat32
							If sval.GetType IsNot GetType(Single) Then
								sval = CSng(sval)
							End If
						Case ProtocolDataType.TypeFloat64
							If sval.GetType IsNot GetType(Double) Then
								sval = CDbl(sval)
							End If
						Case ProtocolDataType.BitString
						' These type codes are listed only so the value is left unconverted.
						Case CType(19, ProtocolDataType)
						Case CType(22, ProtocolDataType)
					End Select
				Catch ex As Exception

				End Try

			End If
		End If

' Target of the IEC fall-through; every path that reaches here stores the value through Scaling.
tryScalingLable:

		mValue = mScaling.GetScaledValue(sval)

		Return
	End Sub

#End Region

#Region "WRITEVALUE"
	''' <summary>
	''' True once WriteValue has accepted and converted a value; cleared by InScrittura's setter, a
	''' failed WriteValue or a status other than Connesso.
	''' </summary>
	<Xml.Serialization.XmlIgnore()>
	Public ReadOnly Property Scrivi() As Boolean
		Get
			Return mScrivi
		End Get
	End Property

	''' <summary>
	''' Starting or finishing a write always clears Scrivi; finishing (False) also drops the staged
	''' value, so ValueToWrite is Nothing afterwards.
	''' </summary>
	<Xml.Serialization.XmlIgnore()>
	Public Overridable Property InScrittura() As Boolean
		Get
			Return mInScrittura
		End Get
		Set(ByVal value As Boolean)
			mInScrittura = value
			mScrivi = False
			If value = False Then
				mValueToWrite = Nothing
			End If
		End Set
	End Property

	Public ReadOnly Property ValueToWrite As Object
		Get
			Return mValueToWrite
		End Get
	End Property

	''' <summary>
	''' Text form of the staged value for IEC devices. For date and time types, each 'x' in the
	''' device's format is replaced by 1 during daylight saving time and 0 otherwise, so a summer
	''' date under "yyMMddx" ends in 1; these types expect a DateTime, as WriteValue's CDate gives.
	''' </summary>
	Public ReadOnly Property ValueToWriteIec As String
		Get
			Dim DateFormat As String
			Select Case mTipoDati
				Case Landador.Driver.ProtocolDataType.TypeTime
					DateFormat = mParent.TimeFormat
				Case Landador.Driver.ProtocolDataType.TypeDate
					DateFormat = mParent.DateFormat
				Case Landador.Driver.ProtocolDataType.TypeDateTime
					DateFormat = mParent.DateTimeFormat
				Case Else
					Return mValueToWrite.ToString
			End Select
			Dim t = DirectCast(Me.mValueToWrite, DateTime)
			Dim ch = If(t.IsDaylightSavingTime, "1", "0")
			Return t.ToString(DateFormat).Replace("x", ch)
		End Get
	End Property

	''' <summary>
	''' Imposta come da scrivere
	''' </summary>
	''' <param name="value"></param>
	''' <remarks></remarks>
	Public Function WriteValue(ByRef value As Object) As Boolean Implements IVariable.WriteValue
		' Stages a write: unscales with GetRowValue, converts to TipoDati, checks the "_RSE" rule,
		' then, for non-IEC devices, wraps the value in the Cosem type of the element. Sets Scrivi
		' and returns True when no error was recorded; otherwise logs through the device and
		' returns False. A detached variable returns False at once.
		Dim error_msg As String = String.Empty
		Dim newV As Object = Nothing

		If mParent Is Nothing Then
			mScrivi = False
			Return False
		End If

		Try
			' An exception from unscaling only records its message, and the IEC conversion below
			' is skipped.
			newV = mScaling.GetRowValue(value)
		Catch ex As Exception
			error_msg = ex.Message
		End Try

		If error_msg.IsEmptyOrWhiteSpace Then
			Try
				' Types with no case here, such as arrays and octet or bit strings, fail with "Bad
				' Data Type". A value out of range, e.g. 300 for TypeUnsigned8, throws
				' OverflowException and is reported as the OPC range error.
				Select Case CType(TipoDati, ProtocolDataType)
					Case ProtocolDataType.TypeBoolean
						mValueToWrite = CBool(newV)
					Case ProtocolDataType.TypeInteger8
						mValueToWrite = CSByte(newV)
					Case ProtocolDataType.TypeUnsigned8
						mValueToWrite = CByte(newV)
					Case ProtocolDataType.TypeInteger16
						mValueToWrite = CShort(newV)
					Case ProtocolDataType.TypeUnsigned16
						mValueToWrite = CUShort(newV)
					Case ProtocolDataType.TypeDateTime, ProtocolDataType.TypeDate, ProtocolDataType.TypeTime
						mValueToWrite = CDate(newV)
					Case ProtocolDataType.TypeInteger32
						mValueToWrite = CInt(newV)
					Case ProtocolDataType.TypeUnsigned32
						mValueToWrite = CUInt(newV)
					Case ProtocolDataType.TypeFloat32
						mValueToWrite = CSng(newV)
					Case ProtocolDataType.TypeFloat64
						mValueToWrite = CDbl(newV)
					Case ProtocolDataType.VisibleString
						mValueToWrite = newV.ToString
					Case Else
						error_msg = "Bad Data Type"
				End Select
				' In simulation, the converted value is applied at once through Me.Value (plain
				' Value is the parameter), which scales it again. It is marked connected, and no
				' write is queued.
				If error_msg.IsEmptyOrWhiteSpace AndAlso mParent.Connessione.IsSimulation Then
					Me.Value = mValueToWrite
					Status = StatoEnum.Connesso
					Return True
				End If
			Catch ex As Exception
				error_msg = Risorse.OPCError.OPC_E_RANGE
			End Try
		End If


		'CONTROLLI STRINGA RSE
		If mIndirizzo = "_RSE" AndAlso error_msg.IsEmptyOrWhiteSpace Then
			Dim sVal = mValueToWrite.ToString.ToUpper
			If sVal.Length <> 6 Then
				error_msg = "Bad Write Value"
			Else
				For Each c In sVal
					If c <> "A"c AndAlso c <> "B"c Then
						error_msg = "Bad Write Value"
						Exit For
					End If
				Next
			End If
		End If

		' Cosem devices need a data object matching the element's type. Unsigned and float objects
		' are built from the unscaled newV, signed, boolean and enum ones from the converted
		' mValueToWrite. Under an octet-string element, dates and times travel as their encoded
		' bytes and text as VisibleString.
		If Not mParent.IsProtocolIEC Then
			Select Case mElement.DataType
				Case Cosem.Data.DataType.TypeBoolean
					mValueToWrite = New TypeBoolean(CBool(mValueToWrite))
				Case Cosem.Data.DataType.TypeInteger8
					mValueToWrite = New TypeInteger8(CSByte(mValueToWrite))
				Case Cosem.Data.DataType.TypeInteger16
					mValueToWrite = New TypeInteger16(CShort(mValueToWrite))
				Case Cosem.Data.DataType.TypeInteger32
					mValueToWrite = New TypeInteger32(CInt(mValueToWrite))
				Case Cosem.Data.DataType.TypeInteger64
					mValueToWrite = New TypeInteger64(CLng(mValueToWrite))
				Case Cosem.Data.DataType.TypeUnsigned8
					mValueToWrite = New TypeUnsigned8(CByte(newV))
				Case Cosem.Data.DataType.TypeUnsigned16
					mValueToWrite = New TypeUnsigned16(CUShort(newV))
				Case Cosem.Data.DataType.TypeUnsigned32
					mValueToWrite = New TypeUnsigned32(CUInt(newV))
				Case Cosem.Data.DataType.TypeUnsigned64
					mValueToWrite = New TypeUnsigned64(CULng(newV))
				Case Cosem.Data.DataType.TypeFloat32
					mValueToWrite = New TypeFloat32(CSng(newV))
				Case Cosem.Data.DataType.TypeFloat64
					mValueToWrite = New TypeFloat64(CDbl(newV))
				Case Cosem.Data.DataType.TypeDateTime
					mValueToWrite = New TypeDateTime(CDate(newV))
				Case Cosem.Data.DataType.TypeDate
					mValueToWrite = New TypeDate(CDate(newV))
				Case Cosem.Data.DataType.TypeTime
					mValueToWrite = New TypeTime(CDate(newV))
				Case Cosem.Data.DataType.TypeEnum
					mValueToWrite = New TypeUnsigned8(CByte(mValueToWrite))
				Case Cosem.Data.DataType.VisibleString
					mValueToWrite = New VisibleString() With {.ValueString = mValueToWrite.ToString}
				' A bit-string write is accepted only when the staged value is a Boolean array,
				' which stays as it is.
				Case Cosem.Data.DataType.BitString
					If TypeOf (mValueToWrite) Is Boolean() Then
						Dim temp As Boolean() = CType(mValueToWrite, Boolean())
						Dim tempList As New List(Of Boolean)
						tempList.AddRange(temp)
					Else
						error_msg = "Bad Write Value"
					End If
				Case Cosem.Data.DataType.OctetString
					Dim os As New OctetString
					Try
						Select Case mTipoDati
							Case ProtocolDataType.TypeDateTime
								Dim td As New TypeDateTime With {.Value = DirectCast(mValueToWrite, Date)}
								os.Value = td.Bytes.ToArray
								mValueToWrite = os
							Case ProtocolDataType.TypeDate
								Dim td As New TypeDate With {.Value = DirectCast(mValueToWrite, Date)}
								os.Value = td.Bytes.ToArray
								mValueToWrite = os
							Case ProtocolDataType.TypeTime
								Dim td As New TypeTime With {.Value = DirectCast(mValueToWrite, Date)}
								os.Value = td.Bytes.ToArray
								mValueToWrite = os
							Case ProtocolDataType.VisibleString
								Dim vs As New VisibleString() With {.ValueString = mValueToWrite.ToString}
								mValueToWrite = vs
						End Select
					Catch ex As Exception
						error_msg = "Bad Write Value"
					End Try

			End Select
		End If

		'FINE
		If error_msg.IsEmptyOrWhiteSpace Then
			mScrivi = True
			Return True
		Else
			mScrivi = False
			LandadorApplication.Logger.WriteError(mParent.testoLog(mName & " - Write Value(" & value.ToString() & "): " & error_msg), True)
			Return False
		End If

	End Function

	<Xml.Serialization.XmlIgnore()>
	Public Property Subscribed() As Boolean Implements IVariable.Subscribed
		Get
			Return mSottoscritta
		End Get
		Set(ByVal Value As Boolean)
			mSottoscritta = Value
		End Set
	End Property

	<Xml.Serialization.XmlIgnore()>
	Public Property Dynamic() As Boolean Implements IVariable.Dynamic
		Get
			Return mDynamic
		End Get
		Set(ByVal value As Boolean)
			mDynamic = value
		End Set
	End Property

	''' <summary>
	''' Setting the type code replaces the current value with that type's scaled default.
	''' </summary>
	Public Property TipoDati() As Integer
		Get
			Return mTipoDati
		End Get
		Set(ByVal value As Integer)
			mTipoDati = value
			valoreIniziale()
		End Set
	End Property

	''' <summary>
	''' Same storage as TipoDati seen as the enum; setting it also resets the value.
	''' </summary>
	Public Property Datatype() As Landador.Driver.ProtocolDataType
		Get
			Return CType(mTipoDati, ProtocolDataType)
		End Get
		Set(ByVal value As Landador.Driver.ProtocolDataType)
			mTipoDati = CInt(value)
			valoreIniziale()
		End Set
	End Property

	''' <summary>
	''' Element count for array defaults and Float32 array parsing; the setter clamps it to 1..255,
	''' so 0 becomes 1 and 300 becomes 255, then resets the value.
	''' </summary>
	Protected mLength As Integer = 1
	Public Property Length() As Integer
		Get
			Return mLength
		End Get
		Set(ByVal Value As Integer)
			If Value < 1 Then Value = 1
			If Value > 255 Then Value = 255
			mLength = Value
			valoreIniziale()
		End Set
	End Property

	''' <summary>
	''' Only array types show a length; scalars give an empty string.
	''' </summary>
	Public ReadOnly Property LengthToString() As String
		Get
			Select Case mTipoDati

				Case Landador.Driver.ProtocolDataType.ArrayFloat32,
					 Landador.Driver.ProtocolDataType.ArrayFloat64,
					 Landador.Driver.ProtocolDataType.ArrayInteger8,
					 Landador.Driver.ProtocolDataType.ArrayInteger16,
					 Landador.Driver.ProtocolDataType.ArrayInteger32,
					 Landador.Driver.ProtocolDataType.ArrayInteger64,
					 Landador.Driver.ProtocolDataType.ArrayUnsigned8,
					 Landador.Driver.ProtocolDataType.ArrayUnsigned16,
					 Landador.Driver.ProtocolDataType.ArrayUnsigned32,
					 Landador.Driver.ProtocolDataType.ArrayUnsigned64
					Return mLength.ToString
				Case Else
					Return String.Empty
			End Select
		End Get
	End Property

	''' <summary>
	''' Detached and IEC variables return the stored address; Cosem ones derive it from the
	''' element's logical name in OBIS notation, so the stored text is not shown there.
	''' </summary>
	Public Property Indirizzo() As String
		Get
			If mParent Is Nothing Then
				Return mIndirizzo
			ElseIf mParent.IsProtocolIEC Then
				Return mIndirizzo
			Else
				Return mElement.LogicalName.ObisNotation()
			End If
		End Get
		Set(ByVal value As String)
			mIndirizzo = value
		End Set
	End Property

	Public ReadOnly Property Dispositivo() As Dispositivo
		Get
			Return mParent
		End Get
	End Property

	''' <summary>
	''' Typed as Object but takes only a Dispositivo or Nothing; any other object throws. Not
	''' serialized, so a loaded or cloned variable starts detached.
	''' </summary>
	<Xml.Serialization.XmlIgnore()>
	Public Property Parent() As Object
		Get
			Return mParent
		End Get
		Set(ByVal Value As Object)
			If Value Is Nothing Then
				mParent = Nothing
			ElseIf TypeOf (Value) Is Dispositivo Then
				mParent = CType(Value, Dispositivo)
			Else
				Throw New Exception("Bad parent Object type")
			End If
		End Set
	End Property

	Public Property Attivo() As Boolean
		Get
			Return mAttivo
		End Get
		Set(ByVal Value As Boolean)
			mAttivo = Value
		End Set
	End Property

	Public Property HasTimestamp() As Boolean
		Get
			Return mHasTimestamp
		End Get
		Set(ByVal Value As Boolean)
			mHasTimestamp = Value
		End Set
	End Property

	Public Property SecondoValoreIec() As Boolean
		Get
			Return mSecondoValoreIec
		End Get
		Set(ByVal Value As Boolean)
			mSecondoValoreIec = Value
		End Set
	End Property

	Public Property Name() As String
		Get
			Return mName
		End Get
		Set(ByVal Value As String)
			mName = Value
		End Set
	End Property

	''' <summary>
	''' Uses the stored address with dots turned into underscores, e.g. "1.8.0" gives "1_8_0", not
	''' the OBIS form Indirizzo returns for Cosem devices.
	''' </summary>
	Public ReadOnly Property NameFromAddress() As String
		Get
			Return mIndirizzo.Replace(".", "_")
		End Get
	End Property

	Public Property Description() As String Implements IVariable.Description
		Get
			Return mDescription
		End Get
		Set(ByVal Value As String)
			mDescription = Value
		End Set
	End Property

	Friend Property Handle() As Integer
		Get
			Return mHandle
		End Get
		Set(ByVal Value As Integer)
			mHandle = Value
		End Set
	End Property

	''' <summary>
	''' The raw stored address, independent of the protocol.
	''' </summary>
	Public ReadOnly Property Key() As String
		Get
			Return mIndirizzo
		End Get
	End Property

	''' <summary>
	''' Whole seconds since the last read, e.g. 90.9 s gives 90. Past 10 hours it reports 3600, and
	''' a read time in the future is reset to Nothing, whose span is huge, so that case and a
	''' never-read variable also give 3600.
	''' </summary>
	Public ReadOnly Property SecTrascorsi() As Integer
		Get
			Dim span As TimeSpan = CType(System.DateTime.Now.Subtract(mLastReadTime), TimeSpan)
			If span.Ticks < 0 Then
				mLastReadTime = Nothing
				span = System.DateTime.Now.Subtract(mLastReadTime)
			End If
			If span.Ticks > TimeSpan.TicksPerHour * 10 Then
				Return 60 * 60
			Else
				Return CInt(span.Ticks \ TimeSpan.TicksPerSecond)
			End If
		End Get
	End Property

	Public ReadOnly Property LastReadTime() As Date
		Get
			Return mLastReadTime
		End Get
	End Property

	Public ReadOnly Property LastReadTimeToString As String
		Get
			' Nothing compares equal to DateTime.MinValue, the marker for a never-read or
			' disconnected variable.
			If mLastReadTime = Nothing Then
				Return "????????"
			Else
				Return mLastReadTime.ToString(LandadorApplication.Progetto.OpzioniProgetto.DateTimeFormat.DateTimeMs)
			End If
		End Get
	End Property

	''' <summary>
	''' Position in the parent device's Variabili list, -1 when detached.
	''' </summary>
	Public ReadOnly Property Index() As Integer
		Get
			Dim disp = Dispositivo
			If disp Is Nothing Then Return -1
			Return disp.Variabili.IndexOf(Me)
		End Get
	End Property

	''' <summary>
	''' On IEC devices only the "_RSE" address is writable; Cosem variables always report True. A
	''' parent device must be set, since Dispositivo is used without a check.
	''' </summary>
	Public ReadOnly Property IsWritable() As Boolean Implements IVariable.IsWritable
		Get
			If (Dispositivo.IsProtocolIEC) Then
				Return mIndirizzo = "_RSE"
			Else
				Return True
			End If
		End Get
	End Property

	''' <summary>
	''' Looks up the type code's description in the configuration table; an unknown code gives an
	''' empty string.
	''' </summary>
	Public ReadOnly Property TipoDatiToString() As String Implements IVariable.TipoDatiToString
		Get
			Dim r As Risorse.ConstDS.VarDataTypeRow = LandadorApplication.Config.VarDataType.FindByID(mTipoDati)
			If r Is Nothing Then
				Return String.Empty
			Else
				Return r.Desc
			End If
		End Get
	End Property
#End Region

#Region "SUB NEW"
	''' <summary>
	''' Scaling is created first because valoreIniziale and setValue use mScaling without checking
	''' it; the new element is linked back to this variable.
	''' </summary>
	Public Sub New()
		mScaling = New Scaling(Me)
		Element = New ObjectListElement
	End Sub
#End Region

#Region "FUNZIONI LOCALI"

	'Inizializzo il valore della variabile
	Private Sub valoreIniziale()
		' Builds a zero-like default of the CLR type matching mTipoDati, with arrays sized by
		' mLength (Length 3 under ArrayFloat32 gives three 0.0 Singles), and stores it through
		' Scaling without setValue's parsing. TypeDateTime starts at DateTime.MinValue; types with
		' no case, such as VisibleString, TypeDate and TypeTime, start as an empty string.
		Dim valoreIniziale As Object
		Select Case CType(mTipoDati, ProtocolDataType)
			Case ProtocolDataType.TypeBoolean
				valoreIniziale = False
			Case ProtocolDataType.TypeInteger8
				valoreIniziale = CSByte(0)
			Case ProtocolDataType.TypeInteger16
				valoreIniziale = CShort(0)
			Case ProtocolDataType.TypeInteger32
				valoreIniziale = CInt(0)
			Case ProtocolDataType.TypeInteger64
				valoreIniziale = CLng(0)
			Case ProtocolDataType.TypeUnsigned8
				valoreIniziale = CByte(0)
			Case ProtocolDataType.TypeUnsigned16
				valoreIniziale = Convert.ToUInt16(0)
			Case ProtocolDataType.TypeUnsigned32
				valoreIniziale = CUInt(0)
			Case ProtocolDataType.TypeUnsigned64
				valoreIniziale = CULng(0)
			Case ProtocolDataType.TypeFloat32
				valoreIniziale = CSng(0)
			Case ProtocolDataType.TypeFloat64
				valoreIniziale = CDbl(0)
			Case ProtocolDataType.TypeDateTime
				valoreIniziale = CDate(Nothing)
			Case ProtocolDataType.OctetString
				valoreIniziale = {CByte(0)}
			Case ProtocolDataType.BitString
				valoreIniziale = {CBool(False)}
			Case ProtocolDataType.ArrayUnsigned8
				valoreIniziale = New Byte(mLength - 1) {}
			Case ProtocolDataType.ArrayUnsigned16
				valoreIniziale = New UInt16(mLength - 1) {}
			Case ProtocolDataType.ArrayUnsigned32
				valoreIniziale = New UInt32(mLength - 1) {}
			Case ProtocolDataType.ArrayUnsigned64
				valoreIniziale = New UInt64(mLength - 1) {}
			Case ProtocolDataType.ArrayInteger8
				valoreIniziale = New SByte(mLength - 1) {}
			Case ProtocolDataType.ArrayInteger16
				valoreIniziale = New Short(mLength - 1) {}
			Case ProtocolDataType.ArrayInteger32
				valoreIniziale = New Integer(mLength - 1) {}
			Case ProtocolDataType.ArrayInteger64
				valoreIniziale = New Long(mLength - 1) {}
			Case ProtocolDataType.ArrayFloat32
				valoreIniziale = New Single(mLength - 1) {}
			Case ProtocolDataType.ArrayFloat64
				valoreIniziale = New Double(mLength - 1) {}
			Case Else
				valoreIniziale = String.Empty
		End Select
		mValue = mScaling.GetScaledValue(valoreIniziale)

	End Sub

	''' <summary>
	''' Overloads rather than overrides Object.ToString, so it applies only when called through a
	''' Variabile reference. It builds connection.device.name and leaves out the parts that are
	''' missing.
	''' </summary>
	Public Overloads Function ToString() As String
		Dim r = mName
		If Dispositivo IsNot Nothing Then
			r = Dispositivo.Name & "." & r
			If Dispositivo.Connessione IsNot Nothing Then
				r = Dispositivo.Connessione.Name & "." & r
			End If
		End If
		Return r
	End Function

#End Region

End Class

End Namespace
