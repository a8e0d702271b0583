' Defines three sub-PDU bodies, each of which parses from a byte list and serializes back in the
' same field order. ActionItem is a logical name plus a 16-bit script selector. EmergencyProfile
' is a 16-bit id, a date-time and a 32-bit duration. MonitoredValue is a three-element structure
' of class id, logical name and attribute index, checked element by element. ActionItem and
' MonitoredValue look up descriptive text in the application's configuration tables to show names
' alongside raw values.
Imports System.Text
Imports System.Xml.Serialization
Imports Landador.Driver.CosemIC
Imports Landador.Extensions
Imports Landador.Risorse
Imports Landador.Risorse.ConstDS

Namespace Driver.Cosem
    Public Class ActionItem
        Inherits SubPDU

        ''' <summary>
        ''' Parsed as an OctetString from the front of the byte list.
        ''' </summary>
        Private mLogicalName As OctetString
        Private mScriptSelector As UShort
        Private mDescription As String

        Public Property LogicalName() As OctetString
            Get
                Return mLogicalName
            End Get
            Set(ByVal value As OctetString)
                mLogicalName = value
                ' Setting the name refreshes its description from the OBIS table; the byte
                ' constructor does not go through this setter.
                mDescription = modMain.LandadorApplication.ConfigObis.ObisCodes.GetObisDescription(mLogicalName)
            End Set
        End Property

        Public Property ScriptSelector() As UShort
            Get
                Return mScriptSelector
            End Get
            Set(ByVal value As UShort)
                mScriptSelector = value
            End Set
        End Property

        Public ReadOnly Property Description() As String
            Get
                ' Nothing becomes an empty string and is cached, so after parsing from bytes the
                ' description stays empty until LogicalName is set.
                If mDescription Is Nothing Then
                    mDescription = String.Empty
                End If
                Return mDescription
            End Get
        End Property

        Public Sub New()
            MyBase.New(SubPduType.BlockNumberAccess)
        End Sub

        ''' <summary>
        ''' Field order on the wire is the logical name followed by an unsigned 16-bit selector.
        ''' Both read from the same list, which they consume.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mLogicalName = New OctetString(bytes)
            mScriptSelector = New TypeUnsigned16(bytes).Value
        End Sub

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                ' Writes in the same order that the byte constructor reads, so a parsed item
                ' round-trips.
                Dim l = New List(Of Byte)
                l.AddRange(mLogicalName.Bytes)
                l.AddRange(New TypeUnsigned16(mScriptSelector).Bytes)
                Return l
            End Get
        End Property

        ''' <summary>
        ''' This body exposes no single value, so GetValue returns Nothing.
        ''' </summary>
        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Dim sb = New System.Text.StringBuilder
            sb.AppendLine(Misc.Indent(Misc.MemberToString("LogicalName", mLogicalName.ValueString)))
            sb.AppendLine(Misc.Indent(Misc.MemberToString("Script Selector", mScriptSelector)))
            Return sb.ToString
        End Function
    End Class

    Public Class EmergencyProfile
        Inherits SubPDU

        Private mID As UShort
        Private mActivationTime As DateTime
        Private mDuration As UInteger

        Public Property ID() As UShort
            Get
                Return mID
            End Get
            Set(ByVal value As UShort)
                mID = value
            End Set
        End Property

        Public Property ActivationTime() As DateTime
            Get
                Return mActivationTime
            End Get
            Set(ByVal value As DateTime)
                mActivationTime = value
            End Set
        End Property

        Public Property Duration() As UInteger
            Get
                Return mDuration
            End Get
            Set(ByVal value As UInteger)
                mDuration = value
            End Set
        End Property

        Public Sub New()
            MyBase.New(SubPduType.BlockNumberAccess)
        End Sub

        ''' <summary>
        ''' Consumes three encoded values in order: unsigned 16 id, date-time, unsigned 32 duration.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            mID = New TypeUnsigned16(bytes).Value
            mActivationTime = New TypeDateTime(bytes).Value
            mDuration = New TypeUnsigned32(bytes).Value
        End Sub

        <XmlIgnore()> _
        Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
            Get
                ' Serialization mirrors the constructor's read order, so the bytes produced can be
                ' parsed back into the same three fields.
                Dim l = New List(Of Byte)
                l.AddRange(New TypeUnsigned16(mID).Bytes)
                l.AddRange(New TypeDateTime(mActivationTime).Bytes)
                l.AddRange(New TypeUnsigned32(mDuration).Bytes)
                Return l
            End Get
        End Property

        ''' <summary>
        ''' Like ActionItem, this body returns Nothing from GetValue.
        ''' </summary>
        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

        Public Overrides Function ToString() As String
            Dim sb = New System.Text.StringBuilder
            sb.AppendLine(Misc.Indent(Misc.MemberToString("ID", mID.ToString)))
            sb.AppendLine(Misc.Indent(Misc.MemberToString("Activation Time", mActivationTime.ToString)))
            sb.AppendLine(Misc.Indent(Misc.MemberToString("Duration", mDuration.ToString)))
            Return sb.ToString
        End Function
    End Class

    Public Class MonitoredValue
        Inherits SubPDU

