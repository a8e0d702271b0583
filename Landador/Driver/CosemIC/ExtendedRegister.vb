' Extends the register model with a status and a capture time, naming all five attributes in steps
' of 8 from the base name. The short-name list reads value, scaler-unit and capture time, while
' the descriptor list reads value, scaler-unit and status, with capture time requested separately.
Imports Landador.Driver.Cosem
Imports System.ComponentModel

Namespace Driver.CosemIC
Public Class ExtendedRegister
    Inherits Register

    Public Sub New()
        ' Runs after the inherited constructors and replaces their class ID, so GetActionInfo
        ' yields offset 56 and count 1.
        mClassID = ClassID.ExtendedRegister
    End Sub

    ''' <summary>
    ''' Typed as Object, so any decoded status value is stored as is.
    ''' </summary>
    Private mStatus As Object
    Public Property Status() As Object
        Get
            Return mStatus
        End Get
        Set(value As Object)
            mStatus = value
        End Set
    End Property

    ''' <summary>
    ''' Holds DateTime.MinValue until a capture time is assigned.
    ''' </summary>
    Private mCaptureTime As DateTime
    Public Property CaptureTime() As DateTime
        Get
            Return mCaptureTime
        End Get
        Set(value As Date)
            mCaptureTime = value
        End Set
    End Property

    Public Enum AttributeIDs As SByte
        All = 0
        LogicalName = 1
        Value = 2
        ScalerUnit = 3
        Status = 4
        CaptureTime = 5
    End Enum

    Default Public Overrides ReadOnly Property ObjectNames(attributeID As SByte) As ObjectName
        Get
            ' Checks the numeric range, so All (0) and IDs above 5 get Nothing.
            If (attributeID < 1) OrElse (attributeID > 5) Then
                Return Nothing
            Else
                ' Example: with base name &H100, CaptureTime (5) maps to &H100 + 32 = &H120.
                Return New ObjectName With {.Value = CUShort(BaseName.Value + CUShort(8 * (attributeID - 1)))}
            End If
        End Get
    End Property

    Friend Overrides ReadOnly Property ListOfVAS() As List(Of VariableAccessSpecification)
        Get
            Return New List(Of VariableAccessSpecification) From _
                   {New VariableAccessSpecification(ObjectNames(AttributeIDs.Value)), _
                    New VariableAccessSpecification(ObjectNames(AttributeIDs.ScalerUnit)), _
                    New VariableAccessSpecification(ObjectNames(AttributeIDs.CaptureTime))}
        End Get
    End Property

    Friend Overrides ReadOnly Property ListOfAD() As List(Of AttributeDescriptor)
        Get
            Return New List(Of AttributeDescriptor) From _
                   {New AttributeDescriptor(LogicalName, ClassID, AttributeIDs.Value), _
                    New AttributeDescriptor(LogicalName, ClassID, AttributeIDs.ScalerUnit), _
                    New AttributeDescriptor(LogicalName, ClassID, AttributeIDs.Status)}
        End Get
    End Property

    ''' <summary>
    ''' Kept apart from ListOfAD so the capture time can be requested on its own.
    ''' </summary>
    Friend ReadOnly Property ListOfAD_Timestamp() As List(Of AttributeDescriptor)
        Get
            Return New List(Of AttributeDescriptor) From _
                   {New AttributeDescriptor(LogicalName, ClassID, AttributeIDs.CaptureTime)}
        End Get
    End Property

End Class
End Namespace
