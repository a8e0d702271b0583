' Models a clock object with time and time-zone attributes. Each attribute gets a short name
' derived from the base name, in steps of 8 per attribute. The read lists for both addressing
' styles target only the time attribute, and the helper functions build a descriptor or access
' specification for any chosen attribute.
Imports Landador.Driver.Cosem
Namespace Driver.CosemIC
  Public Class Clock
    Inherits BaseIC

    Sub New()
      mClassID = ClassID.Clock
    End Sub

    Public Property Time As SubPDU
    Public Property TimeZone As Short

#Region "Cosem Attributes"

    Enum AttributeIDs As SByte
      All = 0
      LogicalName = 1
      ''' <summary>
      ''' With no explicit values, Time is 2 and TimeZone is 3.
      ''' </summary>
      Time
      TimeZone
    End Enum

    Default Public Overrides ReadOnly Property ObjectNames(attributeID As SByte) As ObjectName
      Get
        ' Only defined ids above All get a name, and the name is the base name plus 8 times (id -
        ' 1). For base name B: Time (2) gives B+8 and TimeZone (3) gives B+16, while 0 or 4 gives
        ' Nothing.
        If [Enum].IsDefined(GetType(AttributeIDs), attributeID) AndAlso Not (attributeID <= AttributeIDs.All) Then
          Return New ObjectName With {.Value = CType(BaseName.Value + 8US * (attributeID - 1), UInt16)}
        Else
          Return Nothing
        End If
      End Get
    End Property

#End Region
    Friend Overrides ReadOnly Property ListOfVAS As List(Of VariableAccessSpecification)
      Get
        Return New List(Of VariableAccessSpecification) From
         {New VariableAccessSpecification(ObjectNames(AttributeIDs.Time))}
      End Get
    End Property

    Friend Overrides ReadOnly Property ListOfAD As List(Of AttributeDescriptor)
      Get
        Return New List(Of AttributeDescriptor) From
         {New AttributeDescriptor(LogicalName, ClassID, AttributeIDs.Time)}
      End Get
    End Property
    Friend Function GetAttributeDescriptor(att As AttributeIDs) As AttributeDescriptor
      Return New AttributeDescriptor(LogicalName, ClassID, att)
    End Function
    Friend Function GetVariableAccessSpecification(att As AttributeIDs) As VariableAccessSpecification
      ' For an id that ObjectNames rejects, such as All, Nothing is passed as the object name.
      Return New VariableAccessSpecification(ObjectNames(att))
    End Function


  End Class
End Namespace
