' Parses one DLMS data-set line of the form address(value)(value)... and describes it through the
' application's OBIS table. The constructor hands the text before the first parenthesis to the
' Address setter. That setter splits the address into parts A to F and picks the data type from
' the table, and Description repeats the same two-step lookup. Values go into lists kept index by
' index, which GetValue reads back as typed objects.
Imports Landador.Risorse
Imports Landador.Extensions

Namespace Driver
	Public Class DlmsDataSet
		''' <summary>
		''' Part separator; it is also trimmed off lookup codes whose last part is empty.
		''' </summary>
		Private Const POINT As Char = "."c

		Private ReadOnly mStringa As String
		Private ReadOnly mValoriPx As New List(Of String)
		''' <summary>
		''' StringValues, Units and DataTypes gain one entry per value at the same index, except in
		''' the "P." branch, which adds no unit.
		''' </summary>
		Private ReadOnly mStringValues As New List(Of String)
		Private ReadOnly mUnits As New List(Of String)
		Private ReadOnly mDataTypes As New List(Of ProtocolDataType)
		Private mAddress As String = String.Empty
		Private mDataType As ProtocolDataType = ProtocolDataType.VisibleString

		Public Property Address() As String
			Get
				Return mAddress
			End Get
			Set(ByVal value As String)
				mAddress = value
				' Parts are re-split first because the lookup codes below are built from C, D and
				' E.
				getSubParts()

				'cerco il parent
				mDataType = ProtocolDataType.VisibleString

				Dim obis_row As ConstDS.OBISRow
				' Exact code first, e.g. "1.8.0", then "1.8"; TrimEnd turns "1.8." into "1.8" when
				' E is empty.
				Dim str As String = ($"{mC}.{mD}.{[mE]}").TrimEnd(POINT)
				obis_row = modMain.LandadorApplication.Config.Obis.FindByCode(str)
				If obis_row Is Nothing Then
					str = $"{mC}.{mD}"
					obis_row = modMain.LandadorApplication.Config.Obis.FindByCode(str)
				End If

				If Not obis_row Is Nothing Then
					mDataType = obis_row.IDTipoDati
				End If
			End Set
		End Property

		''' <summary>
		''' Replaces the address text only; parts, DataType and Description stay as the last Address
		''' assignment left them.
		''' </summary>
		Public Sub ChangeAddress(address As String)
			mAddress = address
		End Sub

		Public ReadOnly Property DataType() As ProtocolDataType
			Get
				Return mDataType
			End Get
		End Property

		Public ReadOnly Property Description() As String
			Get
				Dim obis_row As ConstDS.OBISRow
				Dim str As String = ($"{mC}.{mD}.{[mE]}").TrimEnd(POINT)
				obis_row = modMain.LandadorApplication.Config.Obis.FindByCode(str)
				If Not obis_row Is Nothing Then
					Return obis_row.Description
				End If

				str = $"{mC}.{mD}"
				obis_row = modMain.LandadorApplication.Config.Obis.FindByCode(str)
				If Not obis_row Is Nothing Then
					' A C.D row is a template: "1.8.0" fills it with "Total" and "1.8.2" with
					' "Tariff 2"; with no row at all the result is empty.
					If [mE] = "0" Then
						Return obis_row.Description.FormatWith("Total")
					Else
						Return obis_row.Description.FormatWith("Tariff " + [mE])
					End If
				End If

				Return String.Empty
			End Get
		End Property

		Public Function GetValue(index As Integer) As Object
			' An out-of-range index reads value 0. Parsing follows the stored type; a failed parse
			' or an unlisted type returns the raw string.
			If index < 0 OrElse index >= mStringValues.Count Then index = 0
			Dim dt = mDataTypes(index)

			Select Case dt

				Case ProtocolDataType.TypeUnsigned16
					Dim i16 As UInt16
					If UInt16.TryParse(mStringValues(index), i16) Then Return i16
				Case ProtocolDataType.TypeInteger16
					Dim i16 As Int16
					If Int16.TryParse(mStringValues(index), i16) Then Return i16
				Case ProtocolDataType.TypeUnsigned32
					Dim i32 As UInt32
					If UInt32.TryParse(mStringValues(index), i32) Then Return i32
				Case ProtocolDataType.TypeInteger32
					Dim i32 As Int32
					If Int32.TryParse(mStringValues(index), i32) Then Return i32
				Case ProtocolDataType.TypeFloat32
					Dim r32 As Single
					If Single.TryParse(mStringValues(index), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, r32) Then Return r32
			End Select

			Return mStringValues(index)
		End Function

		Public ReadOnly Property Stringa() As String
			Get
				Return mStringa
			End Get
		End Property

		Public ReadOnly Property ValoriPx() As List(Of String)
			Get
				Return mValoriPx
			End Get
		End Property

		Public ReadOnly Property Units() As List(Of String)
			Get
				Return mUnits
			End Get
		End Property

		Public ReadOnly Property StringValues() As List(Of String)
			Get
				Return mStringValues
			End Get
		End Property

		Public ReadOnly Property DataTypes() As List(Of ProtocolDataType)
			Get
				Return mDataTypes
			End Get
		End Property

		Public ReadOnly Property A() As String
			Get
				Return mA
			End Get
		End Property
		Private mA As String = String.Empty

		Public ReadOnly Property B() As String
			Get
				Return mB
			End Get
		End Property
		Private mB As String = String.Empty

		Public ReadOnly Property C() As String
			Get
				Return mC
			End Get
		End Property
		Private mC As String = String.Empty

		Public ReadOnly Property D() As String
			Get
				Return mD
			End Get
		End Property
		Private mD As String = String.Empty

		Public ReadOnly Property E() As String
			Get
				Return [mE]
			End Get
		End Property
		Private [mE] As String = String.Empty

		Public ReadOnly Property F() As String
			Get
				Return mF
			End Get
		End Property
		Private mF As String = String.Empty

		Private Sub getSubParts()
			Dim str As String = mAddress
			mA = String.Empty : mB = String.Empty : mC = String.Empty
			mD = String.Empty : [mE] = String.Empty : mF = String.Empty


			' Example "1-0:1.8.0*255": the prefix "1-0" gives A="1" and B="0"; a prefix without a
			' dash goes whole to B.
			Dim i As Integer = str.IndexOf(":"c)
			If i >= 0 Then
				Dim arr = str.Substring(0, i).Split({"-"c})
				If arr.Length > 1 Then
					mA = arr(0)
					mB = arr(1)
				Else
					mB = arr(0)
				End If
				str = str.Substring(i + 1)
			End If

			' The rest, "1.8.0*255", gives C="1", D="8", E="0" and F="255"; missing parts stay
			' empty and extra ones are ignored.
			Dim temp = str.Split(New Char() {POINT, "*"c, "&"c})

			If temp.Length > 0 Then mC = temp(0)
			If temp.Length > 1 Then mD = temp(1)
			If temp.Length > 2 Then [mE] = temp(2)
			If temp.Length > 3 Then mF = temp(3)

		End Sub


		Public Sub New()
		End Sub


		Public Sub New(ByVal str As String)
			mStringa = str
			Dim i = str.IndexOf("("c)

			If i = -1 Then
				Address = str
				Return
			End If

			Address = str.Substring(0, i)

			' Example "P.01(a)(b)": the remainder "(a)(b)" loses its outer parentheses and splits
			' into ValoriPx "a" and "b"; only "a" becomes a value.
			If mAddress.IsEmptyOrWhiteSpace OrElse mAddress.StartsWith("P.") Then
				Dim parametro As String = str.RemoveLeft(mAddress.Length)
				If parametro.IsNotEmptyOrWhiteSpace Then
					If parametro.StartsWith("(") Then parametro = parametro.RemoveLeft(1)
					If parametro.EndsWith(")") Then parametro = parametro.RemoveRight(1)
					mValoriPx.AddRange(parametro.SplitEx(")(", False))
					mStringValues.Add(mValoriPx(0))
					mDataTypes.Add(ProtocolDataType.VisibleString)
				End If
			Else

				' Cuts up to the first parenthesis and, through RemoveRight(1), the closing one,
				' so "(12.5*kWh)(3)" leaves "12.5*kWh)(3" to split on ")(".
				str = str.Substring(i + 1).RemoveRight(1)

				Dim temp = str.SplitEx(")(", True)
				For i = 0 To temp.Length - 1
					Dim txt As String = temp(i)
					' A '*' separates value and unit, and a space is the fallback; "12.5*kWh"
					' gives "12.5" and "kWh", typed Float32 whatever the value text is.
					Dim j = txt.IndexOf("*"c)
					If j = -1 Then j = txt.IndexOf(" "c)
					If j = -1 Then
						mStringValues.Add(txt)
						mUnits.Add(String.Empty)
						Dim r32 As Single
						' Without a unit, Float32 needs both a successful parse and a dot: "3.5"
						' is Float32, while "3" stays VisibleString.
						If Single.TryParse(txt, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, r32) AndAlso temp(i).Contains(".") Then
							mDataTypes.Add(ProtocolDataType.TypeFloat32)
						Else
							mDataTypes.Add(ProtocolDataType.VisibleString)
						End If
					Else
						mStringValues.Add(txt.Substring(0, j))
						mUnits.Add(txt.Substring(j + 1, txt.Length - j - 1))
						mDataTypes.Add(ProtocolDataType.TypeFloat32)
					End If
				Next
			End If
		End Sub

		Public Shared Function GetDataSet(ByVal str As String) As DlmsDataSet
			' Empty brackets, or text whose parsing throws, give Nothing instead of an exception.
			If str = "()" Then Return Nothing
			Try
				Return New DlmsDataSet(str)
			Catch ex As Exception
			End Try
			Return Nothing
		End Function

		Public Overrides Function ToString() As String
			Return mStringa + " - " + Description
		End Function
	End Class
End Namespace
