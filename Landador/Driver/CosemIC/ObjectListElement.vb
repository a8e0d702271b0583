' Represents one entry of a COSEM object list: it holds an object's identifying attributes (class
' ID, logical name, version, access right, base name) and turns attribute values decoded from a
' meter response into a display value, string and data type. Results enter through SetValue or
' SetSingleValue. Both consume entries from the front of a shared list, store them on the
' interface-class instance, and then call setOleValue to refresh mValue, mValueString and
' mDataType. The instance is built lazily through ClassInstance. When a Variabile with a
' Dispositivo is attached, the instance is shared through that device's interface class list,
' keyed by logical name. Unit and Scaler are copied into the instance's ScalerUnit only while a
' Variabile is attached, and Clone copies the element by an XML round trip.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

Namespace Driver.CosemIC
''' <summary>
''' Base Class for Cosem Data.
''' Refer to IEC 61334-6
''' </summary>
''' <remarks></remarks>
Public Class ObjectListElement
#Region "declarations"
    'Default attributes
    Private mBaseName As UInt16
    ''' <summary>
    ''' Selects which interface class setClassInstance builds and which branch setOleValue, SetValue
    ''' and IsManaged take; values outside the handled CosemIC.ClassID members fall to the Else
    ''' branches.
    ''' </summary>
    Private mClassID As UInt16
    Private mVersion As Byte
    ''' <summary>
    ''' Key used both to find a shared instance in the device's InterfaceClassList and to look up
    ''' the OBIS description; the constructor creates it so it is not Nothing unless LogicalName is
    ''' assigned Nothing.
    ''' </summary>
    Private mLogicalName As Cosem.OctetString
    Private mAccessRight As AccessRight

    'Other attributes
    Private mDescription As String

    'Used just for internal purpose.
    Private mInternalDataType As Cosem.Data.DataType
    ''' <summary>
    ''' Data type presented with Value; it differs from mInternalDataType when setOleValue rescales
    ''' a register value to TypeFloat64 or flattens a homogeneous sequence into an ArrayXxx type.
    ''' </summary>
    Private mDataType As Cosem.Data.DataType
    ''' <summary>
    ''' Cached interface-class instance; Nothing until ClassInstance first builds it, and it stays
    ''' Nothing for class IDs that setClassInstance does not handle.
    ''' </summary>
    Private mClassInstance As BaseIC

    ''' <summary>
    ''' mUnit and mScaler mirror the ScalerUnit last decoded by internalSetScalerUnit; SetValue
    ''' resets them to NotDefined and 0 before each read.
    ''' </summary>
    Private mUnit As Units = Units.NotDefined
    Private mScaler As Int32 = 0
    ''' <summary>
    ''' mValueString and mValue are written only by setOleValue and keep their previous contents
    ''' whenever the instance reports a non-success access result.
    ''' </summary>
    Private mValueString As String = String.Empty
    Private mValue As Object = Nothing
    ''' <summary>
    ''' Defaults to 2, which the branches below treat as the primary attribute (Value, Time, Buffer,
    ''' Output State, monitored value).
    ''' </summary>
    Private mAttributeID As SByte = 2
#End Region

#Region "COSEM_Properties"
    ''' <summary>
    ''' XmlSerializer omits BaseName when it equals this default of 0; setClassInstance copies the
    ''' value into the new instance's BaseName.
    ''' </summary>
    <DefaultValue(0)> _
    Public Property BaseName() As UInt16
        Get
            Return mBaseName
        End Get
        Set(ByVal value As UInt16)
            mBaseName = value
        End Set
    End Property

    ''' <summary>
    ''' String form of the logical name used for XML. The setter parses into the existing
    ''' OctetString through FromStringDec, so mLogicalName must already exist, which the constructor
    ''' ensures; the OBIS description is recomputed after each change.
    ''' </summary>
    Public Property LogicalNameValue() As String
        Get
            Return mLogicalName.ToStringDec
        End Get
        Set(ByVal value As String)
            mLogicalName.FromStringDec(value)
            UpdateDescription()
        End Set
    End Property

    ''' <summary>
    ''' Follows XmlSerializer's ShouldSerialize convention: returning False keeps the LogicalName
    ''' object out of the XML, so the name round-trips only through LogicalNameValue.
    ''' </summary>
    Public Function ShouldSerializeLogicalName() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Replaces the OctetString reference and refreshes the description; an already built
    ''' mClassInstance is not rebuilt here.
    ''' </summary>
    Public Property LogicalName() As Cosem.OctetString
        Get
            Return mLogicalName
        End Get
        Set(ByVal value As Cosem.OctetString)
            mLogicalName = value
            UpdateDescription()
        End Set
    End Property

    ''' <summary>
    ''' Changing ClassID does not discard mClassInstance, because setClassInstance runs only while
    ''' the cached instance is Nothing.
    ''' </summary>
    Public Property ClassID() As UInt16
        Get
            Return mClassID
        End Get
        Set(ByVal value As UInt16)
            mClassID = value
        End Set
    End Property


    Public Property Version() As Byte
        Get
            Return mVersion
        End Get
        Set(ByVal value As Byte)
            mVersion = value
        End Set
    End Property


    Public Property AccessRight() As AccessRight
        Get
            Return mAccessRight
        End Get
        Set(ByVal value As AccessRight)
            mAccessRight = value
        End Set
    End Property

    ''' <summary>
    ''' Filled by UpdateDescription from the OBIS configuration; it is an empty string from
    ''' construction until a logical name is assigned.
    ''' </summary>
    Public ReadOnly Property Description() As String
        Get
            Return mDescription
        End Get
    End Property

    Public ReadOnly Property ClassIDToString() As String
        Get
            ' Only IDs that are members of the ClassID enum are looked up in the configuration
            ' table, whose row is dereferenced directly; any other ID, such as 99, is returned as
            ' its number, "99".
            If [Enum].IsDefined(GetType(CosemIC.ClassID), mClassID) Then
                Return modMain.LandadorApplication.Config.ClassID.FindByID(mClassID).Desc
            Else
                Return mClassID.ToString
            End If
        End Get
    End Property
#End Region

