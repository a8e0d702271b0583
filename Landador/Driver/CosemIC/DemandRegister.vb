Imports Landador.Driver.Cosem
Imports Landador.Driver.CosemIC

Namespace Driver.CosemIC

  ''' <summary>
  ''' Only attributes 2 to 4 are requested. The logical name itself is not read through these lists.
  ''' </summary>
  Public Class DemandRegister
    Inherits BaseIC

#Region " Enumeratori "

    ''' <summary>
    ''' The SByte base type must match the SByte parameter of ObjectNames, or Enum.IsDefined throws
    ''' instead of returning False.
    ''' </summary>
    Public Enum AttributeIDs As SByte
      All = 0
      LogicalName = 1
      CurrentAverageValue = 2
      LastAverageValue = 3
      ScalerUnit = 4
    End Enum

#End Region

#Region " Membri "

    Private mCurrentAverageValue As SubPDU
    Private mLastAverageValue As SubPDU
    ''' <summary>
    ''' ReadOnly, so the instance lives as long as the object. Callers change its contents, not the
    ''' reference.
    ''' </summary>
    Private ReadOnly mScalerUnit As New ScalerUnit

#End Region

    Public Sub New()
      MyBase.new()
      mClassID = ClassID.DemandRegister
    End Sub

#Region " Attributes "

    ''' <summary>
    ''' Current average demand during the current time interval
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CurrentAverageValue() As SubPDU
      Get
        Return Me.mCurrentAverageValue
      End Get
      Set(ByVal Value As SubPDU)
        mCurrentAverageValue = Value
      End Set
    End Property

    ''' <summary>
    ''' Last average demand of the last completed time interval
    ''' </summary>
    ''' <remarks></remarks>
    Public Property LastAverageValue() As SubPDU
      Get
        Return Me.mLastAverageValue
      End Get
      Set(ByVal Value As SubPDU)
        mLastAverageValue = Value
      End Set
    End Property

    ''' <summary>
    ''' Provides base unit type and the scaling factor
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ScalerUnit() As ScalerUnit
      Get
        Return mScalerUnit
      End Get
    End Property

#End Region

    ''' <summary>
    ''' Restituisce ObjectName dell'attributo passatogli
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Default Public Overrides ReadOnly Property ObjectNames(ByVal attributeID As SByte) As ObjectName
      Get
        ' All (0) is defined but has no short name, so only 1 to 4 pass and anything else returns
        ' Nothing. Attribute 4 gives BaseName + 24.
        If System.Enum.IsDefined(GetType(AttributeIDs), attributeID) AndAlso attributeID > 0 Then
          Return New ObjectName With {.Value = BaseName.Value + CUShort(8 * (attributeID - 1))}
        Else
          Return Nothing
        End If
      End Get
    End Property

    '*********************************************************************************
    '*** Torna l'elenco degli oggetti elencati nella object list, che possono
    '*** essere letti con il comando Get.Request. Ogni oggettopuò essere
    '*** letto solo se nella lista è definito il sui ID dell'attributo.
    '*********************************************************************************
    Friend Overrides ReadOnly Property ListOfVAS() As List(Of VariableAccessSpecification)
      Get
        ' Attributes 2 to 4 by short name, the same set and order as ListOfAD.
        Return New List(Of VariableAccessSpecification) From _
        {
          New VariableAccessSpecification(ObjectNames(2)),
          New VariableAccessSpecification(ObjectNames(3)),
          New VariableAccessSpecification(ObjectNames(4))
        }
      End Get
    End Property

    Friend Overrides ReadOnly Property ListOfAD() As List(Of AttributeDescriptor)
      Get
        Return New List(Of AttributeDescriptor) From _
        {
          New AttributeDescriptor(Me.LogicalName, Me.ClassID, 2),
          New AttributeDescriptor(Me.LogicalName, Me.ClassID, 3),
          New AttributeDescriptor(Me.LogicalName, Me.ClassID, 4)
        }
      End Get
    End Property


  End Class

End Namespace
