' Models the conformance block as a BER bit string with one flag per enum position, 0 through 23.
' A new block can be made with a given count of false bits and then filled by SetDefaultValue, for
' SN or for other referencing. It can also be parsed from bytes after a 5F tag and an optional 1F
' byte. Bytes writes both 5F and 1F before the bit string, and ToString lists each flag with its
' description.
Imports System.Text
Imports System.Xml.Serialization
Imports Landador.Utility
Imports Landador.Extensions

<Assembly: CLSCompliant(False)> 
Namespace Driver.Cosem
Public Class Conformance
    Inherits BerBitStr

    ''' <summary>
    ''' Enum values are the bit positions and also the indexes into mDescriptions, so both must keep
    ''' the same order and the same count of 24.
    ''' </summary>
    Enum BitsEnum
        Reserved0 = 0
        GeneralProtection
        GeneralBlockTransfer
        Read
        Write
        UnconfirmedWrite
        Reserved6
        Reserved7
        Attribute0SupportedWithSet
        PriorityMgmtSupported
        Attribute0SupportedWithGet
        BlockTransferWithGetOrRead
        BlockTransferWithSetOrWrite
        BlockTransferWithAction
        MultipleReferences
        InformationReport
        DataNotification
        Access
        ParametrizedAccess
        [Get]
        [Set]
        SelectiveAccess
        EventNotification
        Action
    End Enum
    ' Informazione presa dal Draft Dlms del 2000 pag. 82
    Private Shared ReadOnly mDescriptions() As String = {"Reserved 0", "General Protection", "General Block Transfer", "Read", _
                                             "Write", "Unconfirmed Write", "Reserved 6", "Reserved 7", _
                                             "Attribute 0 Supported with SET", "Priority Mgmt Supported", _
                                             "Attribute 0 Supported with GET", "Block Transfer with GET", _
                                             "Block Transfer with SET", "Block Transfer With Action", _
                                             "Multiple References", "Information Report", "Data Notification", _
                                             "Access", "Parametrized Access", "Get", "Set", "Selective Access", _
                                             "Event Notification", "Action"}

    ''' <summary>
    ''' Clears every bit, then sets Read, Write and ParametrizedAccess for SN referencing, or the
    ''' two block transfer bits, Get, Set, Action and SelectiveAccess otherwise. mBits needs at
    ''' least 24 entries, since Action is index 23.
    ''' </summary>
    Sub SetDefaultValue(ByVal referencing As ReferencingType)
        ' Ripulisce l'array
        For i As Integer = 0 To mBits.Count - 1
            mBits.Item(i) = False
        Next
        If referencing = ReferencingType.SN Then
            mBits.Item(BitsEnum.Read) = True
            mBits.Item(BitsEnum.Write) = True
            mBits.Item(BitsEnum.ParametrizedAccess) = True
        Else
            mBits.Item(BitsEnum.BlockTransferWithGetOrRead) = True
            mBits.Item(BitsEnum.BlockTransferWithSetOrWrite) = True
            mBits.Item(BitsEnum.[Get]) = True
            mBits.Item(BitsEnum.[Set]) = True
            mBits.Item(BitsEnum.Action) = True
            mBits.Item(BitsEnum.SelectiveAccess) = True
        End If
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub

    ' Usato per creare il Conformance dal Client_To_Server / Server_To_Client 
    ' con 24 bit a 0 - Size + immediato
    Public Sub New(ByVal size As Integer)
        MyBase.New()
        ' Size - 1 is the upper bound, so New(24) adds 24 false bits.
        Dim arr(size - 1) As Boolean
        Bits.AddRange(arr)
    End Sub

    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        ' The first byte must be 5F and is dropped. A following 1F is dropped too, so input with
        ' or without the 1F parses the same way.
        If bytes.Item(0) <> &H5F Then
            Throw New PduException("Bad Conformance bytes: illegal value " + bytes.Item(0).ToString + ".")
        End If
        bytes.RemoveAt(0)

        If bytes.Item(0) = &H1F Then
            bytes.RemoveAt(0)
        End If
        ' Bits parsed from the rest of the list replace any existing ones.
        mBits.Clear()
        mBits.AddRange(New BerBitStr(bytes).Bits)
    End Sub

    <XmlIgnore()> _
    Default Overloads ReadOnly Property ConformanceDescription(ByVal val As BitsEnum) As String
        Get
            Return mDescriptions(val)
        End Get
    End Property

    ReadOnly Property ConformanceCount() As Integer
        Get
            Return mDescriptions.Length
        End Get
    End Property

    <XmlIgnore()> Overrides ReadOnly Property Bytes() As List(Of Byte)
        Get
            Dim arr As New List(Of Byte) From {&H5F, &H1F}
            arr.AddRange(MyBase.Bytes)
            Return arr
        End Get
    End Property

    Overrides Function ToString() As String
        Dim sb As New StringBuilder()
        ' Only positions that have both a description and a bit are printed. With 24 bits every
        ' line appears, such as "03 - Read" padded to 30 characters and then followed by the flag.
        For i As Integer = 0 To Math.Min(ConformanceCount, Bits.Count) - 1
            Dim bit As BitsEnum = i
            sb.AppendLine(MemberToString("{0:00} - {1}".FormatWith(i, Me.ConformanceDescription(bit).PadRight(30)), Me.Bits(bit)))
        Next
        Return (vbCrLf & Misc.Indent(sb.ToString))
    End Function

End Class
End Namespace
