Imports Landador.Driver.Cosem

Namespace Driver.CosemIC
    ''' <summary>
    ''' Interface class 1 (Data): the logical name and one value.
    ''' </summary>
    Public Class Data
        Inherits BaseIC

        Public Enum AttributeIDs As SByte
            All = 0
            LogicalName = 1
            Value = 2
        End Enum

        Public Sub New()
            MyBase.New()
            mClassID = ClassID.Data
        End Sub

        Public Property Value As SubPDU

        ''' <summary>
        ''' Attribute n lies at base name + 8 * (n - 1).
        ''' </summary>
        Default Public Overrides ReadOnly Property ObjectNames(ByVal attributeID As SByte) As ObjectName
            Get
                ' Only attributes 1 and 2 are addressable. All (0) and any other number give
                ' Nothing.
                If attributeID < AttributeIDs.LogicalName OrElse attributeID > AttributeIDs.Value Then Return Nothing
                ' Example: with base name &HFA00, attribute 2 gives &HFA08.
                Return New ObjectName With {.Value = CUShort(BaseName.Value + 8 * (attributeID - 1))}
            End Get
        End Property

        Friend Overrides ReadOnly Property ListOfVAS() As List(Of VariableAccessSpecification)
            Get
                ' Short-name access requests only the value (attribute 2). The logical name is
                ' never read this way.
                Return New List(Of VariableAccessSpecification) From {New VariableAccessSpecification(ObjectNames(AttributeIDs.Value))}
            End Get
        End Property

        Friend Overrides ReadOnly Property ListOfAD() As List(Of AttributeDescriptor)
            Get
                ' The same single read through logical-name referencing: attribute 2 of this
                ' object's class ID and logical name.
                Return New List(Of AttributeDescriptor) From {New AttributeDescriptor(LogicalName, ClassID, AttributeIDs.Value)}
            End Get
        End Property
    End Class
End Namespace
