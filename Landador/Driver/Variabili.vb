Namespace Driver
	''' <summary>
	''' Variables of one device. Every way in (Add, Insert, indexer, XML loading) makes the device
	''' the variable's Parent.
	''' </summary>
	Public Class Variabili : Inherits System.Collections.ObjectModel.Collection(Of Variabile)
		Private ReadOnly mDispositivo As Dispositivo

		Sub New(ByVal disp As Dispositivo)
			mDispositivo = disp
		End Sub

		Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As Variabile)
			MyBase.InsertItem(index, item)
			item.Parent = mDispositivo
		End Sub

		Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As Variabile)
			MyBase.SetItem(index, item)
			item.Parent = mDispositivo
		End Sub
	End Class
End Namespace
