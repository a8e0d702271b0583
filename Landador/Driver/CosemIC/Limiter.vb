Imports Landador.Driver.Cosem

Namespace Driver.CosemIC

  ''' <summary>
  ''' Interface Class (ID=71) dell'elemento DeviceIC
  ''' Implementata dal 4.8
  ''' </summary>
  ''' <remarks></remarks>
  Public Class Limiter
    Inherits BaseIC

#Region " Enumeratori "

    ''' <summary>
    ''' Attribute numbers 1 to 11, which ObjectNames and GetAttributeDescriptor take directly.
    ''' Actions (11) is held in two members, ActionOverThreshold and ActionUnderThreshold.
    ''' </summary>
    Public Enum AttributeIDs As SByte
      All = 0
      LogicalName = 1
      MonitoredValue = 2
      ThresholdActive = 3
      ThresholdNormal = 4
      ThresholdEmergency = 5
      MinOverThresholdDuration = 6
      MinUnderThresholdDuration = 7
      EmergencyProfile = 8
      EmergencyProfileGroup = 9
      EmergencyProfileActive = 10
      Actions = 11
    End Enum

#End Region

#Region " Membri "

    Private mMonitoredValue As New MonitoredValue
    ''' <summary>
    ''' Thresholds are typed Object and start as a boxed Integer 0. GetDataType gives no type for
    ''' attributes 3 to 5.
    ''' </summary>
    Private mThresholdActive As Object = 0
    Private mThresholdNormal As Object = 0
    Private mThresholdEmergency As Object = 0
    Private mMinOverThresholdDuration As UInt32
    Private mMinUnderThresholdDuration As UInt32
    Private mEmergencyProfile As New EmergencyProfile
    ''' <summary>
    ''' ReadOnly, so callers fill this list in place and the reference never changes.
    ''' </summary>
    Private ReadOnly mEmergencyProfileGroup As New List(Of UInt16)
    Private mEmergencyProfileActive As Boolean
    Private mActionOverThreshold As New ActionItem
    Private mActionUnderThreshold As New ActionItem

#End Region

    Public Sub New()
      MyBase.New()
      mClassID = ClassID.Limiter
    End Sub

#Region " Attributes "

    ''' <summary>
    ''' Monitor the input values
    ''' </summary>
    ''' <remarks></remarks>
    Public Property MonitoredValue() As MonitoredValue
      Get
        Return Me.mMonitoredValue
      End Get
      Set(ByVal Value As MonitoredValue)
        mMonitoredValue = Value
      End Set
    End Property

    ''' <summary>
    ''' Active threshold value to be monitored
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ThresholdActive() As Object
      Get
        Return Me.mThresholdActive
      End Get
      Set(ByVal Value As Object)
        mThresholdActive = Value
      End Set
    End Property

    ''' <summary>
    ''' Normal threshold value to be monitored
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ThresholdNormal() As Object
      Get
        Return Me.mThresholdNormal
      End Get
      Set(ByVal Value As Object)
        mThresholdNormal = Value
      End Set
    End Property

    ''' <summary>
    ''' Emergency threshold value to be monitored
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ThresholdEmergency() As Object
      Get
        Return Me.mThresholdEmergency
      End Get
      Set(ByVal Value As Object)
        mThresholdEmergency = Value
      End Set
    End Property

    ''' <summary>
    ''' Time duration over threshold to activates
    ''' </summary>
    ''' <remarks></remarks>
    Public Property MinOverThresholdDuration() As UInt32
      Get
        Return Me.mMinOverThresholdDuration
      End Get
      Set(ByVal Value As UInt32)
        mMinOverThresholdDuration = Value
      End Set
    End Property

    ''' <summary>
    ''' Time duration below threshold to deactivates action item
    ''' </summary>
    ''' <remarks></remarks>
    Public Property MinUnderThresholdDuration() As UInt32
      Get
        Return Me.mMinUnderThresholdDuration
      End Get
      Set(ByVal Value As UInt32)
        mMinUnderThresholdDuration = Value
      End Set
    End Property

    ''' <summary>
    ''' Reference to the event profile status (write-only)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property EmergencyProfile() As EmergencyProfile
      Get
        Return Me.mEmergencyProfile
      End Get
      Set(ByVal Value As EmergencyProfile)
        mEmergencyProfile = Value
      End Set
    End Property

    ''' <summary>
    ''' Reference to the event profile group (write-only)
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property EmergencyProfileGroup() As List(Of UInt16)
      Get
        Return Me.mEmergencyProfileGroup
      End Get
    End Property

    ''' <summary>
    ''' Boolean to enable or disable action in case of emergency profile element
    ''' </summary>
    ''' <remarks></remarks>
    Public Property EmergencyProfileActive() As Boolean
      Get
        Return Me.mEmergencyProfileActive
      End Get
      Set(ByVal Value As Boolean)
        mEmergencyProfileActive = Value
      End Set
    End Property

    ''' <summary>
    ''' Script and its execution time for monitored threshold overflow
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ActionOverThreshold() As ActionItem
      Get
        Return Me.mActionOverThreshold
      End Get
      Set(ByVal Value As ActionItem)
        mActionOverThreshold = Value
      End Set
    End Property

    ''' <summary>
    ''' Script and its execution time for monitored threshold underflow
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ActionUnderThreshold() As ActionItem
      Get
        Return mActionUnderThreshold
      End Get
      Set(ByVal Value As ActionItem)
        mActionUnderThreshold = Value
      End Set
    End Property