#Region "Class_functions"
    ''' <summary>
    ''' Lazy accessor: the first read builds or fetches the instance. For unhandled class IDs the
    ''' result stays Nothing, and every later read runs setClassInstance again.
    ''' </summary>
    Public ReadOnly Property ClassInstance() As BaseIC
        Get
            If mClassInstance Is Nothing Then
                setClassInstance()
            End If
            Return mClassInstance
        End Get
    End Property

    ''' <summary>
    ''' Creates the Class Instance depending on the ClassID.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setClassInstance()
        ' The shared device list is used only when both a Variabile and its Dispositivo are
        ' attached; otherwise a private instance is built and nothing is registered.
        Dim updateList As Boolean = (mVariabile IsNot Nothing) AndAlso (mVariabile.Dispositivo IsNot Nothing)

        Dim list As InterfaceClassList
        Dim instance As BaseIC
        If updateList Then
            list = mVariabile.Dispositivo.InterfaceClassList
            ' Instances are shared per logical name across the elements of one device, so a
            ' reading stored on the instance is seen by every element with that name.
            instance = list.Item(mLogicalName)
            ' An entry with the same logical name but another class ID is stale: it is removed so
            ' the Select below can build the right type and add it back under the same name.
            If (instance Is Nothing) OrElse (instance.ClassID <> mClassID) Then
                If instance IsNot Nothing Then
                    list.Remove(instance)
                End If
                'mClassInstance rimane nothing; verrà creato quello corretto
            Else
                ' Reusing the list entry skips the BaseName copy below, so a shared instance keeps
                ' the base name it was created with.
                mClassInstance = instance
                Return
            End If
        End If

        ' Each handled class receives the current logical name and base name; for example,
        ' ClassID.Register yields a CosemIC.Register whose BaseName.Value equals mBaseName.
        Select Case mClassID
            Case CosemIC.ClassID.Data
                Dim d As New CosemIC.Data With {.LogicalName = LogicalName}
                d.BaseName.Value = mBaseName
                mClassInstance = d
            Case CosemIC.ClassID.Register
                Dim r As New CosemIC.Register With {.LogicalName = LogicalName}
                r.BaseName.Value = mBaseName
                mClassInstance = r
            Case CosemIC.ClassID.ExtendedRegister
                Dim r As New CosemIC.ExtendedRegister With {.LogicalName = LogicalName}
                r.BaseName.Value = mBaseName
                mClassInstance = r
            Case CosemIC.ClassID.DemandRegister
                Dim r As New CosemIC.DemandRegister With {.LogicalName = LogicalName}
                r.BaseName.Value = mBaseName
                mClassInstance = r
            Case CosemIC.ClassID.IecLocalPortSetup
                Dim r As New CosemIC.IecLocalPortSetup With {.LogicalName = LogicalName}
                r.BaseName.Value = mBaseName
                mClassInstance = r
            Case CosemIC.ClassID.Clock
                Dim r As New CosemIC.Clock With {.LogicalName = LogicalName}
                r.BaseName.Value = mBaseName
                mClassInstance = r
            Case CosemIC.ClassID.ProfileGeneric
                Dim r As New CosemIC.ProfGeneric With {.LogicalName = LogicalName}
                r.BaseName.Value = mBaseName
                mClassInstance = r
            Case CosemIC.ClassID.DisconnectControl
                Dim r As New CosemIC.DisconnectControl With {.LogicalName = LogicalName}
                r.BaseName.Value = mBaseName
                mClassInstance = r
            Case CosemIC.ClassID.Limiter
                Dim r As New CosemIC.Limiter With {.LogicalName = LogicalName}
                r.BaseName.Value = mBaseName
                mClassInstance = r
            ' Unhandled classes leave mClassInstance Nothing and the list untouched, so callers of
            ' ClassInstance must handle Nothing.
            Case Else
                mClassInstance = Nothing
        End Select

        ' The instance is added only after a successful build, so the list never receives Nothing.
        If updateList AndAlso mClassInstance IsNot Nothing Then
            mVariabile.Dispositivo.InterfaceClassList.Add(mClassInstance)
        End If
    End Sub


    ''' <summary>
    ''' Owning variable: it links this element to its device's shared instance list and decides
    ''' whether Unit and Scaler are pushed into the instance. It is excluded from XML, so clones and
    ''' deserialized copies start detached.
    ''' </summary>
    Private mVariabile As Variabile
    <XmlIgnore()> _
    Public Property Variabile() As Variabile
        Get
            Return mVariabile
        End Get
        Set(ByVal value As Variabile)
            mVariabile = value
        End Set
    End Property
#End Region

#Region "Costructor"
    Public Sub New()
        ' The logical name object is created up front, so that LogicalNameValue's setter, which
        ' parses into the existing OctetString, has an object to fill during XML deserialization.
        mLogicalName = New Cosem.OctetString With {.ValueString = "000000000000"}
        mDescription = String.Empty
    End Sub
#End Region

#Region "Dati_variabile_new"
    Public Property DataType() As Cosem.Data.DataType
        Get
            Return mDataType
        End Get
        Set(ByVal value As Cosem.Data.DataType)
            mDataType = value
        End Set
    End Property

    Public ReadOnly Property DataTypeToString() As String
        Get
            ' Looks up the description row by the byte value of mDataType and dereferences it, so
            ' the type must have a row in Config.DlmsDataType.
            Return modMain.LandadorApplication.Config.DlmsDataType.FindByID(CByte(mDataType)).Desc
        End Get
    End Property

    Public Property InternalDataType() As Cosem.Data.DataType
        Get
            Return mInternalDataType
        End Get
        Set(ByVal value As Cosem.Data.DataType)
            mInternalDataType = value
        End Set
    End Property

    ''' <summary>
    ''' Serialized under the element name Unit2. The setter always stores the unit, and copies it
    ''' into the instance's ScalerUnit only while a Variabile is attached and the class is a
    ''' register type. During XML deserialization Variabile is unset, so only the field changes.
    ''' </summary>
    <XmlElement("Unit2")> _
    Public Property Unit() As Units
        Get
            Return mUnit
        End Get
        Set(ByVal value As Units)
            mUnit = value
            If mVariabile IsNot Nothing Then
                Dim su As ScalerUnit
                Select Case mClassID
                    Case CosemIC.ClassID.Register, CosemIC.ClassID.ExtendedRegister
                        ' ExtendedRegister is read through the Register cast here. mClassInstance
                        ' is used directly rather than through ClassInstance, so the instance has
                        ' to exist once Variabile is attached.
                        su = CType(mClassInstance, CosemIC.Register).ScalerUnit
                    Case CosemIC.ClassID.DemandRegister
                        su = CType(mClassInstance, CosemIC.DemandRegister).ScalerUnit
                    Case Else
                        Return
                End Select
                su.Unit = mUnit
            End If
        End Set
    End Property

    Public ReadOnly Property UnitToString() As String
        Get
            ' NotDefined, Count and Unitless render as an empty string; any other unit is looked
            ' up by its byte value to get its unit-of-measure text (UdM).
            Select Case mUnit
                Case Units.NotDefined, Units.Count, Units.Unitless
                    Return String.Empty
                Case Else
                    Return modMain.LandadorApplication.Config.UnitValue.FindByID(CByte(mUnit)).UdM
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Same rule as Unit: the scaler, a power-of-ten exponent as applied in setOleValue, reaches
    ''' the ScalerUnit only for Register, ExtendedRegister and DemandRegister while a Variabile is
    ''' attached.
    ''' </summary>
    Public Property Scaler() As Int32
        Get
            Return mScaler
        End Get
        Set(ByVal value As Int32)
            mScaler = value
            If mVariabile IsNot Nothing Then
                Dim su As ScalerUnit
                Select Case mClassID
                    Case CosemIC.ClassID.Register, CosemIC.ClassID.ExtendedRegister
                        su = CType(mClassInstance, CosemIC.Register).ScalerUnit
                    Case CosemIC.ClassID.DemandRegister
                        su = CType(mClassInstance, CosemIC.DemandRegister).ScalerUnit
                    Case Else
                        Return
                End Select
                su.Scaler = mScaler
            End If
        End Set
    End Property


    ''' <summary>
    ''' ValueString and Value are derived only by setOleValue and excluded from XML, so a clone or
    ''' reloaded element does not carry them over.
    ''' </summary>
    <XmlIgnore()> _
    Public ReadOnly Property ValueString() As String
        Get
            Return mValueString
        End Get
    End Property

    <XmlIgnore()> _
    Public ReadOnly Property Value() As Object
        Get
            Return mValue
        End Get
    End Property

    ''' <summary>
    ''' The setter refreshes the derived value even when the ID is unchanged, so assigning
    ''' AttributeID re-reads the selected attribute from the instance. Errors in that refresh are
    ''' logged and not rethrown. XmlSerializer also goes through this setter, so deserialization can
    ''' trigger ClassInstance creation.
    ''' </summary>
    Public Property AttributeID() As SByte
        Get
            Return mAttributeID
        End Get
        Set(ByVal value As SByte)
            If mAttributeID <> value Then
                mAttributeID = value
            End If
            Try
                setOleValue()
            Catch ex As Exception
                modMain.LandadorApplication.Logger.WriteException(ex.ToString, True)
            End Try
        End Set
    End Property

    Public ReadOnly Property AttributeIDToString() As String
        Get
            ' Looks up the description for the (class, attribute) pair; when the configuration has
            ' no row, for example attribute 9 of a class that lacks it, the bare number "9" is
            ' returned.
            Dim drv As Risorse.ConstDS.AttributesValueRow = modMain.LandadorApplication.Config.AttributesValue.FindByClassIDAttributeID(mClassID, mAttributeID)
            If drv IsNot Nothing Then
                Return drv.Desc
            Else
                Return mAttributeID.ToString
            End If
        End Get
    End Property

#End Region

    ''' <summary>
    ''' Set OLE Value
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub setOleValue()
        ' Converts the attribute selected by mAttributeID from the class instance into mValue,
        ' mValueString and mDataType. Nothing changes when no instance exists or the last read
        ' left a non-success ErrorResult, so the previous value stays visible. The ClassInstance
        ' call may build the instance on first use, and the branches then use mClassInstance
        ' directly.
        If ClassInstance IsNot Nothing AndAlso mClassInstance.ErrorResult = Cosem.DataAccessResult.DataAccessResultValues.Success Then
            Select Case mClassID
#Region "Clock"
                Case CosemIC.ClassID.Clock
                    Dim c As CosemIC.Clock = CType(mClassInstance, CosemIC.Clock)
                    ' For the clock, the presented type is the one recorded when the value was
                    ' read, which SetValue sets for attribute 2; time-zone reads leave the type as
                    ' it was.
                    mDataType = mInternalDataType
                    With c
                        Select Case mAttributeID
                            Case 2          'Time
                                ' While Time is still Nothing, value and string are left
                                ' untouched.
                                If .Time IsNot Nothing Then
                                    mValueString = .Time.ToString
                                    mValue = .Time.GetValue
                                End If
                            Case 3
                                mValueString = .TimeZone.ToString
                                mValue = .TimeZone
                        End Select
                    End With
                    Return
#End Region

#Region "Profile_Generic"
                Case CosemIC.ClassID.ProfileGeneric
                    Dim p As ProfGeneric = CType(mClassInstance, CosemIC.ProfGeneric)
                    ' The instance reports the type of the selected attribute. Attributes without
                    ' a branch below, such as 3 or 6, keep the previous value and string but still
                    ' take the new type.
                    mInternalDataType = p.GetDataType(mAttributeID)
                    With p
                        Select Case mAttributeID
                            Case 2                  'Buffer
                                ' An empty buffer clears both value and string, so no stale
                                ' profile data is shown.
                                If .Buffer Is Nothing Then
                                    mValueString = String.Empty
                                    mValue = Nothing
                                Else
                                    mValueString = .Buffer.ToInvariantString
                                    mValue = .Buffer.GetValue
                                End If
                            Case 4          'Capture Period
                                mValueString = .CapturePeriod.ToString
                                mValue = .CapturePeriod
                            Case 5          'Sort Method
                                mValueString = .SortMethod.ToString
                                mValue = .SortMethod
                            Case 7          'Entries in use
                                mValueString = .EntriesInUse.ToString
                                mValue = .EntriesInUse
                            Case 8          'Profile entries
                                mValueString = .ProfileEntries.ToString
                                mValue = .ProfileEntries
                        End Select
                        mDataType = mInternalDataType
                    End With
                    Return
#End Region

#Region "Data"
                Case CosemIC.ClassID.Data
                    Dim d As CosemIC.Data = CType(mClassInstance, CosemIC.Data)
                    ' When the Data object holds no value, nothing is derived, and only the
                    ' presented type is reset to the internal one at the end.
                    If d.Value IsNot Nothing Then
                        'second check
                        If (mInternalDataType = Cosem.Data.DataType.SequenceStructure) OrElse _
                           (mInternalDataType = Cosem.Data.DataType.SequenceArray) Then
                            ' Sequences are flattened when every element has the type of the
                            ' first: the elements are unpacked into a typed .NET array, and the
                            ' presented type becomes the matching ArrayXxx. Example: three
                            ' TypeUnsigned16 elements 10, 20, 30 become UInt16(){10, 20, 30} with
                            ' mDataType ArrayUnsigned16, and the string comes from
                            ' Misc.ArrayToString. Structures are cast to SequenceArray here as
                            ' well.
                            Dim sa As Cosem.SequenceArray = CType(d.Value, Cosem.SequenceArray)
                            ' An empty sequence skips flattening and falls through to the end,
                            ' where value and string keep their previous contents.
                            If sa.Elements.Count > 0 Then
                                Dim equal As Boolean = True
                                Dim element As Cosem.Data
                                Dim dt As Cosem.Data.DataType = sa.Elements(0).Type
                                ' The scan stops at the first element whose type differs from that
                                ' of element 0.
                                For Each element In sa.Elements
                                    If element.Type <> dt Then
                                        equal = False
                                        Exit For
                                    End If
                                Next
                                If equal Then
                                    Select Case dt
                                        Case Cosem.Data.DataType.TypeUnsigned8
                                            mDataType = Cosem.Data.DataType.ArrayUnsigned8
                                            Dim lst As New List(Of Byte)
                                            For Each element In sa.Elements
                                                lst.Add(CType(element.Value, Cosem.TypeUnsigned8).Value)
                                            Next
                                            mValue = lst.ToArray
                                            mValueString = Cosem.Misc.ArrayToString(mValue)
                                            Return
                                        Case Cosem.Data.DataType.TypeUnsigned16
                                            mDataType = Cosem.Data.DataType.ArrayUnsigned16
                                            Dim lst As New List(Of UInt16)
                                            For Each element In sa.Elements
                                                lst.Add(CType(element.Value, Cosem.TypeUnsigned16).Value)
                                            Next
                                            mValue = lst.ToArray
                                            mValueString = Cosem.Misc.ArrayToString(mValue)
                                            Return
                                        Case Cosem.Data.DataType.TypeUnsigned32
                                            mDataType = Cosem.Data.DataType.ArrayUnsigned32
                                            Dim lst As New List(Of UInt32)
                                            For Each element In sa.Elements
                                                lst.Add(CType(element.Value, Cosem.TypeUnsigned32).Value)
                                            Next
                                            mValue = lst.ToArray
                                            mValueString = Cosem.Misc.ArrayToString(mValue)
                                            Return
                                        Case Cosem.Data.DataType.TypeUnsigned64
                                            mDataType = Cosem.Data.DataType.ArrayUnsigned64
                                            Dim lst As New List(Of UInt64)
                                            For Each element In sa.Elements
                                                lst.Add(CType(element.Value, Cosem.TypeUnsigned64).Value)
                                            Next
                                            mValue = lst.ToArray
                                            mValueString = Cosem.Misc.ArrayToString(mValue)
                                            Return
                                        Case Cosem.Data.DataType.TypeInteger8
                                            mDataType = Cosem.Data.DataType.ArrayInteger8
                                            Dim lst As New List(Of SByte)
                                            For Each element In sa.Elements
                                                lst.Add(CType(element.Value, Cosem.TypeInteger8).Value)
                                            Next
                                            mValue = lst.ToArray
                                            mValueString = Cosem.Misc.ArrayToString(mValue)
                                            Return
                                        Case Cosem.Data.DataType.TypeInteger16
                                            mDataType = Cosem.Data.DataType.ArrayInteger16
                                            Dim lst As New List(Of Int16)
                                            For Each element In sa.Elements
                                                lst.Add(CType(element.Value, Cosem.TypeInteger16).Value)
                                            Next
                                            mValue = lst.ToArray
                                            mValueString = Cosem.Misc.ArrayToString(mValue)
                                            Return
                                        Case Cosem.Data.DataType.TypeInteger32
                                            mDataType = Cosem.Data.DataType.ArrayInteger32
                                            Dim lst As New List(Of Int32)
                                            For Each element In sa.Elements
                                                lst.Add(CType(element.Value, Cosem.TypeInteger32).Value)
                                            Next
                                            mValue = lst.ToArray
                                            mValueString = Cosem.Misc.ArrayToString(mValue)
                                            Return
                                        Case Cosem.Data.DataType.TypeInteger64
                                            mDataType = Cosem.Data.DataType.ArrayInteger64
                                            Dim lst As New List(Of Int64)
                                            For Each element In sa.Elements
                                                lst.Add(CType(element.Value, Cosem.TypeInteger64).Value)
                                            Next
                                            mValue = lst.ToArray
                                            mValueString = Cosem.Misc.ArrayToString(mValue)
                                            Return
                                        ' Homogeneous sequences of other element types, for
                                        ' example all VisibleString, are not flattened: the string
                                        ' is cleared, mValue keeps its old content, and the type
                                        ' falls back to mInternalDataType below.
                                        Case Else
                                            equal = False
                                            mValueString = String.Empty
                                    End Select
                                Else
                                    ' Mixed element types become an Object array holding each
                                    ' element's own GetValue, presented as SequenceArray; for
                                    ' example, an unsigned8 followed by a visible string yields a
                                    ' two-item Object array.
                                    mDataType = Cosem.Data.DataType.SequenceArray
                                    Dim l As New List(Of Object)
                                    For Each element In sa.Elements
                                        l.Add(element.Value.GetValue)
                                    Next
                                    mValue = l.ToArray
                                    mValueString = Cosem.Misc.ArrayToString(mValue)
                                    Return
                                End If
                            End If
                        Else
                            ' Scalars use the raw value from GetValue; arrays are rendered through
                            ' ArrayToString, and Nothing renders as an empty string.
                            mValue = d.Value.GetValue
                            If IsArray(mValue) Then
                                mValueString = Cosem.Misc.ArrayToString(mValue)
                            Else
                                If mValue Is Nothing Then
                                    mValueString = String.Empty
                                Else
                                    mValueString = mValue.ToString
                                End If
                            End If
                        End If
                    End If
                    ' Reached for scalars and for sequences that were not flattened; flattened
                    ' sequences returned earlier with their ArrayXxx type.
                    mDataType = mInternalDataType
                    Return
#End Region

#Region "Register"
                Case CosemIC.ClassID.Register
                    Dim r As CosemIC.Register = CType(mClassInstance, CosemIC.Register)

                    ' Register scaling: when the ScalerUnit scaler is non-zero, the raw value is
                    ' multiplied by 10^scaler and presented as TypeFloat64. For example, raw 12345
                    ' with scaler -2 gives 123.45, and raw 7 with scaler 3 gives 7000. With scaler
                    ' 0, the raw value and its own ToString are kept with the received type.
                    mDataType = mInternalDataType
                    If r.Value IsNot Nothing Then
                        If r.ScalerUnit.Scaler <> 0 Then
                            mValue = CDbl(r.Value.GetValue) * (10 ^ r.ScalerUnit.Scaler)
                            mValueString = mValue.ToString
                            mDataType = Cosem.Data.DataType.TypeFloat64
                        Else
                            mValueString = r.Value.ToString
                            mValue = r.Value.GetValue
                        End If
                    End If
#End Region

#Region "Extended Register"
                Case CosemIC.ClassID.ExtendedRegister
                    Dim r As CosemIC.ExtendedRegister = CType(mClassInstance, CosemIC.ExtendedRegister)

                    mDataType = mInternalDataType
                    ' Only attribute 2 (the scaled value, same rule as Register) and attribute 5
                    ' (capture time, presented as TypeDateTime) are derived; any other attribute
                    ' leaves value and string as they were, with the received type.
                    If mAttributeID = 2 Then        'Value
                        If r.Value IsNot Nothing Then
                            If r.ScalerUnit.Scaler <> 0 Then
                                mValue = CDbl(r.Value.GetValue) * (10 ^ r.ScalerUnit.Scaler)
                                mValueString = mValue.ToString
                                mDataType = Cosem.Data.DataType.TypeFloat64
                            Else
                                mValueString = r.Value.ToString
                                mValue = r.Value.GetValue
                            End If
                        End If
                    ElseIf mAttributeID = 5 Then        'Capture Time
                        mValue = r.CaptureTime
                        mValueString = r.CaptureTime.ToString
                        mDataType = Cosem.Data.DataType.TypeDateTime
                    End If
#End Region

#Region "Demand Register"
                Case CosemIC.ClassID.DemandRegister
                    Dim r As CosemIC.DemandRegister = CType(mClassInstance, CosemIC.DemandRegister)

                    Dim s As Cosem.SubPDU
                    ' Attribute 3 selects the last average value; every other ID, including the
                    ' default 2, shows the current average. Both follow the Register scaling rule,
                    ' so raw 500 with scaler -1 gives 50 as TypeFloat64.
                    If mAttributeID = 3 Then
                        s = r.LastAverageValue
                    Else
                        s = r.CurrentAverageValue
                    End If
                    ' If the chosen average has not been read, value, string and type are all left
                    ' unchanged.
                    If s IsNot Nothing Then
                        If r.ScalerUnit.Scaler <> 0 Then
                            mValue = CDbl(s.GetValue) * (10 ^ r.ScalerUnit.Scaler)
                            mValueString = mValue.ToString
                            mDataType = Cosem.Data.DataType.TypeFloat64
                        Else
                            mValueString = s.ToString
                            mValue = s.GetValue
                            mDataType = mInternalDataType
                        End If
                    End If
#End Region

#Region "Iec Local Port Setup"
                Case CosemIC.ClassID.IecLocalPortSetup
                    Dim i As IecLocalPortSetup = CType(mClassInstance, IecLocalPortSetup)
                    ' Attributes 3 to 5 are shown as enums and 6 as a visible string; any other
                    ' ID, including the default 2, shows Mode as an enum.
                    Select Case mAttributeID
                        Case 3                  'Baudrate
                            mValueString = i.Baudrate.ToString
                            mValue = i.Baudrate
                            mDataType = Cosem.Data.DataType.TypeEnum
                        Case 4                  'ProposedBaudrate
                            mValueString = i.ProposedBaudrate.ToString
                            mValue = i.ProposedBaudrate
                            mDataType = Cosem.Data.DataType.TypeEnum
                        Case 5      'ResponseTime
                            mValueString = i.ResponseTime.ToString
                            mValue = i.ResponseTime
                            mDataType = Cosem.Data.DataType.TypeEnum
                        Case 6
                            ' Attribute 6 sets both types to VisibleString because the instance
                            ' stores the device address as decoded text.
                            mInternalDataType = Cosem.Data.DataType.VisibleString
                            mDataType = Cosem.Data.DataType.VisibleString
                            mValueString = i.DeviceAddress.ToString
                            mValue = i.DeviceAddress
                        Case Else
                            mValueString = i.Mode.ToString
                            mValue = i.Mode
                            mDataType = Cosem.Data.DataType.TypeEnum
                    End Select
#End Region

#Region "Disconnect Control"
                Case CosemIC.ClassID.DisconnectControl
                    Dim d As CosemIC.DisconnectControl = CType(mClassInstance, CosemIC.DisconnectControl)
                    ' The type comes from the instance for the selected attribute; only attributes
                    ' 2, 3 and 4 update value and string.
                    mInternalDataType = d.GetDataType(mAttributeID)
                    With d
                        Select Case mAttributeID
                            Case 2                      'Output State
                                mValueString = .OutputState.ToString
                                mValue = .OutputState
                            Case 3                      'Control State
                                mValueString = .ControlState.ToString
                                mValue = .ControlState
                            Case 4                      'Control Mode
                                mValueString = .ControlMode.ToString
                                mValue = .ControlMode
                        End Select

                        mDataType = mInternalDataType
                    End With
#End Region

#Region "Limiter"
                Case CosemIC.ClassID.Limiter
                    Dim v As CosemIC.Limiter = CType(mClassInstance, CosemIC.Limiter)
                    'Value
                    Select Case mAttributeID
                        Case 2
                            With v
                                mInternalDataType = .GetDataType(mAttributeID)
                                mValueString = .MonitoredValue.GetValue.ToString
                                mValue = .MonitoredValue.GetValue.ToString
                            End With
                        Case 3
                            With v
                                mInternalDataType = Cosem.Misc.GetDataTypeFromType(.ThresholdActive.GetType)
                                mValueString = .ThresholdActive.ToString
                                mValue = .ThresholdActive
                            End With
                        Case 4
                            With v
                                mInternalDataType = Cosem.Misc.GetDataTypeFromType(.ThresholdNormal.GetType)
                                mValueString = .ThresholdNormal.ToString
                                mValue = .ThresholdNormal
                            End With
                        Case 5
                            With v
                                mInternalDataType = Cosem.Misc.GetDataTypeFromType(.ThresholdEmergency.GetType)
                                mValueString = .ThresholdEmergency.ToString
                                mValue = .ThresholdEmergency
                            End With
                        Case 6
                            With v
                                mInternalDataType = .GetDataType(mAttributeID)
                                mValueString = .MinOverThresholdDuration.ToString
                                mValue = .MinOverThresholdDuration
                            End With
                        Case 7
                            With v
                                mInternalDataType = .GetDataType(mAttributeID)
                                mValueString = .MinUnderThresholdDuration.ToString
                                mValue = .MinUnderThresholdDuration
                            End With
                    End Select
                    ' Applied even for attribute IDs outside 2 to 7, in which case the previous
                    ' internal type is presented.
                    mDataType = mInternalDataType
#End Region

                ' Classes without a branch present an empty VisibleString value.
                Case Else
                    mValueString = String.Empty
                    mValue = String.Empty
                    mDataType = Cosem.Data.DataType.VisibleString
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Decodes a scaler_unit structure into the instance's ScalerUnit and mirrors it into mScaler
    ''' and mUnit. Element 0 must be the integer8 scaler and element 1 the unit enum; an enum byte
    ''' not defined in Units becomes NotDefined. Example: a structure whose first element is -3 sets
    ''' Scaler to -3. A payload that is not a structure resets the values to scaler 0 and
    ''' NotDefined. Callers pass only register-class data, the classes for which su is assigned.
    ''' </summary>
    Private Sub internalSetScalerUnit(ByVal data As Cosem.Data)
        Dim su As ScalerUnit = Nothing
        Select Case mClassID
            Case CosemIC.ClassID.Register, CosemIC.ClassID.ExtendedRegister
                su = CType(mClassInstance, CosemIC.Register).ScalerUnit
            Case CosemIC.ClassID.DemandRegister
                su = CType(mClassInstance, CosemIC.DemandRegister).ScalerUnit
        End Select
        If data.Value.GetType Is GetType(Cosem.SequenceStructure) Then
            Dim sa As Cosem.SequenceStructure = CType(data.Value, Cosem.SequenceStructure)
            su.Scaler = CType(sa.Elements(0).Value, Cosem.TypeInteger8).Value
            Dim enumVal As Byte = CType(sa.Elements(1).Value, Cosem.TypeEnum).Value
            If [Enum].IsDefined(GetType(Units), enumVal) Then
                su.Unit = CType(enumVal, Units)
            Else
                su.Unit = Units.NotDefined
            End If
        Else
            su.Scaler = 0
            su.Unit = Units.NotDefined
        End If
        mUnit = su.Unit
        mScaler = su.Scaler

    End Sub


    ''' <summary>
    ''' Decodes an octet-string capture time into the ExtendedRegister's CaptureTime through
    ''' Cosem.TypeDateTime. Any failure, such as a wrong payload type or malformed bytes, is
    ''' swallowed, and the previous capture time is kept.
    ''' </summary>
    Private Sub internalSetCaptureTime(ByVal data As Cosem.Data)
        Try
            Dim oc As Cosem.OctetString = CType(data.Value, Cosem.OctetString)
            Dim er As CosemIC.ExtendedRegister = CType(mClassInstance, CosemIC.ExtendedRegister)
            Dim l As New List(Of Byte)
            l.AddRange(oc.Value)
            Dim dt As New Cosem.TypeDateTime(l)
            er.CaptureTime = dt.Value
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Verify the AccessResult of a response.
    ''' If the response is ok, return True.
    ''' </summary>
    ''' <param name="element">The response</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function isAccessResultSuccess(ByVal element As Cosem.GetDataResult) As Boolean
        ' Once an earlier result in the same pass has failed, every later one is treated as failed
        ' too, so its data is skipped although callers still remove it from the list. A result
        ' without a DataAccessResult carries data and counts as success; otherwise its code is
        ' stored as the instance's ErrorResult, which setOleValue checks later.
        If mClassInstance.ErrorResult <> Cosem.DataAccessResult.DataAccessResultValues.Success Then
            Return False
        End If
        With element
            If .DataAccessResult Is Nothing Then
                Return True
            Else
                mClassInstance.ErrorResult = .DataAccessResult.Value
                Return mClassInstance.ErrorResult = Cosem.DataAccessResult.DataAccessResultValues.Success
            End If
        End With
    End Function

    ''' <summary>
    ''' Applies a multi-result response and refreshes the derived value. Results are consumed from
    ''' the front of the caller's list in a fixed per-class order, one RemoveAt per expected
    ''' attribute whether it succeeded or not, leaving the list at the next element's results.
    ''' Counts: Data 1, ProfileGeneric 6, Clock 1, Register 2, DemandRegister 3, IecLocalPortSetup
    ''' 5, DisconnectControl 3, and Limiter 1 for attributes 2 to 7. The list must hold enough
    ''' entries, and mClassInstance must already exist.
    ''' </summary>
    Friend Sub SetValue(ByVal elements As List(Of Cosem.GetDataResult))
        ' The error state is reset first, so the previous read's failure does not block this one.
        mClassInstance.ErrorResult = Cosem.DataAccessResult.DataAccessResultValues.Success
        ' Unit and scaler are cleared, so classes without a scaler_unit, or with a failed one,
        ' never keep stale values.
        mUnit = Units.NotDefined
        mScaler = 0
        Select Case mClassID
            Case CosemIC.ClassID.Data
                If isAccessResultSuccess(elements(0)) Then
                    mInternalDataType = elements(0).Data.Type
                    CType(mClassInstance, CosemIC.Data).Value = elements(0).Data.Value
                End If
                elements.RemoveAt(0)
            Case CosemIC.ClassID.ProfileGeneric
                With CType(mClassInstance, CosemIC.ProfGeneric)
                    'Capture Objects
                    If isAccessResultSuccess(elements(0)) Then
                        ' Each capture-object definition is rebuilt from the raw bytes of its
                        ' structure. The list is cleared only when the read succeeded, so a
                        ' failure keeps the old definitions.
                        Dim sa As Cosem.SequenceArray = CType(elements(0).Data.Value, Cosem.SequenceArray)
                        .CaptureObjects.Clear()
                        For Each d As Cosem.Data In sa.Elements
                            Dim co As New Cosem.CaptureObject(CType(d.Value, Cosem.SequenceStructure).Bytes)
                            .CaptureObjects.Add(co)
                        Next
                    End If
                    elements.RemoveAt(0)
                    'CapturePeriod
                    If isAccessResultSuccess(elements(0)) Then
                        .CapturePeriod = CType(elements(0).Data.Value, Cosem.TypeUnsigned32).Value
                    End If
                    elements.RemoveAt(0)
                    'Sort Method
                    If isAccessResultSuccess(elements(0)) Then
                        .SortMethod = CType(elements(0).Data.Value.GetValue, CosemIC.ProfGeneric.SortType)
                    End If
                    elements.RemoveAt(0)
                    'Sort Object
                    If isAccessResultSuccess(elements(0)) Then
                        .SortObject = New Cosem.CaptureObject(CType(elements(0).Data.Value, Cosem.SequenceStructure).Bytes)
                    End If
                    elements.RemoveAt(0)

                    'Entries in use
                    If isAccessResultSuccess(elements(0)) Then
                        .EntriesInUse = CType(elements(0).Data.Value, Cosem.TypeUnsigned32).Value
                    End If
                    elements.RemoveAt(0)
                    'Profile Entries
                    If isAccessResultSuccess(elements(0)) Then
                        .ProfileEntries = CType(elements(0).Data.Value, Cosem.TypeUnsigned32).Value
                    End If

                    elements.RemoveAt(0)
                End With
            Case CosemIC.ClassID.Clock
                With CType(mClassInstance, CosemIC.Clock)
                    ' Only one clock attribute is read per call, and the single result is removed
                    ' even for IDs other than 2 and 3.
                    Select Case mAttributeID
                        Case 2
                            'Time
                            If isAccessResultSuccess(elements(0)) Then
                                mInternalDataType = elements(0).Data.Type
                                mDataType = elements(0).Data.Type
                                .Time = elements(0).Data.Value
                            End If
                        Case 3
                            'Time Zone
                            If isAccessResultSuccess(elements(0)) Then
                                .TimeZone = CType(elements(0).Data.Value, Cosem.TypeInteger16).Value
                            End If
                    End Select
                    elements.RemoveAt(0)
                End With
            Case CosemIC.ClassID.Register
                ' The value result comes first, and its decoded type becomes both the internal and
                ' the presented type; setOleValue may later switch the presented type to
                ' TypeFloat64.
                If isAccessResultSuccess(elements(0)) Then
                    mInternalDataType = elements(0).Data.Type
                    mDataType = elements(0).Data.Type
                    CType(mClassInstance, CosemIC.Data).Value = elements(0).Data.Value
                End If
                elements.RemoveAt(0)
                'ScalerUnit                
                If mClassInstance.ErrorResult = Cosem.DataAccessResult.DataAccessResultValues.Success Then
                    If isAccessResultSuccess(elements(0)) Then
                        internalSetScalerUnit(elements(0).Data)
                    Else
                        'Clear ScalerUnit
                        With CType(mClassInstance, CosemIC.Register).ScalerUnit
                            .Scaler = 0
                            .Unit = Units.NotDefined
                        End With
                        mUnit = Units.NotDefined
                        mClassInstance.ErrorResult = Cosem.DataAccessResult.DataAccessResultValues.Success
                    End If
                End If
                elements.RemoveAt(0)

            Case CosemIC.ClassID.ExtendedRegister
                ' For attribute 2 the response is value, scaler_unit and an optional status,
                ' giving 2 or 3 results. Status is stored only when it has no access-result code,
                ' and it never changes ErrorResult.
                If mAttributeID = 2 Then
                    'Value                
                    If isAccessResultSuccess(elements(0)) Then
                        mInternalDataType = elements(0).Data.Type
                        mDataType = elements(0).Data.Type
                        CType(mClassInstance, CosemIC.Data).Value = elements(0).Data.Value
                    End If
                    elements.RemoveAt(0)


                    'ScalerUnit                
                    If ClassInstance.ErrorResult = Cosem.DataAccessResult.DataAccessResultValues.Success Then
                        If isAccessResultSuccess(elements(0)) Then
                            internalSetScalerUnit(elements(0).Data)
                        Else
                            'Clear ScalerUnit
                            With CType(mClassInstance, CosemIC.Register).ScalerUnit
                                .Scaler = 0
                                .Unit = Units.NotDefined
                            End With
                            mUnit = Units.NotDefined
                            ClassInstance.ErrorResult = Cosem.DataAccessResult.DataAccessResultValues.Success
                        End If
                    End If
                    elements.RemoveAt(0)
                    'Status
                    If elements.Count > 0 Then
                        If elements(0).DataAccessResult Is Nothing Then CType(mClassInstance, CosemIC.ExtendedRegister).Status = elements(0).Data.Value
                        elements.RemoveAt(0)
                    End If
                Else
                    'ScalerUnit
                    If elements.Count > 1 Then
                        elements.RemoveAt(0)
                        elements.RemoveAt(0)
                    End If

                    'CaptureTime                
                    If isAccessResultSuccess(elements(0)) Then
                        internalSetCaptureTime(elements(0).Data)
                    End If
                    elements.RemoveAt(0)
                End If
            Case CosemIC.ClassID.DemandRegister
                'Current Average Value                
                If isAccessResultSuccess(elements(0)) Then
                    mInternalDataType = elements(0).Data.Type
                    mDataType = elements(0).Data.Type
                    CType(mClassInstance, CosemIC.DemandRegister).CurrentAverageValue = elements(0).Data.Value
                End If
                elements.RemoveAt(0)
                'Last Average Value                
                If isAccessResultSuccess(elements(0)) Then
                    CType(mClassInstance, CosemIC.DemandRegister).LastAverageValue = elements(0).Data.Value
                End If
                elements.RemoveAt(0)

                'ScalerUnit                
                If ClassInstance.ErrorResult = Cosem.DataAccessResult.DataAccessResultValues.Success Then
                    If isAccessResultSuccess(elements(0)) Then
                        internalSetScalerUnit(elements(0).Data)
                    Else
                        With CType(mClassInstance, CosemIC.DemandRegister).ScalerUnit
                            .Scaler = 0
                            .Unit = Units.NotDefined
                        End With
                        mUnit = Units.NotDefined
                        ClassInstance.ErrorResult = Cosem.DataAccessResult.DataAccessResultValues.Success
                    End If
                End If
                elements.RemoveAt(0)
            Case CosemIC.ClassID.IecLocalPortSetup
                With CType(mClassInstance, CosemIC.IecLocalPortSetup)
                    'Mode                
                    If isAccessResultSuccess(elements(0)) Then
                        mInternalDataType = elements(0).Data.Type
                        mDataType = elements(0).Data.Type
                        .Mode = CType(elements(0).Data.Value.GetValue, CosemIC.IecLocalPortSetup.ModeType)
                    End If
                    elements.RemoveAt(0)
                    'Baudrate                
                    If isAccessResultSuccess(elements(0)) Then
                        .Baudrate = CType(elements(0).Data.Value.GetValue, CosemIC.IecLocalPortSetup.BaudrateType)
                    End If
                    elements.RemoveAt(0)
                    'ProposedBaudrate                
                    If isAccessResultSuccess(elements(0)) Then
                        .ProposedBaudrate = CType(elements(0).Data.Value.GetValue, CosemIC.IecLocalPortSetup.BaudrateType)
                    End If
                    elements.RemoveAt(0)

                    'ResponseTime                
                    If isAccessResultSuccess(elements(0)) Then
                        .ResponseTime = CType(elements(0).Data.Value.GetValue, CosemIC.IecLocalPortSetup.ResponseTimeType)
                    End If
                    elements.RemoveAt(0)

                    'DeviceAddress                
                    If isAccessResultSuccess(elements(0)) Then
                        ' The device address arrives as an octet string and is re-wrapped as a
                        ' VisibleString to obtain its text.
                        Dim vs As New Cosem.VisibleString With {.Value = CType(elements(0).Data.Value, Cosem.OctetString).Value}
                        .DeviceAddress = vs.ValueString
                    End If
                    elements.RemoveAt(0)
                End With
            Case CosemIC.ClassID.DisconnectControl
                With CType(mClassInstance, CosemIC.DisconnectControl)
                    'OutputState
                    If isAccessResultSuccess(elements(0)) Then
                        .OutputState = CType(elements(0).Data.Value, Cosem.TypeBoolean).Value
                    End If
                    elements.RemoveAt(0)
                    'ControlState
                    If isAccessResultSuccess(elements(0)) Then
                        Dim e As Cosem.TypeEnum = CType(elements(0).Data.Value, Cosem.TypeEnum)
                        .ControlState = CType(e.Value, ControlState)
                    End If
                    elements.RemoveAt(0)

                    'ControlMode                
                    If isAccessResultSuccess(elements(0)) Then
                        Dim e As Cosem.TypeEnum = CType(elements(0).Data.Value, Cosem.TypeEnum)
                        .ControlMode = CType(e.Value, ControlMode)
                    End If
                    elements.RemoveAt(0)
                End With
            Case CosemIC.ClassID.Limiter
                With CType(mClassInstance, CosemIC.Limiter)
                    ' One result for the selected attribute. Attribute 2 rebuilds a MonitoredValue
                    ' from its structure, thresholds store the plain GetValue result with their
                    ' received type, and durations are read as unsigned32.
                    Select Case mAttributeID
                        Case 2
                            If isAccessResultSuccess(elements(0)) Then
                                .MonitoredValue = New Cosem.MonitoredValue(CType(elements(0).Data.Value, Cosem.SequenceStructure))
                                mInternalDataType = Cosem.Data.DataType.SequenceStructure
                                mDataType = Cosem.Data.DataType.VisibleString
                            End If
                            elements.RemoveAt(0)
                        Case 3
                            If isAccessResultSuccess(elements(0)) Then
                                mInternalDataType = elements(0).Data.Type
                                mDataType = elements(0).Data.Type
                                .ThresholdActive = elements(0).Data.Value.GetValue()
                            End If
                            elements.RemoveAt(0)
                        Case 4
                            If isAccessResultSuccess(elements(0)) Then
                                mInternalDataType = elements(0).Data.Type
                                mDataType = elements(0).Data.Type
                                .ThresholdNormal = elements(0).Data.Value.GetValue()
                            End If
                            elements.RemoveAt(0)
                        Case 5
                            If isAccessResultSuccess(elements(0)) Then
                                mInternalDataType = elements(0).Data.Type
                                mDataType = elements(0).Data.Type
                                .ThresholdEmergency = elements(0).Data.Value.GetValue()
                            End If
                            elements.RemoveAt(0)
                        Case 6
                            If isAccessResultSuccess(elements(0)) Then
                                mInternalDataType = elements(0).Data.Type
                                mDataType = elements(0).Data.Type
                                .MinOverThresholdDuration = CType(elements(0).Data.Value, Cosem.TypeUnsigned32).Value
                            End If
                            elements.RemoveAt(0)
                        Case 7
                            If isAccessResultSuccess(elements(0)) Then
                                mInternalDataType = elements(0).Data.Type
                                mDataType = elements(0).Data.Type
                                .MinUnderThresholdDuration = CType(elements(0).Data.Value, Cosem.TypeUnsigned32).Value
                            End If
                            elements.RemoveAt(0)
                    End Select
                End With

        End Select
        ' Derives the presentation after all results are stored; a cast failure above propagates
        ' to the caller before this runs.
        setOleValue()
    End Sub


    ''' <summary>
    ''' Single-attribute variant: it consumes exactly one result for ProfileGeneric or
    ''' DisconnectControl and stores it in the attribute named by mAttributeID; other classes
    ''' consume nothing. Unlike SetValue, it resets neither unit nor scaler before refreshing the
    ''' derived value.
    ''' </summary>
    Friend Sub SetSingleValue(ByVal elements As List(Of Cosem.GetDataResult))
        mClassInstance.ErrorResult = Cosem.DataAccessResult.DataAccessResultValues.Success

        Select Case mClassID
            Case CosemIC.ClassID.ProfileGeneric
                With CType(mClassInstance, CosemIC.ProfGeneric)
                    ' An attribute ID without a case, such as 3 or 6 for a profile, still has its
                    ' result removed without storing it.
                    If isAccessResultSuccess(elements(0)) Then
                        Select Case mAttributeID
                            Case 2
                                .Buffer = elements(0).Data.Value
                            Case 4
                                .CapturePeriod = CType(elements(0).Data.Value, Cosem.TypeUnsigned32).Value
                            Case 5
                                .SortMethod = CType(elements(0).Data.Value.GetValue, CosemIC.ProfGeneric.SortType)
                            Case 7
                                .EntriesInUse = CType(elements(0).Data.Value, Cosem.TypeUnsigned32).Value
                            Case 8
                                .ProfileEntries = CType(elements(0).Data.Value, Cosem.TypeUnsigned32).Value
                        End Select
                    End If
                    elements.RemoveAt(0)
                End With
            Case CosemIC.ClassID.DisconnectControl
                With CType(mClassInstance, CosemIC.DisconnectControl)
                    If isAccessResultSuccess(elements(0)) Then
                        Select Case mAttributeID
                            Case 2
                                .OutputState = CType(elements(0).Data.Value, Cosem.TypeBoolean).Value
                            Case 3
                                .ControlState = CType(CType(elements(0).Data.Value, Cosem.TypeEnum).Value, ControlState)
                            Case 4
                                .ControlMode = CType(CType(elements(0).Data.Value, Cosem.TypeEnum).Value, ControlMode)
                        End Select
                    End If
                    elements.RemoveAt(0)

                End With
        End Select
        setOleValue()
    End Sub

