' Holds the settings of a local port object: protocol mode, current and proposed baudrate codes, a
' response time code, a device address and three password strings, each a plain field behind a
' property. Each attribute also gets a short-name address, computed on demand from BaseName, with
' addresses eight apart per attribute. ListOfVAS and ListOfAD turn attributes 2 to 6 into read
' requests, one list by short name and one by logical name, so the password attributes appear in
' neither list. The constructor sets the class id that ListOfAD sends.
Imports Landador.Utility
Imports Landador.Driver.Cosem

Namespace Driver.CosemIC


  ''' <summary>
  ''' Interface Class (ID=19) dell'elemento DeviceIC
  ''' </summary>
  ''' <remarks></remarks>
  Public Class IecLocalPortSetup
    Inherits BaseIC

    Public Enum ModeType As Byte
      IEC = 0
      HDLC = 1
      NotSpecified = 2
    End Enum

    ''' <summary>
    ''' Each member is a byte code from 0 to 9, and the field stores that code, not a speed value.
    ''' </summary>
    Public Enum BaudrateType As Byte
      B000300 = 0
      B000600 = 1
      B001200 = 2
      B002400 = 3
      B004800 = 4
      B009600 = 5
      B019200 = 6
      B038400 = 7
      B057600 = 8
      B115200 = 9
    End Enum

    Public Enum ResponseTimeType As Byte
      RT20 = 0
      RT200 = 1
    End Enum

#Region " Membri "

    ''' <summary>
    ''' These are the values a fresh object holds before any reading: IEC mode, code 0 for both
    ''' baudrates, and RT20.
    ''' </summary>
    Private mMode As ModeType = ModeType.IEC
    Private mBaudrate As BaudrateType = BaudrateType.B000300
    Private mProposedBaudrate As BaudrateType = BaudrateType.B000300
    Private mResponseTime As ResponseTimeType = ResponseTimeType.RT20
    ''' <summary>
    ''' Strings start empty rather than Nothing, so their getters return an empty string until a
    ''' value is set.
    ''' </summary>
    Private mDeviceAddress As String = String.Empty
    Private mPasswordP1 As String = String.Empty
    Private mPasswordP2 As String = String.Empty
    Private mPasswordW5 As String = String.Empty

#End Region


    ''' <summary>
    ''' The base constructor runs first and then the class id is set. ListOfAD reads mClassID, so it
    ''' must be set before the lists are built.
    ''' </summary>
    Public Sub New()
      MyBase.new()
      mClassID = ClassID.IecLocalPortSetup
    End Sub

#Region " Attributes "

    ''' <summary>
    ''' Type of protocol used in the device (read-only)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Mode() As ModeType
      Get
        Return mMode
      End Get
      Set(ByVal Value As ModeType)
        ' The setter only stores the value; nothing in this class checks it or sends it to the
        ' device.
        mMode = Value
      End Set
    End Property

    ''' <summary>
    ''' Communication speed relating to the IEC optical port of the device (read-only)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Baudrate() As BaudrateType
      Get
        Return mBaudrate
      End Get
      Set(ByVal Value As BaudrateType)
        mBaudrate = Value
      End Set
    End Property

    ''' <summary>
    ''' Communication speed commanded by the meter (read-only)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ProposedBaudrate() As BaudrateType
      Get
        Return mProposedBaudrate
      End Get
      Set(ByVal Value As BaudrateType)
        mProposedBaudrate = Value
      End Set
    End Property

    ''' <summary>
    ''' Proposal waiting time to which the calling device must adapt (read-only)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ResponseTime() As ResponseTimeType
      Get
        Return mResponseTime
      End Get
      Set(ByVal Value As ResponseTimeType)
        mResponseTime = Value
      End Set
    End Property

    ''' <summary>
    ''' Detailed data (read-only)
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DeviceAddress() As String
      Get
        Return mDeviceAddress
      End Get
      Set(ByVal Value As String)
        mDeviceAddress = Value
      End Set
    End Property

    ''' <summary>
    ''' Since Blue Book Ed.8
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PasswordP1() As String
      Get
        Return mPasswordP1
      End Get
      Set(ByVal Value As String)
        ' The value is stored as given, so assigning Nothing replaces the empty default.
        mPasswordP1 = value
      End Set
    End Property

    ''' <summary>
    ''' Since Blue Book Ed.8
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PasswordP2() As String
      Get
        Return mPasswordP2
      End Get
      Set(ByVal Value As String)
        mPasswordP2 = value
      End Set
    End Property

    ''' <summary>
    ''' Since Blue Book Ed.8
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PasswordW5() As String
      Get
        Return mPasswordW5
      End Get
      Set(ByVal Value As String)
        mPasswordW5 = value
      End Set
    End Property

#End Region

#Region " Standard Object Names "

    ''' <summary>
    ''' The short name of attribute n is BaseName.Value + 8 * (n - 1), so with a BaseName of
    ''' &amp;H1000, Mode (attribute 2) is &amp;H1008. A new ObjectName is built on each read, so a
    ''' later BaseName change is picked up.
    ''' </summary>
    Public ReadOnly Property SN_Mode() As ObjectName
      Get
        Return New ObjectName() With {.Value = BaseName.Value + 8 * (2 - 1)}
      End Get
    End Property
    Public ReadOnly Property SN_Baudrate() As ObjectName
      Get
        ' Attribute 3 gives an offset of 16.
        Return New ObjectName() With {.Value = BaseName.Value + 8 * (3 - 1)}
      End Get
    End Property

    Public ReadOnly Property SN_ProposedBaudrate() As ObjectName
      Get
        Return New ObjectName() With {.Value = BaseName.Value + 8 * (4 - 1)}
      End Get
    End Property

    Public ReadOnly Property SN_ResponseTime() As ObjectName
      Get
        Return New ObjectName() With {.Value = BaseName.Value + 8 * (5 - 1)}
      End Get
    End Property

    Public ReadOnly Property SN_DeviceAddress() As ObjectName
      Get
        Return New ObjectName() With {.Value = BaseName.Value + 8 * (6 - 1)}
      End Get
    End Property

    ''' <summary>
    ''' Attributes 7 to 9 give offsets 48, 56 and 64, so with a BaseName of &amp;H1000, PasswordW5
    ''' is &amp;H1040. ListOfVAS uses none of these three short names.
    ''' </summary>
    Public ReadOnly Property SN_PasswordP1() As ObjectName
      Get
        Return New ObjectName() With {.Value = BaseName.Value + 8 * (7 - 1)}
      End Get
    End Property

    Public ReadOnly Property SN_PasswordP2() As ObjectName
      Get
        Return New ObjectName() With {.Value = BaseName.Value + 8 * (8 - 1)}
      End Get
    End Property

    Public ReadOnly Property SN_PasswordW5() As ObjectName
      Get
        Return New ObjectName() With {.Value = BaseName.Value + 8 * (9 - 1)}
      End Get
    End Property