#End Region


    Default Public Overrides ReadOnly Property ObjectNames(ByVal attributeID As SByte) As ObjectName
      Get
        ' Only 1 to 11 pass. All (0), negatives and larger numbers return Nothing. Actions (11) is
        ' BaseName + 80. The SByte enum base must match the parameter for IsDefined.
        If System.Enum.IsDefined(GetType(AttributeIDs), attributeID) AndAlso attributeID > 0 Then
          Return New ObjectName With {.Value = BaseName.Value + CUShort(8 * (attributeID - 1))}
        Else
          Return Nothing
        End If
      End Get
    End Property

    ''' <summary>
    ''' Torna la tipologia del dato associato all'AttributeID specificato.
    ''' </summary>
    ''' <param name="attributeID"></param>
    ''' <remarks>
    ''' In pratica è la traduzione della tabella del BB che indicizza gli attributi con i relativi
    ''' Cosem.Data.DataType associati
    ''' </remarks>
    ''' <returns></returns>
    Public Function GetDataType(attributeID As Integer) As Cosem.Data.DataType
      ' Attributes 1, 3, 4 and 5 fall through to NullData, as do unknown numbers.
      Select Case attributeID
        Case 2 : Return Cosem.Data.DataType.VisibleString
        Case 6 : Return Cosem.Data.DataType.TypeUnsigned32
        Case 7 : Return Cosem.Data.DataType.TypeUnsigned32
        Case 8 : Return Cosem.Data.DataType.SequenceStructure
        Case 9 : Return Cosem.Data.DataType.ArrayUnsigned16
        Case 10 : Return Cosem.Data.DataType.TypeBoolean
        Case 11 : Return Cosem.Data.DataType.SequenceStructure
        Case Else : Return Cosem.Data.DataType.NullData
      End Select
    End Function

    '*********************************************************************************
    '*** Torna l'elenco degli oggetti elencati nella object list, che possono
    '*** essere letti con il comando Get.Request. Ogni oggettopuò essere
    '*** letto solo se nella lista è definito il sui ID dell'attributo.
    '*********************************************************************************
    Friend Overrides ReadOnly Property ListOfVAS() As List(Of VariableAccessSpecification)
      Get
        ' Empty, so no attribute of this class is requested by short name.
        Return New List(Of VariableAccessSpecification)
      End Get
    End Property

    Friend Overrides ReadOnly Property ListOfAD() As List(Of AttributeDescriptor)
      Get
        ' Attributes 2 to 7 only. The emergency profile attributes and the actions (8 to 11) are
        ' not requested.
        Return New List(Of AttributeDescriptor) From _
        {
          GetAttributeDescriptor(AttributeIDs.MonitoredValue),
          GetAttributeDescriptor(AttributeIDs.ThresholdActive),
          GetAttributeDescriptor(AttributeIDs.ThresholdNormal),
          GetAttributeDescriptor(AttributeIDs.ThresholdEmergency),
          GetAttributeDescriptor(AttributeIDs.MinOverThresholdDuration),
          GetAttributeDescriptor(AttributeIDs.MinUnderThresholdDuration)
        }
      End Get
    End Property

    Friend Function GetAttributeDescriptor(att As AttributeIDs) As AttributeDescriptor
      ' The enum value is passed as the attribute number, so MinUnderThresholdDuration gives 7.
      Return New AttributeDescriptor(Me.LogicalName, Me.ClassID, att)
    End Function


    ''' <summary>
    ''' In base alle informazioni di istruzzione, crea e configura l'oggetto element per la corretta tipologia.
    ''' Questo metodo serve a rendere fruibile all'utente l'istruzzione completa senza dover ogni volta ricorrere ad una
    ''' funzione esterna.
    ''' Poichè la sottoclasse ha bisogno di interrogare l'ISTRUZIONE per configurare l'elemento, questo metodo deve essere
    ''' invocato solo dopo aver caricato completamente l'istruzione. Non può quindi essere effettuato automaticamente come
    ''' una proprietà.
    ''' </summary>
    ''' <param name="var"></param>
    Public Sub UpdateMonitoredDataType(ByVal var As Variabile)
      ' Cleared first, so every early exit below leaves no monitored element.
      mMonitoredValue.MonitoredElement = Nothing

      ' Without a variable or its device there is no object list in which to look up the element.
      If var Is Nothing OrElse var.Dispositivo Is Nothing Then Exit Sub

      ' The lookup uses the logical name held in the monitored value, so that name must be set
      ' before this call.
      Dim element As ObjectListElement = var.Dispositivo.ObjectList(mMonitoredValue.LogicalName)

      ' Only scalar, string and date/time types are accepted. For any other type, such as arrays
      ' or structures, MonitoredElement stays Nothing.
      Select Case element.DataType
        Case Cosem.Data.DataType.TypeBoolean, _
             Cosem.Data.DataType.TypeInteger32, _
             Cosem.Data.DataType.TypeUnsigned32, _
             Cosem.Data.DataType.VisibleString, _
             Cosem.Data.DataType.TypeInteger8, _
             Cosem.Data.DataType.TypeInteger16, _
             Cosem.Data.DataType.TypeUnsigned8, _
             Cosem.Data.DataType.TypeUnsigned16, _
             Cosem.Data.DataType.TypeInteger64, _
             Cosem.Data.DataType.TypeUnsigned64, _
             Cosem.Data.DataType.TypeFloat32, _
             Cosem.Data.DataType.TypeFloat64, _
             Cosem.Data.DataType.TypeDateTime, _
             Cosem.Data.DataType.TypeDate, _
             Cosem.Data.DataType.TypeTime
        Case Else
          Exit Sub
      End Select

      mMonitoredValue.MonitoredElement = element
    End Sub


  End Class
End Namespace
