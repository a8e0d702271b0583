Imports System.Xml.Serialization
Imports Landador.Driver.Cosem

Namespace Driver.CosemIC

  ''' <summary>
  ''' Profilo Generico (Classe ID=7) dell'elemento DeviceIC
  ''' </summary>
  ''' <remarks></remarks>
  <XmlInclude(GetType(SequenceArray))>
  <XmlType("ProfileGeneric")>
  Public Class ProfGeneric
    Inherits BaseIC


#Region " Enumeratori "

    ''' <summary>
    ''' Numbers 1 to 8 only. ObjectNames checks the same range by explicit bounds rather than
    ''' through this enum.
    ''' </summary>
    Public Enum AttributeIDs As SByte
      All = 0
      LogicalName = 1
      Buffer = 2
      CaptureObjects = 3
      CapturePeriod = 4
      SortMethod = 5
      SortObject = 6
      EntriesInUse = 7
      ProfileEntries = 8
      'Storage Capacity nella versione successiva del BB (dal 9 in poi)
    End Enum

    ''' <summary>
    ''' Codes start at 1, and there is no member for 0.
    ''' </summary>
    Public Enum SortType As Byte
      FIFO = 1
      LIFO = 2
      Largest = 3
      Smallest = 4
      NearestToZero = 5
      FarestFromZero = 6
    End Enum

#End Region

#Region " Membri "

    Private mBuffer As SubPDU
    ''' <summary>
    ''' ReadOnly and created here because XmlSerializer fills a read-only list property by adding to
    ''' the existing instance.
    ''' </summary>
    Private ReadOnly mCaptureObjects As New List(Of CaptureObject)
    Private mCapturePeriod As UInt32
    Private mSortMethod As SortType = SortType.FIFO
    Private mSortObject As CaptureObject
    Private mEntriesInUse As UInt32
    Private mProfileEntries As UInt32

#End Region

    ''' <summary>
    ''' Serialized under the XML type name ProfileGeneric, not the class name, so renaming the class
    ''' does not change the stored XML.
    ''' </summary>
    Public Sub New()
      MyBase.new()
      mClassID = ClassID.ProfileGeneric
    End Sub

#Region " Attributes "

    ''' <summary>
    ''' Data buffer
    ''' </summary>
    ''' <remarks></remarks>
    <XmlIgnore()>
    Public Property Buffer() As SubPDU
      Get
        ' Excluded from XML, so a deserialized profile has no buffer until one is set.
        Return mBuffer
      End Get
      Set(ByVal Value As SubPDU)
        mBuffer = Value
      End Set
    End Property

    ''' <summary>
    ''' The list of objects to be captured
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property CaptureObjects As List(Of CaptureObject)
      Get
        Return Me.mCaptureObjects
      End Get
    End Property

    ''' <summary>
    ''' Capture period. Zero if captured by rule
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CapturePeriod() As UInt32
      Get
        Return Me.mCapturePeriod
      End Get
      Set(ByVal Value As UInt32)
        mCapturePeriod = Value
      End Set
    End Property

    ''' <summary>
    ''' Criterion used in sorting items in the buffer
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SortMethod() As SortType
      Get
        Return Me.mSortMethod
      End Get
      Set(ByVal Value As SortType)
        mSortMethod = Value
      End Set
    End Property

    ''' <summary>
    ''' Attribute or attribute reference of a register
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SortObject() As CaptureObject
      Get
        Return Me.mSortObject
      End Get
      Set(ByVal Value As CaptureObject)
        mSortObject = Value
      End Set
    End Property

    ''' <summary>
    ''' The number of entries currently accessed in the buffer. Cannot exceed profile_entries.
    ''' </summary>
    ''' <remarks></remarks>
    Public Property EntriesInUse() As UInt32
      Get
        Return Me.mEntriesInUse
      End Get
      Set(ByVal Value As UInt32)
        mEntriesInUse = Value
      End Set
    End Property

    ''' <summary>
    ''' The maximum number of entries stored in the buffer
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ProfileEntries() As UInt32
      Get
        Return Me.mProfileEntries
      End Get
      Set(ByVal Value As UInt32)
        mProfileEntries = Value
      End Set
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
        ' Attribute 9 and above return Nothing. Attribute 1 gives BaseName itself, and attribute 8
        ' gives BaseName + 56.
        If attributeID < 1 OrElse attributeID > 8 Then
          Return Nothing
        Else
          Return New ObjectName With {.Value = BaseName.Value + CUShort(8 * (attributeID - 1))}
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
      ' Capture objects (3) and sort object (6) have no entry and return NullData, as do unknown
      ' numbers.
      Select Case attributeID
        Case 2 : Return Cosem.Data.DataType.SequenceArray
        Case 4 : Return Cosem.Data.DataType.TypeUnsigned32
        Case 5 : Return Cosem.Data.DataType.TypeUnsigned8
        Case 7 : Return Cosem.Data.DataType.TypeUnsigned32
        Case 8 : Return Cosem.Data.DataType.TypeUnsigned32
      End Select
      Return Cosem.Data.DataType.NullData
    End Function

    '*********************************************************************************
    '*** Torna l'elenco degli oggetti elencati nella object list, che possono
    '*** essere letti con il comando Get.Request. Ogni oggettopuò essere
    '*** letto solo se nella lista è definito il sui ID dell'attributo.
    '*********************************************************************************
    Friend Overrides ReadOnly Property ListOfVAS() As List(Of VariableAccessSpecification)
      Get
        ' Me(n) is the ObjectNames indexer. The buffer (2) is left out here and in ListOfAD, so
        ' only attributes 3 to 8 are requested.
        Return New List(Of VariableAccessSpecification) From _
        {
          New VariableAccessSpecification(Me(3)),
          New VariableAccessSpecification(Me(4)),
          New VariableAccessSpecification(Me(5)),
          New VariableAccessSpecification(Me(6)),
          New VariableAccessSpecification(Me(7)),
          New VariableAccessSpecification(Me(8))
        }
      End Get
    End Property


    Friend Overrides ReadOnly Property ListOfAD() As List(Of AttributeDescriptor)
      Get
        Return New List(Of AttributeDescriptor) From _
        {
          New AttributeDescriptor(Me.LogicalName, Me.ClassID, 3),
          New AttributeDescriptor(Me.LogicalName, Me.ClassID, 4),
          New AttributeDescriptor(Me.LogicalName, Me.ClassID, 5),
          New AttributeDescriptor(Me.LogicalName, Me.ClassID, 6),
          New AttributeDescriptor(Me.LogicalName, Me.ClassID, 7),
          New AttributeDescriptor(Me.LogicalName, Me.ClassID, 8)
        }
      End Get
    End Property

    Public Overrides Function ToString() As String
      Return LogicalName.ToString & " - " & Description
    End Function


  End Class

End Namespace