#Region "Utilities"
    Public Sub UpdateDescription()
        ' Called by both logical-name setters, so Description follows the current name.
        mDescription = modMain.LandadorApplication.ConfigObis.ObisCodes.GetObisDescription(mLogicalName)
    End Sub

    ''' <summary>
    ''' Copies the element by an XML round trip, so only serialized members are copied, such as
    ''' ClassID, LogicalNameValue, AttributeID, Unit2 and Scaler. The copy has no Variabile. During
    ''' deserialization its AttributeID setter runs setOleValue, which builds a fresh, unshared
    ''' class instance.
    ''' </summary>
    Public Function Clone() As ObjectListElement
        Dim s As New MemoryStream
        Dim ser As New XmlSerializer(Me.GetType)
        ser.Serialize(s, Me)
        ' The stream is rewound so that Deserialize reads from the start of what was written.
        s.Position = 0
        Dim e As ObjectListElement = CType(ser.Deserialize(s), ObjectListElement)
        Return e
    End Function

    ''' <summary>
    ''' True when the value can be handled as a simple value. ProfileGeneric and Limiter are always
    ''' true. The other handled classes are true when the received type is a scalar, string or
    ''' date/time type, or a sequence that setOleValue flattened into an ArrayXxx type. Example: a
    ''' Data object holding a mixed sequence has mDataType SequenceArray and yields False. All other
    ''' classes yield False.
    ''' </summary>
    Public ReadOnly Property IsManaged() As Boolean
        Get
            Select Case mClassID
                Case CosemIC.ClassID.ProfileGeneric, CosemIC.ClassID.Limiter
                    Return True
                Case CosemIC.ClassID.Data, CosemIC.ClassID.Register, _
                     CosemIC.ClassID.ExtendedRegister, CosemIC.ClassID.DemandRegister, _
                     CosemIC.ClassID.Clock, CosemIC.ClassID.IecLocalPortSetup, _
                            CosemIC.ClassID.DisconnectControl
                    Select Case mInternalDataType
                        Case Cosem.Data.DataType.NullData, Cosem.Data.DataType.TypeBoolean, _
                            Cosem.Data.DataType.BitString, Cosem.Data.DataType.TypeInteger32, _
                            Cosem.Data.DataType.TypeUnsigned32, Cosem.Data.DataType.OctetString, _
                            Cosem.Data.DataType.VisibleString, Cosem.Data.DataType.TypeInteger8, _
                            Cosem.Data.DataType.TypeInteger16, Cosem.Data.DataType.TypeUnsigned8, _
                            Cosem.Data.DataType.TypeUnsigned16, Cosem.Data.DataType.TypeInteger64, _
                            Cosem.Data.DataType.TypeUnsigned64, Cosem.Data.DataType.TypeEnum, _
                            Cosem.Data.DataType.TypeFloat32, Cosem.Data.DataType.TypeFloat64, _
                            Cosem.Data.DataType.TypeDateTime, Cosem.Data.DataType.TypeDate, _
                            Cosem.Data.DataType.TypeTime
                            Return True
                        Case Cosem.Data.DataType.SequenceStructure, Cosem.Data.DataType.SequenceArray
                            ' For sequences, the presented type decides: only sequences that were
                            ' flattened into a typed array count as manageable.
                            Select Case mDataType
                                Case Cosem.Data.DataType.ArrayInteger8, Cosem.Data.DataType.ArrayInteger16, _
                                     Cosem.Data.DataType.ArrayInteger32, Cosem.Data.DataType.ArrayInteger64, _
                                     Cosem.Data.DataType.ArrayUnsigned8, Cosem.Data.DataType.ArrayUnsigned16, _
                                     Cosem.Data.DataType.ArrayUnsigned32, Cosem.Data.DataType.ArrayUnsigned64
                                    Return True
                                Case Else
                                    Return False
                            End Select
                        Case Else
                            Return False
                    End Select
                Case Else
                    Return False
            End Select
        End Get
    End Property
#End Region

    Public Overrides Function ToString() As String
        ' Example: class ID 99, which has no enum member, with attribute 2 and no description row
        ' gives "99 - 2".
        Return ClassIDToString & " - " & AttributeIDToString
    End Function

End Class
End Namespace
