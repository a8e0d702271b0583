' Models the association object, whose object list is an ObjectListElement list. The constructor
' fixes the logical name, the base name 64000 and the class id. It exposes the read targets for
' both addressing styles: the short-name list is empty, while the logical-name list requests
' attribute 2. It also builds the method-1 descriptor used to reply to HLS authentication.
Imports Landador.Driver.Cosem
Imports Landador.Driver.CosemIC

Namespace Driver.CosemIC
  Public Class AssociationLN
    Inherits BaseIC

    Sub New()
      mObjectList = New List(Of ObjectListElement)
      LogicalName.ValueString = "0000280000FF"
      BaseName.Value = 64000
      mClassID = ClassID.AssociationLN
    End Sub

    Public ReadOnly Property ObjectList As List(Of ObjectListElement)
      Get
        Return mObjectList
      End Get
    End Property

    Protected mObjectList As List(Of ObjectListElement)

#Region "Special Services"
    Public ReadOnly Property SN_ObjectList As ObjectName
      Get
        ' The object list's short name is the base name plus 8. With the base name of 64000 set in
        ' the constructor, that gives 64008.
        Return New ObjectName With {.Value = BaseName.Value + 8US}
      End Get
    End Property

#End Region

#Region "Service ..."
    Friend Overrides ReadOnly Property ListOfVAS As List(Of VariableAccessSpecification)
      Get
        Return New List(Of VariableAccessSpecification)
      End Get
    End Property
    Friend Overrides ReadOnly Property ListOfAD As List(Of AttributeDescriptor)
      Get
        ' A logical-name read asks for attribute 2 of this object.
        Return New List(Of AttributeDescriptor) From
         {New AttributeDescriptor(LogicalName, ClassID, 2)}
      End Get
    End Property
#End Region

#Region "..."
    Friend Function ActionReplyToHlsAuthentication() As MethodDescriptor
      ' Method index 1 on this object's logical name and class id.
      Return New MethodDescriptor(LogicalName, ClassID, 1)
    End Function

#End Region

  End Class
End Namespace
