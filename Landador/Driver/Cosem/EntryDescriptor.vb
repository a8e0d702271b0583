' Selects a range of entries: a from-entry and to-entry as unsigned32, plus a from and to selected
' value as unsigned16. All four are held as typed value objects and exposed read-only. It can be
' built from the four numbers or parsed from bytes that decode to a structure of exactly those
' four typed elements. getData rebuilds that structure from the fields on each call, and Bytes,
' ToString and GetValue are all derived from it.
Option Strict On

Namespace Driver.Cosem
Public Class EntryDescriptor
    Inherits SubPDU

    ''' <summary>
    ''' Each field holds its typed wrapper, created once in the parameterless constructor. The other
    ''' constructors only set Value, and getData places these same wrappers straight into the
    ''' structure.
    ''' </summary>
    Private mFromEntry As TypeUnsigned32
    Private mToEntry As TypeUnsigned32
    Private mFromSelectedValue As TypeUnsigned16
    Private mToSelectedValue As TypeUnsigned16

    Public ReadOnly Property FromEntry() As TypeUnsigned32
        Get
            Return mFromEntry
        End Get
    End Property
    Public ReadOnly Property ToEntry() As TypeUnsigned32
        Get
            Return mToEntry
        End Get
    End Property
    Public ReadOnly Property FromSelectedValue() As TypeUnsigned16
        Get
            Return mFromSelectedValue
        End Get
    End Property
    Public ReadOnly Property ToSelectedValue() As TypeUnsigned16
        Get
            Return mToSelectedValue
        End Get
    End Property
    Public Sub New()
        MyBase.New(SubPduType.EntryDescriptor)
        mFromEntry = New TypeUnsigned32
        mToEntry = New TypeUnsigned32
        mFromSelectedValue = New TypeUnsigned16
        mToSelectedValue = New TypeUnsigned16
    End Sub

    ''' <summary>
    ''' Values are stored as given. No check is made that from is not greater than to beyond what
    ''' the parameter types allow. Example: (1, 10, 1, 0) stores entries 1 to 10 with selected
    ''' values 1 and 0.
    ''' </summary>
    Public Sub New(ByVal fromEntry As UInteger, ByVal toEntry As UInteger, ByVal fromSelectedValue As UShort, ByVal toSelectedValue As UShort)
        Me.New()
        mFromEntry.Value = fromEntry
        mToEntry.Value = toEntry
        mFromSelectedValue.Value = fromSelectedValue
        mToSelectedValue.Value = toSelectedValue
    End Sub
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        ' Unlike CaptureObject, the input is first decoded as a tagged Data value and must turn
        ' out to be a structure. Any other type raises PduException.
        Dim dt As New Data(bytes)
        If dt.Type = Data.DataType.SequenceStructure Then
            Dim seq As SequenceStructure = CType(dt.GetValue, SequenceStructure)
            ' The four elements are type-checked in order. The first mismatch throws with its
            ' one-based position and the type found, so a partially filled descriptor is never
            ' returned to the caller.
            If seq.Elements.Count = 4 Then
                If seq.Elements(0).Type = Data.DataType.TypeUnsigned32 Then
                    mFromEntry.Value = DirectCast(seq.Elements(0).Value.GetValue, UInteger)
                Else
                    Throw New PduException("EntryDescriptor - Bad Element 1 Data Type: " & seq.Elements(0).Type.ToString)
                End If
                If seq.Elements(1).Type = Data.DataType.TypeUnsigned32 Then
                    mToEntry.Value = DirectCast(seq.Elements(1).Value.GetValue, UInteger)
                Else
                    Throw New PduException("EntryDescriptor - Bad Element 2 Data Type: " & seq.Elements(1).Type.ToString)
                End If
                If seq.Elements(2).Type = Data.DataType.TypeUnsigned16 Then
                    mFromSelectedValue.Value = DirectCast(seq.Elements(2).Value.GetValue, UShort)
                Else
                    Throw New PduException("EntryDescriptor - Bad Element 3 Data Type: " & seq.Elements(2).Type.ToString)
                End If
                If seq.Elements(3).Type = Data.DataType.TypeUnsigned16 Then
                    mToSelectedValue.Value = DirectCast(seq.Elements(3).Value.GetValue, UShort)
                Else
                    Throw New PduException("EntryDescriptor - Bad Element 4 Data Type: " & seq.Elements(3).Type.ToString)
                End If
            Else
                Throw New PduException("EntryDescriptor - Incorrect Element Count (4): " & seq.Elements.Count)
            End If
            seq = Nothing
        Else
            Throw New PduException("EntryDescriptor - Bad Data Type - not Structure: " & bytes(0))
        End If
    End Sub

    ''' <summary>
    ''' Wraps the four values in a structure and tags it as a structure, mirroring the shape the
    ''' bytes constructor accepts.
    ''' </summary>
    Private Function getData() As Data
        Dim dt As New Data
        Dim seq As New SequenceStructure
        Dim seqDt As New Data
        seqDt.Type = Data.DataType.TypeUnsigned32
        seqDt.Value = mFromEntry
        seq.Elements.Add(seqDt)
        seqDt = New Data
        seqDt.Type = Data.DataType.TypeUnsigned32
        seqDt.Value = mToEntry
        seq.Elements.Add(seqDt)
        seqDt = New Data
        seqDt.Type = Data.DataType.TypeUnsigned16
        seqDt.Value = mFromSelectedValue
        seq.Elements.Add(seqDt)
        seqDt = New Data
        seqDt.Type = Data.DataType.TypeUnsigned16
        seqDt.Value = mToSelectedValue
        seq.Elements.Add(seqDt)
        dt.Type = Data.DataType.SequenceStructure
        dt.Value = seq
        Return dt
    End Function
    ''' <summary>
    ''' Nothing is cached: each read rebuilds the encoding from the current values.
    ''' </summary>
    Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
        Get
            Return getData.Bytes
        End Get
    End Property

    Public Overrides Function ToString() As String
        Return getData.ToString
    End Function

    ''' <summary>
    ''' Returns the tagged Data wrapper rather than the bare structure, unlike
    ''' CaptureObject.GetValue.
    ''' </summary>
    Public Overrides Function GetValue() As Object
        Return getData()
    End Function
End Class
End Namespace
