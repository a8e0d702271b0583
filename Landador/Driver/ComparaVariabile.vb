' Sorts Variabile objects by one selectable property, ascending or descending, for use with
' generic sorting. OrdinaPer sets the property and the direction, and Compare reads both fields on
' every call, so changing them between sorts changes later results. The shared Default instance
' keeps a single ordering state for every caller that uses it.
Imports System.ComponentModel

Namespace Driver
Friend Class ComparaVariabile : Implements System.Collections.Generic.IComparer(Of Variabile)

	''' <summary>
	''' Sort direction. After construction, only OrdinaPer changes it.
	''' </summary>
	Private mAscendente As Boolean = True
	Private mTipoOrdinamento As TipoComparazione = TipoComparazione.Name

	''' <summary>
	''' Shared by every caller, so an OrdinaPer call on this instance reorders all later sorts that
	''' use it.
	''' </summary>
	Public Shared ReadOnly [Default] As ComparaVariabile = New ComparaVariabile

	Public Enum TipoComparazione
		Name
		Tipo
		TipoDati
		Sottoscritta
		Attiva
		Indirizzo
		Key
		Description
		RefreshTime
		CurrentRefreshTime
		Bit
		Status
		LastReadTime
	End Enum

	Sub New()
	End Sub

	ReadOnly Property IsAscending() As Boolean
		Get
			Return mAscendente
		End Get
	End Property

	''' <summary>
	''' specifica le proprieta' su cui ordinare
	''' </summary>
	''' <param name="tipoOrd">la proprieta' su cui ordinare</param>
	Public Sub OrdinaPer(ByVal tipoOrd As TipoComparazione)
		' Key always resets to ascending. For any other property, picking the current one again
		' flips the direction, and picking a new one keeps the old direction. For example, Name
		' ascending, then Name gives descending, then Status gives Status descending.
		If tipoOrd = TipoComparazione.Key Then
			mAscendente = True
			mTipoOrdinamento = tipoOrd
		Else
			If mTipoOrdinamento = tipoOrd Then
				mAscendente = Not mAscendente
			Else
				mTipoOrdinamento = tipoOrd
			End If
		End If
	End Sub

	Public Function Compare(ByVal first As Variabile, ByVal second As Variabile) As Integer Implements System.Collections.Generic.IComparer(Of Variabile).Compare
		Dim ris, int As Integer

		'ordina seguendo l'ordin specificato per tipo proprieta'
		'calcola l'opposto se descrescente
		Select Case mTipoOrdinamento
			Case TipoComparazione.Key : int = first.Key.CompareTo(second.Key)
			Case TipoComparazione.Name : int = first.Name.CompareTo(second.Name)
			Case TipoComparazione.Description : int = first.Description.CompareTo(second.Description)
			Case TipoComparazione.TipoDati : int = first.TipoDati.CompareTo(second.TipoDati)
			Case TipoComparazione.Sottoscritta : int = first.Subscribed.CompareTo(second.Subscribed)
			Case TipoComparazione.Attiva : int = first.Attivo.CompareTo(second.Attivo)
			Case TipoComparazione.Indirizzo : int = first.Indirizzo.CompareTo(second.Indirizzo)
			Case TipoComparazione.Status : int = first.Status.CompareTo(second.Status)
			Case TipoComparazione.LastReadTime : int = first.LastReadTime.CompareTo(second.LastReadTime)
		End Select

		If mAscendente Then
			ris = int
		Else
			' This equals -int. For example, an int of 1 gives 1 - 2 = -1, which reverses the
			' order.
			ris = int - 2 * int
		End If

		Return ris
	End Function
End Class
End Namespace