#Region "Variabili"
        Private mClassID As UShort
        Private mLogicalName As OctetString
        Private mAttributeIndex As SByte
        Private mMonitoredElement As ObjectListElement
        Private mDescription As String
#End Region

#Region "Property"
        Public Property ClassID() As UShort
            Get
                Return mClassID
            End Get
            Set(ByVal value As UShort)
                mClassID = value
            End Set
        End Property

        ''' <summary>
        ''' Only class ids defined in the CosemIC.ClassID enum are looked up in the configuration
        ''' table; any other id is shown as its number.
        ''' </summary>
        Public ReadOnly Property ClassIDToString() As String
            Get
                If [Enum].IsDefined(GetType(CosemIC.ClassID), mClassID) Then
                    Return modMain.LandadorApplication.Config.ClassID.FindByID(mClassID).Desc
                Else
                    Return mClassID.ToString
                End If
            End Get
        End Property

        Public Property LogicalName() As OctetString
            Get
                Return mLogicalName
            End Get
            Set(ByVal value As OctetString)
                mLogicalName = value
                mDescription = modMain.LandadorApplication.ConfigObis.ObisCodes.GetObisDescription(mLogicalName)
            End Set
        End Property

        Public Property AttributeIndex() As SByte
            Get
                Return mAttributeIndex
            End Get
            Set(ByVal value As SByte)
                mAttributeIndex = value
            End Set
        End Property

        Public ReadOnly Property AttributeToString() As String
            Get
                Dim av As AttributesValueRow
                ' When the configuration has no row for this class and attribute pair, the raw
                ' attribute index is shown instead.
                av = modMain.LandadorApplication.Config.AttributesValue.FindByClassIDAttributeID(mClassID, mAttributeIndex)
                If av Is Nothing Then
                    Return mAttributeIndex.ToString
                Else
                    Return av.Desc
                End If
            End Get
        End Property

        Public ReadOnly Property Description() As String
            Get
                If mDescription Is Nothing Then
                    mDescription = String.Empty
                End If
                Return mDescription
            End Get
        End Property

        Public Property MonitoredElement() As ObjectListElement
            Get
                Return mMonitoredElement
            End Get
            Set(ByVal value As ObjectListElement)
                mMonitoredElement = value
            End Set
        End Property
