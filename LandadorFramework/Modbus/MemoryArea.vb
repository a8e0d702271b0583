Imports System.Xml.Serialization

Namespace Modbus

	''' <summary>
	''' Area di memoria di uno slave: Size registri (o coil) da Start (indirizzo base 1). Tiene
	''' l'immagine letta e scritta dal master; nelle aree di coil ogni elemento vale 0 o 1.
	''' </summary>
	Public Class MemoryArea

		Private ReadOnly mVariables As VariableCollection
		Private ReadOnly mLock As New Object
		Private mImage As UShort() = New UShort() {}

		Public Sub New()
			mVariables = New VariableCollection(Me)
		End Sub

		Public Property Name As String = String.Empty
		''' <summary>True = registri (FC 3, 4, 6, 16); False = coil (FC 1, 2, 5, 15).</summary>
		Public Property IsRegisterArea As Boolean = True
		Public Property Start As UShort = 1
		Public Property Size As Integer = 100

		Public ReadOnly Property Variables As VariableCollection
			Get
				Return mVariables
			End Get
		End Property

		<XmlIgnore()>
		Public Property Slave As ModbusSlave

		Friend ReadOnly Property LastAddress As Integer
			Get
				Return Start + Size - 1
			End Get
		End Property

		Friend Function Contains(ByVal addressBase1 As Integer, ByVal count As Integer) As Boolean
			Return addressBase1 >= Start AndAlso addressBase1 + count - 1 <= LastAddress
		End Function

		''' <summary>Legge count elementi da addressBase1; chi chiama verifica i limiti.</summary>
		Friend Function Read(ByVal addressBase1 As Integer, ByVal count As Integer) As UShort()
			Dim r(count - 1) As UShort
			SyncLock mLock
				Dim img = image()
				Array.Copy(img, addressBase1 - Start, r, 0, count)
			End SyncLock
			Return r
		End Function

		''' <summary>Scrive da addressBase1; gli elementi fuori dall'area sono ignorati.</summary>
		Friend Sub Write(ByVal addressBase1 As Integer, ByVal values As UShort())
			SyncLock mLock
				Dim img = image()
				For i As Integer = 0 To values.Length - 1
					Dim k As Integer = addressBase1 - Start + i
					If k >= 0 AndAlso k < img.Length Then img(k) = values(i)
				Next
			End SyncLock
		End Sub

		''' <summary>Imposta o azzera un bit di un registro.</summary>
		Friend Sub WriteBit(ByVal addressBase1 As Integer, ByVal bit As Integer, ByVal value As Boolean)
			SyncLock mLock
				Dim img = image()
				Dim k As Integer = addressBase1 - Start
				If k < 0 OrElse k >= img.Length Then Return
				Dim m As Integer = 1 << bit
				img(k) = CUShort(If(value, img(k) Or m, img(k) And Not m And &HFFFF))
			End SyncLock
		End Sub

		''' <summary>L'immagine segue Size (chiamare dentro mLock).</summary>
		Private Function image() As UShort()
			Dim n As Integer = Math.Max(Size, 0)
			If mImage.Length <> n Then Array.Resize(mImage, n)
			Return mImage
		End Function

	End Class

	''' <summary>
	''' Aree di memoria di uno slave, cercate per nome.
	''' </summary>
	Public Class MemoryAreaCollection
		Implements IEnumerable(Of MemoryArea)

		Private ReadOnly mList As New List(Of MemoryArea)
		Private ReadOnly mSlave As ModbusSlave

		Friend Sub New(ByVal slave As ModbusSlave)
			mSlave = slave
		End Sub

		''' <summary>Nothing se non c'è un'area con quel nome.</summary>
		Default Public ReadOnly Property Item(ByVal name As String) As MemoryArea
			Get
				For Each a In mList
					If a.Name = name Then Return a
				Next
				Return Nothing
			End Get
		End Property

		Public ReadOnly Property Count As Integer
			Get
				Return mList.Count
			End Get
		End Property

		Public Sub Add(ByVal area As MemoryArea)
			area.Slave = mSlave
			mList.Add(area)
		End Sub

		Public Function Remove(ByVal area As MemoryArea) As Boolean
			If Not mList.Remove(area) Then Return False
			area.Slave = Nothing
			Return True
		End Function

		Public Function GetEnumerator() As IEnumerator(Of MemoryArea) Implements IEnumerable(Of MemoryArea).GetEnumerator
			Return mList.GetEnumerator()
		End Function

		Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
			Return mList.GetEnumerator()
		End Function
	End Class

End Namespace
