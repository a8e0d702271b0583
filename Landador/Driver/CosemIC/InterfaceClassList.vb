Imports Landador.Driver.Cosem

Namespace Driver.CosemIC

  ''' <summary>
  ''' Classe che incapsula una List(Of BaseIC)
  ''' </summary>
  ''' <remarks></remarks>
  Public Class InterfaceClassList
    Inherits List(Of BaseIC)

    ''' <summary>
    ''' Overload per verifica esistenza di un'istanza.
    ''' </summary>
    ''' <param name="ln"></param>
    Public Overloads Function Contains(ByVal ln As OctetString) As Boolean
      ' Linear scan by logical name using the OctetString = operator.
      For Each ic As BaseIC In Me
        If ic.LogicalName = ln Then Return True
      Next
      Return False
    End Function

    ''' <summary>
    ''' Indicizzatore per Logical Name
    ''' </summary>
    ''' <param name="ln"></param>
    Default Public ReadOnly Property Item(ByVal ln As OctetString) As BaseIC
      Get
        ' Returns the first match when several elements share a logical name, and Nothing when
        ' none does.
        For Each ic As BaseIC In Me
          If ic.LogicalName = ln Then
            Return ic
          End If
        Next
        Return Nothing
      End Get
    End Property
  End Class
End Namespace
