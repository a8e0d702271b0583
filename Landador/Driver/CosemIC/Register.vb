Imports Landador.Driver.Cosem

Namespace Driver.CosemIC
    ''' <summary>
    ''' Interface class 3 (Register): the value of class 1 plus its scaler and unit.
    ''' </summary>
    Public Class Register
        Inherits Data

        ''' <summary>
        ''' Numbers are the COSEM attribute indexes of a register. All (0) lies outside the range
        ''' ObjectNames accepts, so it yields no object name.
        ''' </summary>
        Public Shadows Enum AttributeIDs As SByte
            All = 0
            LogicalName = 1
            Value = 2
            ScalerUnit = 3
        End Enum

        ''' <summary>
        ''' ReadOnly: callers change its fields, never the instance.
        ''' </summary>
        Private ReadOnly mScalerUnit As New ScalerUnit

        Public Sub New()
            MyBase.New()
            ' Set after the base constructor runs, so this instance reports the Register class in
            ' the attribute descriptors built below.
            mClassID = ClassID.Register
        End Sub

        Public ReadOnly Property ScalerUnit() As ScalerUnit
            Get
                Return mScalerUnit
            End Get
        End Property

        ''' <summary>
        ''' Short-name addressing puts attribute n at 8 × (n − 1) above BaseName. For example,
        ''' BaseName 0x2000 gives 0x2000, 0x2008 and 0x2010 for attributes 1 to 3. Any other index
        ''' returns Nothing.
        ''' </summary>
        Default Public Overrides ReadOnly Property ObjectNames(ByVal attributeID As SByte) As ObjectName
            Get
                If attributeID < AttributeIDs.LogicalName OrElse attributeID > AttributeIDs.ScalerUnit Then Return Nothing
                Return New ObjectName With {.Value = CUShort(BaseName.Value + 8 * (attributeID - 1))}
            End Get
        End Property

        ''' <summary>
        ''' Only Value and ScalerUnit are requested, in that order; the logical name is not in the
        ''' list.
        ''' </summary>
        Friend Overrides ReadOnly Property ListOfVAS() As List(Of VariableAccessSpecification)
            Get
                Return New List(Of VariableAccessSpecification) From
                    {New VariableAccessSpecification(ObjectNames(AttributeIDs.Value)),
                     New VariableAccessSpecification(ObjectNames(AttributeIDs.ScalerUnit))}
            End Get
        End Property

        ''' <summary>
        ''' Holds the same two attributes in the same order as ListOfVAS, but addressed by logical
        ''' name and class instead of by short name.
        ''' </summary>
        Friend Overrides ReadOnly Property ListOfAD() As List(Of AttributeDescriptor)
            Get
                Return New List(Of AttributeDescriptor) From
                    {New AttributeDescriptor(LogicalName, ClassID, AttributeIDs.Value),
                     New AttributeDescriptor(LogicalName, ClassID, AttributeIDs.ScalerUnit)}
            End Get
        End Property
    End Class
End Namespace
