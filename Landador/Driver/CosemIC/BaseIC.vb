Imports Landador.Driver.Cosem
Imports Landador.modMain
Imports System.ComponentModel
Imports System.Xml.Serialization
Imports Landador.Driver.CosemIC

Namespace Driver.CosemIC
''' <summary>
''' Base of the interface class models. Each subclass supplies its own short-name layout and the
''' lists of attributes to poll.
''' </summary>
Public MustInherit Class BaseIC
    ' Each attribute shall have an OBIS code
    Private mLogicalName As OctetString ' OBIS code for identity attribute 

    ' Each interface class shall have a class_id. The value is specified in the definition of 
    Protected mClassID As ClassID

    Private mErrorResult As DataAccessResult.DataAccessResultValues = DataAccessResult.DataAccessResultValues.Success
    Private mBaseName As New ObjectName
    Private mDescription As String

    Public Sub New()
        ' Subclass constructors run after this one and overwrite mClassID, so ClassID.Base remains
        ' only where a subclass leaves it.
        mClassID = ClassID.Base
        'empty string (default) = all zeroes. 
        mLogicalName = New OctetString With {.ValueString = "000000000000"}
    End Sub

    ''' <summary>
    ''' This is the decimal text form of the logical name, and it is the form that gets persisted.
    ''' Both this setter and the LogicalName setter refresh Description from the OBIS configuration,
    ''' so the two stay consistent.
    ''' </summary>
    Public Property LogicalNameValue() As String
        Get
            Return mLogicalName.ToStringDec
        End Get
        Set(ByVal value As String)
            mLogicalName.FromStringDec(value)
            mDescription = modMain.LandadorApplication.ConfigObis.ObisCodes.GetObisDescription(mLogicalName)
        End Set
    End Property

    ''' <summary>
    ''' This follows the ShouldSerialize naming pattern, so LogicalName itself is never written out.
    ''' It is persisted through LogicalNameValue instead.
    ''' </summary>
    Public Function ShouldSerializeLogicalName() As Boolean
        Return False
    End Function

    Public Property LogicalName() As OctetString
        Get
            Return mLogicalName
        End Get
        Set(ByVal value As OctetString)
            mLogicalName = value
            mDescription = modMain.LandadorApplication.ConfigObis.ObisCodes.GetObisDescription(mLogicalName)
        End Set
    End Property

    Public ReadOnly Property ClassID() As ClassID
        Get
            Return mClassID
        End Get
    End Property

    Public ReadOnly Property ClassIDToString() As String
        Get
            Return mClassID.ToString()
        End Get
    End Property

    ' 6.5.2.2.6 The meaning of the BaseNameValue attribute (integer) is explained in 5.1.4.3.2(9). 
    ' Each interface class instance, except the Association class instances, shall have a base_name. 
    ' The base_name value is used in the method definitions as reference for the corresponding get and set methods.
    ' 5.1.4.3.2(9) This is an IC attribute, since it is the same for all IC, so a special OBIS code (0.0.n.0.0.255) is 
    ' used to represent it. This OBIS code represents a template, such that its first 4 bytes (0 - 4 - n - 0) shall be 
    ' replaced before use with the actual values of the logical device name. The values must be obtained from 
    ' the server meter.
    ' The two bytes for the String variable BaseNameValue will start with the most significant byte.
    <DefaultValue(0)> _
    Public Property BaseNameValue() As UShort
        Get
            ' BaseName can be set to Nothing. In that case 0 is reported here, and the setter
            ' below creates a new ObjectName.
            If mBaseName Is Nothing Then
                Return 0
            End If
            Return mBaseName.Value
        End Get
        Set(ByVal value As UShort)
            If mBaseName Is Nothing Then
                mBaseName = New ObjectName(value)
            Else
                mBaseName.Value = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as above: BaseName is never serialized, and BaseNameValue carries its value.
    ''' </summary>
    Public Function ShouldSerializeBaseName() As Boolean
        Return False
    End Function

    Public Property BaseName() As ObjectName
        Get
            Return mBaseName
        End Get
        Set(ByVal value As ObjectName)
            mBaseName = value
        End Set
    End Property

    Public ReadOnly Property Description() As String
        Get
            Return mDescription
        End Get
    End Property

    Public Enum AttributeIDs As SByte
        All = 0
        LogicalName = 1
    End Enum

    ''' <summary>
    ''' For attribute 1 this returns the held ObjectName instance, so changes made through it also
    ''' change BaseName. Every other ID gives Nothing at this level.
    ''' </summary>
    Default Public ReadOnly Overridable Property ObjectNames(ByVal attributeID As SByte) As ObjectName
        Get
            Select Case attributeID
                Case AttributeIDs.LogicalName
                    Return mBaseName
            End Select
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' There are no methods at this level. Subclasses that have methods override this.
    ''' </summary>
    Public ReadOnly Overridable Property MethodNames(ByVal methodID As SByte) As ObjectName
        Get
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' Attribute ID 0 requests all attributes of the object in a single descriptor.
    ''' </summary>
    Friend ReadOnly Property ListOfAD_ALL() As List(Of AttributeDescriptor)
        Get
            Return New List(Of AttributeDescriptor) From _
                   {New AttributeDescriptor(LogicalName, ClassID, AttributeIDs.All)}
        End Get
    End Property

    ' Check if specific (sub) Interface Object is present in meter
    Friend MustOverride ReadOnly Property ListOfVAS() As List(Of VariableAccessSpecification)

    ' Check if specific attribute is available in meter
    Friend MustOverride ReadOnly Property ListOfAD() As List(Of AttributeDescriptor)

    ''' <summary>
    ''' Holds the outcome of the last access. It is runtime state only, so it is kept out of the
    ''' XML.
    ''' </summary>
    <XmlIgnore()> _
    Public Property ErrorResult() As DataAccessResult.DataAccessResultValues
        Get
            Return mErrorResult
        End Get
        Set(ByVal value As DataAccessResult.DataAccessResultValues)
            mErrorResult = value
        End Set
    End Property

    Public ReadOnly Property NumberOfVariables() As Integer
        Get
            ' Counts the attributes configured for this class ID, not the attributes actually
            ' present in the meter.
            Return modMain.LandadorApplication.Config.GetClassAttributes(CType(mClassID, UShort)).Count
        End Get
    End Property

    Public Sub GetActionInfo(ByRef value As UShort, ByRef count As UShort)
        GetActionInfoInternal(mClassID, value, count)
    End Sub

    ''' <summary>
    ''' value is the offset from the base name to the first method, and count is the number of
    ''' methods. For AssociationSN (32, 8), method 8 lies at base name + 32 + 8 * 7 = base name +
    ''' 88. Classes not listed give 0 and 0.
    ''' </summary>
    Private Sub GetActionInfoInternal(ByVal classID As ClassID, ByRef value As UShort, ByRef count As UShort)
        Select Case classID
            Case ClassID.ActivityCalendar
                value = 80
                count = 1
            Case ClassID.AssociationLN
                value = 96 : count = 4
            Case ClassID.AssociationSN
                value = 32 : count = 8
            Case ClassID.Clock
                value = 96 : count = 6
            Case ClassID.DemandRegister
                value = 72 : count = 2
            Case ClassID.ExtendedRegister
                value = 56 : count = 1
            Case ClassID.IPV4Setup
                value = 96 : count = 3
            Case ClassID.ProfileGeneric
                value = 88 : count = 4
            Case ClassID.Register
                value = 40 : count = 1
            Case ClassID.RegisterActivation
                value = 48 : count = 3
            Case ClassID.RegisterTable
                value = 40 : count = 2
            Case ClassID.ScriptTable
                value = 32 : count = 1
            Case ClassID.SpecialDaysTable
                value = 16 : count = 2
            Case ClassID.DisconnectControl
                value = 32 : count = 2
            Case Else
                value = 0 : count = 0
        End Select
    End Sub

End Class
End Namespace