#End Region

    '*********************************************************************************
    '*** Torna l'elenco degli oggetti elencati nella object list, che possono
    '*** essere letti con il comando Get.Request. Ogni oggettopuò essere
    '*** letto solo se nella lista è definito il sui ID dell'attributo.
    '*********************************************************************************
    Friend Overrides ReadOnly Property ListOfVAS() As List(Of VariableAccessSpecification)
      Get
        ' The list is built fresh on each access, with one entry for each attribute from 2 to 6 in
        ' ascending order, using the current BaseName.
        Return New List(Of VariableAccessSpecification) From _
        {
          New VariableAccessSpecification(SN_Mode),
          New VariableAccessSpecification(SN_Baudrate),
          New VariableAccessSpecification(SN_ProposedBaudrate),
          New VariableAccessSpecification(SN_ResponseTime),
          New VariableAccessSpecification(SN_DeviceAddress)
        }
      End Get
    End Property


    Friend Overrides ReadOnly Property ListOfAD() As List(Of AttributeDescriptor)
      Get
        ' It covers the same five attributes as ListOfVAS in the same order, addressed by logical
        ' name and mClassID instead of by short name.
        Return New List(Of AttributeDescriptor) From _
        {
          New AttributeDescriptor(Me.LogicalName, Me.mClassID, 2),
          New AttributeDescriptor(Me.LogicalName, Me.mClassID, 3),
          New AttributeDescriptor(Me.LogicalName, Me.mClassID, 4),
          New AttributeDescriptor(Me.LogicalName, Me.mClassID, 5),
          New AttributeDescriptor(Me.LogicalName, Me.mClassID, 6)
        }
      End Get
    End Property


  End Class

End Namespace
