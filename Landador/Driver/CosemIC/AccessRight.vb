' Holds the attribute and method access rights of an object. The rights are read from a decoded
' data structure whose first element is an array of per-attribute structures. Each such structure
' gives an attribute id as a signed byte and an access mode as an enum byte. The parsing
' constructor fills only the attribute list; the method list is created empty and is not filled
' there.
Imports Landador.Driver.Cosem

Namespace Driver.CosemIC
  Public Class AccessRight

    ''' <summary>
    ''' Both lists are created here, so they are never Nothing, even for an instance built without
    ''' input data.
    ''' </summary>
    Sub New()
      mAttributeAccessList = New List(Of AttributeAccess)
      mMethodAccessList = New List(Of MethodAccess)
    End Sub
    Sub New(ss As SequenceStructure)
      Me.New()
      ' Only element 0 of the outer structure is read; any further elements are ignored. A
      ' mismatched element type makes CType throw InvalidCastException.
      Dim sa As SequenceArray = CType(ss.Elements(0).Value, SequenceArray)
      For Each sdu As Cosem.Data In sa.Elements
        Dim sdu_ss As SequenceStructure = CType(sdu.Value, SequenceStructure)
        ' Element 1 of each entry is the access mode and element 0 is the attribute id. The enum
        ' byte is converted to AccessMode by CType, which does not reject values that the enum
        ' does not define.
        Dim am As AccessMode = CType(CType(sdu_ss.Elements(1).Value, TypeEnum).Value, AccessMode)
        Dim ara As New AttributeAccess(CType(sdu_ss.Elements(0).Value, TypeInteger8).Value, am)
        Me.mAttributeAccessList.Add(ara)
      Next
    End Sub

    Private mAttributeAccessList As List(Of AttributeAccess)
    Public ReadOnly Property AttributeAccessList As List(Of AttributeAccess)
      Get
        Return mAttributeAccessList
      End Get
    End Property
    Private mMethodAccessList As List(Of MethodAccess)
    Public ReadOnly Property MethodAccessList As List(Of MethodAccess)
      Get
        Return mMethodAccessList
      End Get
    End Property
  End Class

  Public Class AttributeAccess
    Sub New()

    End Sub
    Sub New(attributeID As sbyte, accessMode As AccessMode)
      mAttributeID = attributeID
      mAccessMode = accessMode
    End Sub
    Private mAttributeID As sbyte
    Public Property AttributeID As SByte
      Get
        Return mAttributeID
      End Get
      Set(value As SByte)
        mAttributeID = value
      End Set
    End Property

    Private mAccessMode As AccessMode
    Public Property AccessMode As AccessMode
      Get
        Return mAccessMode
      End Get
      Set(value As AccessMode)
        mAccessMode = value
      End Set
    End Property
  End Class

  Public Class MethodAccess
    Sub New()

    End Sub
    Sub New(methodID As sbyte, accessMode As Boolean)
      mMethodID = methodID
      mAccessMode = accessMode
    End Sub
    Private mMethodID As SByte
    Public Property MethodID As SByte
      Get
        Return mMethodID
      End Get
      Set(value As SByte)
        mMethodID = value
      End Set
    End Property

    Private mAccessMode As Boolean
    Public Property AccessMode As Boolean
      Get
        Return mAccessMode
      End Get
      Set(value As Boolean)
        mAccessMode = value
      End Set
    End Property
  End Class
End Namespace
