' Models a disconnect-control object with three readable attributes: output state, control state
' and control mode. Each attribute gets a short name derived from the base name, and GetDataType
' gives the wire type expected for each one. Both read lists request all three attributes in the
' same order. The two method functions build descriptors for remote disconnect (method 1) and
' remote reconnect (method 2).
Imports Landador.Driver.Cosem

Namespace Driver.CosemIC
  Public Class DisconnectControl
    Inherits BaseIC

    Sub New()
      mClassID = ClassID.DisconnectControl
    End Sub

#Region "Cosem Attributes"
    Enum AttributeIDs As SByte
      All = 0
      LogicalName = 1
      ''' <summary>
      ''' With no explicit values, OutputState is 2, ControlState is 3 and ControlMode is 4.
      ''' </summary>
      OutputState
      ControlState
      ControlMode
    End Enum

    Public Property OutputState As Boolean
    Public Property ControlState As ControlState
    Public Property ControlMode As ControlMode


    Default Public Overrides ReadOnly Property ObjectNames(ByVal i As SByte) As ObjectName
      Get
        ' Ids from 1 to 4 map to the base name plus 8 times (id - 1), and anything else gives
        ' Nothing. For base name B, OutputState (2) gives B+8 and ControlMode (4) gives B+24,
        ' while 0, negative ids or 5 give Nothing.
        Return If(
          (((i < 1) OrElse (i > 4))), Nothing,
          New ObjectName With {.Value = CType(BaseName.Value + 8US * (i - 1US), UInt16)})
      End Get
    End Property


    ''' <summary>
    ''' Ids without a case, including LogicalName (1) and All (0), fall through to NullData.
    ''' </summary>
    Public Function GetDataType(attributeID As Integer) As Cosem.Data.DataType
      Dim dt As Cosem.Data.DataType = Cosem.Data.DataType.NullData
      Select Case attributeID
        Case AttributeIDs.OutputState : dt = Cosem.Data.DataType.TypeBoolean
        Case AttributeIDs.ControlState : dt = Cosem.Data.DataType.TypeEnum
        Case AttributeIDs.ControlMode : dt = Cosem.Data.DataType.TypeEnum
      End Select
      Return dt
    End Function

#End Region

#Region "Cosem Methods"

#End Region



    Friend Overrides ReadOnly Property ListOfVAS As List(Of VariableAccessSpecification)
      Get
        ' The order is OutputState, ControlState, ControlMode, the same as in ListOfAD below.
        Return New List(Of VariableAccessSpecification) From
         {New VariableAccessSpecification(ObjectNames(AttributeIDs.OutputState)),
          New VariableAccessSpecification(ObjectNames(AttributeIDs.ControlState)),
          New VariableAccessSpecification(ObjectNames(AttributeIDs.ControlMode))}
      End Get
    End Property

    Friend Overrides ReadOnly Property ListOfAD As List(Of AttributeDescriptor)
      Get
        Return New List(Of AttributeDescriptor) From
         {New AttributeDescriptor(LogicalName, ClassID, AttributeIDs.OutputState),
          New AttributeDescriptor(LogicalName, ClassID, AttributeIDs.ControlState),
          New AttributeDescriptor(LogicalName, ClassID, AttributeIDs.ControlMode)}
      End Get
    End Property

    Friend Function RemoteDisconnect() As MethodDescriptor
      ' Method index 1 on this object's logical name and class id.
      Return New MethodDescriptor(LogicalName, ClassID, 1)
    End Function

    Friend Function RemoteReconnect() As MethodDescriptor
      ' Method index 2 on this object's logical name and class id.
      Return New MethodDescriptor(LogicalName, ClassID, 2)
    End Function
  End Class
End Namespace
