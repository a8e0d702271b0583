' Holds a fixed logical name and base name, both set in the constructor, and a list of
' AssignmentElement items as its only data attribute. Reads cover attribute 2 alone, either by
' short name or by logical name.
Imports Landador.Driver.Cosem

Namespace Driver.CosemIC
  Public Class SapAssignment
    Inherits BaseIC

#Region " Enumeratori "

    Public Enum AttributeIDs As SByte
      All = 0
      LogicalName = 1
      Value = 2
    End Enum

#End Region

#Region " Metodi "

    Public Sub New()
      MyBase.new()
      LogicalName.ValueString = "0000290000FF"
      ' With this base name, SN_SapAssignmentList is &HFC00 + 8 = &HFC08.
      BaseName.Value = &HFC00
      mClassID = ClassID.SapAssignment
    End Sub

#End Region

#Region " Attributes "

    ''' <summary>
    ''' The property returns this same list, so callers fill it in place.
    ''' </summary>
    Protected mSapAssignmentList As New List(Of AssignmentElement)

    Public ReadOnly Property SapAssignmentList() As List(Of AssignmentElement)
      Get
        Return mSapAssignmentList
      End Get
    End Property
#End Region

#Region " Standard Object names "

    Public ReadOnly Property SN_SapAssignmentList() As ObjectName
      Get
        Return New ObjectName() With {.Value = BaseName.Value + 8 * (2 - 1)}
      End Get
    End Property
#End Region

    Friend Overrides ReadOnly Property ListOfVAS() As List(Of VariableAccessSpecification)
      Get
        ' The short name is set through Value instead of through the constructor argument.
        Return New List(Of VariableAccessSpecification) From _
        {
           New VariableAccessSpecification() With {.Value = SN_SapAssignmentList}
        }
      End Get
    End Property


    Friend Overrides ReadOnly Property ListOfAD() As List(Of AttributeDescriptor)
      Get
        Return New List(Of AttributeDescriptor) From _
        {
           New AttributeDescriptor(Me.LogicalName, Me.ClassID, 2)
        }
      End Get
    End Property


  End Class

End Namespace
