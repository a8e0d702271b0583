' Orders ObjectListElement items by one chosen field, ascending or descending. OrdinaPer and
' Ascendente set state that Compare reads on every call, so set them before sorting. Default is a
' single shared instance, so every user of it sees the same settings.
Namespace Driver.CosemIC

  Friend Class ElementComparer
    Implements IComparer(Of ObjectListElement)

    Public Enum TipoComparazione
      LogicalName = 1
      BaseName = 2
      Description = 3
      ClassID = 4
      DataType = 5
      Unit = 6
    End Enum

    Private mAscendente As Boolean = True
    Private mTipoOrdinamento As TipoComparazione = TipoComparazione.LogicalName

    Public Shared ReadOnly [Default] As ElementComparer = New ElementComparer

    ''' <summary>
    ''' Picking the key already in use flips the direction, while a new key keeps the current
    ''' direction. So a fresh comparer given LogicalName once becomes descending.
    ''' </summary>
    Sub OrdinaPer(ByVal tipoOrd As TipoComparazione)

      If mTipoOrdinamento = tipoOrd Then
        mAscendente = Not mAscendente
      Else
        mTipoOrdinamento = tipoOrd
      End If

    End Sub

    Public Property Ascendente() As Boolean
      Get
        Return mAscendente
      End Get
      Set(ByVal value As Boolean)
        mAscendente = value
      End Set
    End Property

    Public Function Compare(ByVal first As ObjectListElement, ByVal second As ObjectListElement) As Integer Implements IComparer(Of ObjectListElement).Compare
      Dim dif As Integer
      Dim RawDifference As Integer

      Select Case mTipoOrdinamento
        Case TipoComparazione.LogicalName : RawDifference = first.LogicalName.ToString.CompareTo(second.LogicalName.ToString)
        Case TipoComparazione.BaseName : RawDifference = first.BaseName.CompareTo(second.BaseName)
        Case TipoComparazione.Description : RawDifference = first.Description.CompareTo(second.Description)
        ' Class IDs compare by the text that ClassIDToString returns.
        Case TipoComparazione.ClassID : RawDifference = first.ClassIDToString.CompareTo(second.ClassIDToString)
        Case TipoComparazione.DataType : RawDifference = first.DataType.CompareTo(second.DataType)
        Case TipoComparazione.Unit : RawDifference = first.Unit.CompareTo(second.Unit)
      End Select

      If mAscendente Then
        dif = RawDifference
      Else
        ' This equals negating the raw result: a raw 1 becomes 1 - 2 = -1, which reverses the
        ' order.
        dif = RawDifference - 2 * RawDifference
      End If

      Return dif
    End Function

  End Class

End Namespace
