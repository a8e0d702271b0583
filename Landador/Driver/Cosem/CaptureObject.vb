' Models a COSEM capture object as a four-element structure: class id (unsigned16), logical name
' (octet string), attribute index (integer8) and data index (unsigned16). The bytes constructor
' parses and type-checks that structure, and getStructure rebuilds it from the fields for Bytes,
' GetValue and ToString. Each time the logical name is set or parsed, its description is looked up
' in the application's OBIS configuration. When the attribute index is 0, SubObjects expands the
' object into one copy per positive attribute of its class. GetDataType maps the attribute to the
' data type of the captured value, falling back to the linked ObjectListElement.
Option Strict On

Imports System.Xml.Serialization
Imports Landador.Driver.CosemIC
Imports Landador.Extensions.StringExtensions
Imports Landador.Risorse

Namespace Driver.Cosem
Public Class CaptureObject
    Inherits SubPDU

    ''' <summary>
    ''' These four fields are the structure's elements in wire order: class id, logical name,
    ''' attribute index, data index.
    ''' </summary>
    Private mClassID As UShort
    Private mLogicalName As OctetString
    Private mAttributeIndex As SByte
    Private mDataIndex As UShort

    ''' <summary>
    ''' Holds the OBIS description for the current logical name. It stays Nothing until a name is
    ''' set or parsed, and Description turns that into an empty string.
    ''' </summary>
    Private mDescription As String
    ''' <summary>
    ''' Excluded from XML and set only by callers. It supplies the data type for attribute 2 and the
    ''' fallback type in GetDataType, and setting it also pushes this object's attribute index into
    ''' the element.
    ''' </summary>
    Private mObjectListElement As ObjectListElement = Nothing
    ''' <summary>
    ''' Filled lazily by SubObjects. Being ReadOnly, the same list instance is cleared and refilled,
    ''' never replaced.
    ''' </summary>
    Private ReadOnly mSubObjects As New List(Of CaptureObject)
    ' Class ID
    Public Property ClassID() As UShort
        Get
            Return mClassID
        End Get
        Set(ByVal value As UShort)
            mClassID = value
        End Set
    End Property
    ' Logical Name - String
    Public Property LogicalNameValue() As String
        Get
            Return mLogicalName.ToStringDec
        End Get
        Set(ByVal value As String)
            ' Parses the decimal text into the existing OctetString, then refreshes the
            ' description so it matches the new name.
            mLogicalName.FromStringDec(value)
            mDescription = modMain.LandadorApplication.ConfigObis.ObisCodes.GetObisDescription(mLogicalName)
        End Set
    End Property
    ''' <summary>
    ''' Follows the XmlSerializer ShouldSerialize convention: LogicalName is skipped, so the name is
    ''' serialized only as the decimal string of LogicalNameValue.
    ''' </summary>
    Public Function ShouldSerializeLogicalName() As Boolean
        Return False
    End Function
    ' Logical Name - Octet String
    Public Property LogicalName() As OctetString
        Get
            Return mLogicalName
        End Get
        Set(ByVal value As OctetString)
            mLogicalName = value
            mDescription = modMain.LandadorApplication.ConfigObis.ObisCodes.GetObisDescription(mLogicalName)
        End Set
    End Property
    ' Attribute Index
    Public Property AttributeIndex() As SByte
        Get
            Return mAttributeIndex
        End Get
        Set(ByVal value As SByte)
            mAttributeIndex = value
        End Set
    End Property
    ' Data Index
    Public Property DataIndex() As UShort
        Get
            Return mDataIndex
        End Get
        Set(ByVal value As UShort)
            mDataIndex = value
        End Set
    End Property

    ''' <summary>
    ''' Normalizes a missing description to an empty string, so callers never receive Nothing.
    ''' </summary>
    Public ReadOnly Property Description() As String
        Get
            If mDescription Is Nothing Then
                mDescription = String.Empty
            End If
            Return mDescription
        End Get
    End Property
    Public ReadOnly Property ClassIDToString() As String
        Get
            Dim result As String
            ' A class id that is defined in CosemIC.ClassID prints as its enum name; any other
            ' value prints as its plain number.
            If System.Enum.IsDefined(GetType(CosemIC.ClassID), mClassID) Then
                result = CType(mClassID, CosemIC.ClassID).ToString
            Else
                result = mClassID.ToString
            End If
            Return result
        End Get
    End Property
    Public ReadOnly Property AttributeToString() As String
        Get
            Dim result As String
            ' Looks up the attribute description by class id and attribute index in the
            ' configuration. With no matching entry, the raw index number is shown instead.
            Dim dr = modMain.LandadorApplication.Config.AttributesValue.FindByClassIDAttributeID(mClassID, mAttributeIndex)
            If dr Is Nothing Then
                result = mAttributeIndex.ToString
            Else
                result = dr.Desc
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' La <see cref="ObjectListElement"/> associata a questo capture object
    ''' </summary>
    <XmlIgnore()>
    Public Property ObjectListElement() As ObjectListElement
        Get
            Return mObjectListElement
        End Get
        Set(ByVal value As ObjectListElement)
            ' The element receives the attribute index current at this moment, so AttributeIndex
            ' should be set before ObjectListElement. A later AttributeIndex change is not copied
            ' into the element.
            mObjectListElement = value
            If mObjectListElement IsNot Nothing Then
                mObjectListElement.AttributeID = Me.AttributeIndex
            End If
        End Set
    End Property
    Public Sub New()
        MyBase.New(SubPduType.CaptureObject)
        ' The name starts as an empty OctetString so the LogicalNameValue setter and the parsing
        ' constructor can write into it.
        mLogicalName = New OctetString
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim seq As New SequenceStructure(bytes)
        ' Requires exactly four elements, checked in order. A wrong count, or the first element of
        ' the wrong type, raises PduException with the one-based element position and the type
        ' found.
        If seq.Elements.Count = 4 Then
            If seq.Elements(0).Type = Data.DataType.TypeUnsigned16 Then
                mClassID = DirectCast(seq.Elements(0).Value.GetValue, UShort)
            Else
                Throw New PduException(Me, TestiApp.BadElementDataType.FormatWith(1, seq.Elements(0).Type.ToString))
            End If
            If seq.Elements(1).Type = Data.DataType.OctetString Then
                ' Copies the parsed element's value into this object's own OctetString, then looks
                ' up its description as the setters do.
                mLogicalName.Value = CType(seq.Elements(1).Value, OctetString).Value
                mDescription = modMain.LandadorApplication.ConfigObis.ObisCodes.GetObisDescription(mLogicalName)
            Else
                Throw New PduException(Me, TestiApp.BadElementDataType.FormatWith(2, seq.Elements(1).Type.ToString))
            End If
            If seq.Elements(2).Type = Data.DataType.TypeInteger8 Then
                mAttributeIndex = DirectCast(seq.Elements(2).Value.GetValue, SByte)
            Else
                Throw New PduException(Me, TestiApp.BadElementDataType.FormatWith(3, seq.Elements(2).Type.ToString))
            End If
            If seq.Elements(3).Type = Data.DataType.TypeUnsigned16 Then
                mDataIndex = DirectCast(seq.Elements(3).Value.GetValue, UShort)
            Else
                Throw New PduException(Me, TestiApp.BadElementDataType.FormatWith(4, seq.Elements(3).Type.ToString))
            End If
        Else
            Throw New PduException(Me, "Bad Element Count (4): " & seq.Elements.Count)
        End If
        seq = Nothing
    End Sub

    <XmlIgnore()>
    Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
        Get
            Return getStructure.Bytes
        End Get
    End Property

    Public Overrides Function GetValue() As Object
        Return getStructure()
    End Function

    Public Overrides Function ToString() As String
        Return getStructure().ToString
    End Function

    ''' <summary>
    ''' Builds a fresh structure from the current fields on each call, using the same element order
    ''' and types that the bytes constructor checks. Field changes therefore show up at once in
    ''' Bytes, GetValue and ToString.
    ''' </summary>
    Private Function getStructure() As SequenceStructure
        Dim seq As New SequenceStructure
        Dim dt As New Data With {.Type = Data.DataType.TypeUnsigned16}
        dt.Value = New TypeUnsigned16 With {.Value = mClassID}
        seq.Elements.Add(dt)
        dt = New Data With {.Type = Data.DataType.OctetString, .Value = mLogicalName}
        seq.Elements.Add(dt)
        dt = New Data With {.Type = Data.DataType.TypeInteger8}
        dt.Value = New TypeInteger8 With {.Value = mAttributeIndex}
        seq.Elements.Add(dt)
        dt = New Data With {.Type = Data.DataType.TypeUnsigned16}
        dt.Value = New TypeUnsigned16 With {.Value = mDataIndex}
        seq.Elements.Add(dt)
        Return seq
    End Function

    ''' <summary>
    ''' Sub objects of the capture object. If attribute = 0, List all class attributes
    ''' </summary>
    <XmlIgnore()>
    Public ReadOnly Property SubObjects() As List(Of CaptureObject)
        Get
            ' The list is computed on first access while empty. For an attribute index other than
            ' 0 the calculation adds nothing, so it is retried on every read. A list that is
            ' already filled is not refreshed when ClassID or AttributeIndex change.
            If mSubObjects.Count = 0 Then calculateSubObjects()
            Return mSubObjects
        End Get
    End Property

    Private Sub calculateSubObjects()
        mSubObjects.Clear()
        If Me.AttributeIndex = 0 Then
            ' Example: if the configuration lists attributes 0, 1 and 2 for the class, two sub
            ' objects are created, with attribute indexes 1 and 2. Entries of 0 or less are
            ' skipped.
            For Each a As Integer In modMain.LandadorApplication.Config.GetClassAttributes(Me.ClassID)
                If a > 0 Then
                    ' Each sub object is parsed from this object's encoding, so it keeps the class
                    ' id, logical name and data index. It shares the same ObjectListElement and
                    ' then gets its own attribute index. A value above 127 would overflow the
                    ' SByte conversion.
                    Dim co = New CaptureObject(Bytes) With {.ObjectListElement = Me.ObjectListElement, .AttributeIndex = CType(a, SByte)}
                    mSubObjects.Add(co)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Get the Data Type Associated to the CaptureObject
    ''' </summary>
    ''' <returns>the 
    ''' <see cref="Data.DataType">DataType</see></returns>
    Public Function GetDataType() As Data.DataType
        ' Attribute 1 is an octet string for every class. All other results except the date-time
        ' cases read ObjectListElement, so it must be set before calling.
        If Me.AttributeIndex = 1 Then
            Return Data.DataType.OctetString
        ElseIf Me.AttributeIndex = 2 Then
            Return Me.ObjectListElement.DataType
        End If

        ' Class-specific overrides are class 4 attribute 5 and class 5 attribute 6, both
        ' date-time. Everything else uses the element's type. Example: class 4 with attribute 3
        ' matches no inner case and returns ObjectListElement.DataType.
        Select Case Me.ClassID
            Case 4
                Select Case Me.AttributeIndex
                    Case 5
                        Return Data.DataType.TypeDateTime
                End Select
            Case 5
                Select Case Me.AttributeIndex
                    Case 3
                        Return Me.ObjectListElement.DataType
                    Case 6
                        Return Data.DataType.TypeDateTime
                End Select
            Case 8
                Select Case Me.AttributeIndex
                    Case Else
                End Select
        End Select
        Return Me.ObjectListElement.DataType
    End Function
End Class
End Namespace
