Imports System.Xml.Serialization
Imports Landador.Extensions

Namespace Obis
	''' <summary>
	''' Riga della tabella dell'Obis.
	''' </summary>
	Public Class ObisRow
		''' <summary>
		''' Gruppo A
		''' </summary>
		Public Property A As GroupAcodes

		''' <summary>
		''' B is not serialized. ListOfB carries the same bytes as hex text. B returns the live
		''' list, so edits made through B show in ListOfB and the other way round.
		''' </summary>
		Private mB As New List(Of Byte)

		''' <summary>
		''' Gruppo B
		''' </summary>
		<XmlIgnore>
		Public ReadOnly Property B As List(Of Byte)
			Get
				Return mB
			End Get
		End Property
		''' <summary>
		''' Recupera o imposta ListOfB
		''' </summary>
		''' <value>
		''' ListOfB
		''' </value>
		''' <returns>
		'''		ListOfB
		''' </returns>
		Public Property ListOfB As String
			Get
				' An empty list gives String.Empty without calling BytesToHexString.
				Return If(mB.Count = 0, String.Empty, mB.ToArray.BytesToHexString("-"))
			End Get
			Set(ByVal value As String)
				' The setter clears the list first, so assigning replaces the bytes instead of
				' appending. An empty or whitespace string leaves the list empty.
				mB.Clear()
				If value.IsNotEmptyOrWhiteSpace Then
					mB.AddRange(value.HexStringToBytes)
				End If
			End Set
		End Property

		''' <summary>
		''' C, D, E and F follow the same scheme as B: a raw list that is not serialized, plus a
		''' hex-string property over the same list.
		''' </summary>
		Private mC As New List(Of Byte)

		''' <summary>
		''' Gruppo C
		''' </summary>
		<XmlIgnore>
		Public ReadOnly Property C As List(Of Byte)
			Get
				Return mC
			End Get
		End Property
		''' <summary>
		''' Recupera o imposta ListOfC
		''' </summary>
		''' <value>
		''' ListOfC
		''' </value>
		''' <returns>
		'''		ListOfC
		''' </returns>
		Public Property ListOfC As String
			Get
				Return If(mC.Count = 0, String.Empty, mC.ToArray.BytesToHexString("-"))
			End Get
			Set(ByVal value As String)
				mC.Clear()
				If value.IsNotEmptyOrWhiteSpace Then
					mC.AddRange(value.HexStringToBytes)
				End If
			End Set
		End Property

		Private mD As New List(Of Byte)

		''' <summary>
		''' Gruppo D
		''' </summary>
		<XmlIgnore>
		Public ReadOnly Property D As List(Of Byte)
			Get
				Return mD
			End Get
		End Property
		''' <summary>
		''' Recupera o imposta ListOfD
		''' </summary>
		''' <value>
		''' ListOfD
		''' </value>
		''' <returns>
		'''		ListOfD
		''' </returns>
		Public Property ListOfD As String
			Get
				Return If(mD.Count = 0, String.Empty, mD.ToArray.BytesToHexString("-"))
			End Get
			Set(ByVal value As String)
				mD.Clear()
				If value.IsNotEmptyOrWhiteSpace Then
					mD.AddRange(value.HexStringToBytes)
				End If
			End Set
		End Property

		Private [mE] As New List(Of Byte)

		''' <summary>
		''' Gruppo E
		''' </summary>
		<XmlIgnore>
		Public ReadOnly Property E As List(Of Byte)
			Get
				Return [mE]
			End Get
		End Property
		''' <summary>
		''' Recupera o imposta ListOfE
		''' </summary>
		''' <value>
		''' ListOfE
		''' </value>
		''' <returns>
		'''		ListOfE
		''' </returns>
		Public Property ListOfE As String
			Get
				Return If([mE].Count = 0, String.Empty, [mE].ToArray.BytesToHexString("-"))
			End Get
			Set(ByVal value As String)
				[mE].Clear()
				If value.IsNotEmptyOrWhiteSpace Then
					[mE].AddRange(value.HexStringToBytes)
				End If
			End Set
		End Property

		Private mF As New List(Of Byte)

		''' <summary>
		''' Gruppo F
		''' </summary>
		<XmlIgnore>
		Public ReadOnly Property F As List(Of Byte)
			Get
				Return mF
			End Get
		End Property
		''' <summary>
		''' Recupera o imposta ListOfF
		''' </summary>
		''' <value>
		''' ListOfF
		''' </value>
		''' <returns>
		'''		ListOfF
		''' </returns>
		Public Property ListOfF As String
			Get
				Return If(mF.Count = 0, String.Empty, mF.ToArray.BytesToHexString("-"))
			End Get
			Set(ByVal value As String)
				mF.Clear()
				If value.IsNotEmptyOrWhiteSpace Then
					mF.AddRange(value.HexStringToBytes)
				End If
			End Set
		End Property

		''' <summary>
		''' Nome dell'oggetto
		''' </summary>
		Public Property ObjectNameB As String = String.Empty
		''' <summary>
		''' Nome dell'oggetto
		''' </summary>
		Public Property ObjectNameC As String = String.Empty
		''' <summary>
		''' Nome dell'oggetto
		''' </summary>
		Public Property ObjectNameD As String = String.Empty
		''' <summary>
		''' Nome dell'oggetto
		''' </summary>
		Public Property ObjectNameE As String = String.Empty
		''' <summary>
		''' Nome dell'oggetto
		''' </summary>
		Public Property ObjectNameF As String = String.Empty

		''' <summary>
		''' ClassID
		''' </summary>
		Public Property ClassID As Short

		''' <summary>
		''' Restituisce una stringa rappresentativa dell'oggetto.
		''' </summary>
		''' <returns>Una stringa rappresentativa dell'oggetto.</returns>
		Public Overrides Function ToString() As String
			' Joins the names that are not empty with "; ". For example, B "X" and D "Y" give "X;
			' Y". When every name is empty the result is String.Empty.
			Dim str = String.Empty
			If Not String.IsNullOrEmpty(ObjectNameB) Then
				str &= ObjectNameB & "; "
			End If
			If Not String.IsNullOrEmpty(ObjectNameC) Then
				str &= ObjectNameC & "; "
			End If
			If Not String.IsNullOrEmpty(ObjectNameD) Then
				str &= ObjectNameD & "; "
			End If
			If Not String.IsNullOrEmpty(ObjectNameE) Then
				str &= ObjectNameE & "; "
			End If
			If Not String.IsNullOrEmpty(ObjectNameF) Then
				str &= ObjectNameF & "; "
			End If

			If Not String.IsNullOrEmpty(str) Then
				' Drops the trailing "; ". This runs only when at least one name was appended, so
				' the string is at least two characters long.
				str = str.Substring(0, str.Length - 2)
			End If
			Return str
		End Function

	End Class
End Namespace