#End Region

        Public Sub New()
            MyBase.New(SubPduType.BitStr)
            mMonitoredElement = Nothing
            ' Starts with an empty OctetString so that the structure constructor can assign into
            ' its Value without a null check.
            mLogicalName = New OctetString
        End Sub

        Public Sub New(ByVal ss As SequenceStructure)
            Me.New()
            With ss
                ' Exactly three elements are required, and each one is checked for its expected
                ' type. The position in each error message is 1-based.
                If .Elements.Count = 3 Then
                    If .Elements(0).Type = Data.DataType.TypeUnsigned16 Then
                        mClassID = DirectCast(.Elements(0).Value.GetValue(), UShort)
                    Else
                        Throw New PduException(Me, TestiApp.BadElementDataType.FormatWith(1, .Elements(0).Type.ToString))
                    End If

                    If .Elements(1).Type = Data.DataType.OctetString Then
                        ' Only the octet value is copied into this instance's own OctetString, so
                        ' the parsed element's object is not shared.
                        mLogicalName.Value = DirectCast(.Elements(1).Value, OctetString).Value
                        mDescription = modMain.LandadorApplication.ConfigObis.ObisCodes.GetObisDescription(mLogicalName)
                    Else
                        Throw New PduException(Me, TestiApp.BadElementDataType.FormatWith(2, .Elements(1).Type.ToString))
                    End If

                    If .Elements(2).Type = Data.DataType.TypeInteger8 Then
                        ' The attribute index is stored as a signed 8-bit value, matching the
                        ' TypeInteger8 element that is written back.
                        mAttributeIndex = DirectCast(.Elements(2).Value.GetValue(), SByte)
                    Else
                        Throw New PduException(Me, TestiApp.BadElementDataType.FormatWith(3, .Elements(2).Type.ToString))
                    End If
                Else
                    Throw New PduException(Me, "Bad Element Count (4): " & .Elements.Count)
                End If
            End With
        End Sub

        ''' <summary>
        ''' Parses the raw bytes as a structure first and then applies the same element checks as
        ''' the structure constructor.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New(New SequenceStructure(bytes))
        End Sub

        ''' <summary>
        ''' A new structure is built on every read, so the bytes always reflect the current field
        ''' values.
        ''' </summary>
        <XmlIgnore()> Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Return getStructure.Bytes
            End Get
        End Property

#Region "Helper"
        Public Overrides Function GetValue() As Object
            ' A class id of 0 is treated as unset and yields an empty string. Otherwise the result
            ' is logical name in decimal, class text and attribute text joined by " - ".
            If mClassID = 0 Then
                Return String.Empty
            Else
                Return "{0} - {1} - {2}".FormatWith(mLogicalName.ToStringDec, Me.ClassIDToString, Me.AttributeToString)
            End If
        End Function

        Public Overrides Function ToString() As String
            Dim sb = New System.Text.StringBuilder
            sb.AppendLine(Misc.Indent(Misc.MemberToString("Logical Name", mLogicalName.ToStringDec)))
            sb.AppendLine(Misc.Indent(Misc.MemberToString("Class ID", ClassIDToString)))
            sb.AppendLine(Misc.Indent(Misc.MemberToString("Attribute", AttributeToString)))
            Return sb.ToString
        End Function

        ''' <summary>
        ''' Element order (class id, logical name, attribute index) matches what the structure
        ''' constructor checks, so the output parses back. The logical name is placed by reference,
        ''' not copied.
        ''' </summary>
        Private Function getStructure() As SequenceStructure
            Dim s As New SequenceStructure
            Dim d As Data

            d = New Data With {.Type = Data.DataType.TypeUnsigned16}
            Dim u16 As New TypeUnsigned16 With {.Value = mClassID}
            d.Value = u16
            s.Elements.Add(d)

            d = New Data With {.Type = Data.DataType.OctetString, .Value = mLogicalName}
            s.Elements.Add(d)

            d = New Data With {.Type = Data.DataType.TypeInteger8}
            Dim i8 As New TypeInteger8 With {.Value = mAttributeIndex}
            d.Value = i8
            s.Elements.Add(d)

            Return s
        End Function
#End Region
    End Class
End Namespace
