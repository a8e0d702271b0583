' Orders ProfGeneric profiles by one chosen attribute, ascending or descending. OrdinaPer and
' Ascendente change state that Compare reads on every call, so they must be set before a sort.
' Default is one shared instance, so its settings affect everyone who uses it.
Imports Landador.Driver.CosemIC

Namespace Driver.CosemIC

  Friend Class ProfGenericComparer
    Implements IComparer(Of ProfGeneric)

    Public Enum TipoComparazione
      LogicalName = 1
      BaseName = 2
      CapturePeriod = 3
      SortMethod = 4
      EntriesInUse = 5
      ProfileEntries = 6
      Description = 7
    End Enum

    Private mAscendente As Boolean = True
    Private mTipoOrdinamento As TipoComparazione = TipoComparazione.LogicalName

    Public Shared ReadOnly [Default] As New ProfGenericComparer

    ''' <summary>
    ''' Choosing the current key flips the direction, while choosing another key keeps the
    ''' direction. So a fresh comparer given CapturePeriod still sorts ascending.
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

    Public Function Compare(ByVal first As ProfGeneric, ByVal second As ProfGeneric) As Integer Implements IComparer(Of ProfGeneric).Compare
      Dim dif As Integer
      Dim RawDifference As Integer

      Select Case mTipoOrdinamento
        ' Logical names compare by their string form; the keys below compare their values
        ' directly, with BaseName compared through its Value.
        Case TipoComparazione.LogicalName : RawDifference = first.LogicalName.ToString.CompareTo(second.LogicalName.ToString)
        Case TipoComparazione.BaseName : RawDifference = first.BaseName.Value.CompareTo(second.BaseName.Value)
        Case TipoComparazione.CapturePeriod : RawDifference = first.CapturePeriod.CompareTo(second.CapturePeriod)
        Case TipoComparazione.SortMethod : RawDifference = first.SortMethod.CompareTo(second.SortMethod)
        Case TipoComparazione.EntriesInUse : RawDifference = first.EntriesInUse.CompareTo(second.EntriesInUse)
        Case TipoComparazione.ProfileEntries : RawDifference = first.ProfileEntries.CompareTo(second.ProfileEntries)
        Case TipoComparazione.Description : RawDifference = first.Description.CompareTo(second.Description)
      End Select

      If mAscendente Then
        dif = RawDifference
      Else
        ' This equals negating the raw result: a raw -1 becomes -1 + 2 = 1, so larger items come
        ' first.
        dif = RawDifference - 2 * RawDifference
      End If

      Return dif
    End Function

  End Class

End Namespace
