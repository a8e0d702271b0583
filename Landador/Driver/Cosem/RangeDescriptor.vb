' Selects a range by value: a restricting object, a from and to value, and a list of selected
' capture objects, encoded as a four-element structure. The bytes constructor decodes a tagged
' structure and parses both the first element and every array entry of the fourth element as
' CaptureObject. It keeps the second and third elements as untyped Data values. getData reverses
' this on each call, writing a null element when no restricting object is set.
Option Strict On

Namespace Driver.Cosem
Public Class RangeDescriptor
    Inherits SubPDU

    ''' <summary>
    ''' Typed as SubPDU. Parsing fills it with a CaptureObject, and getData needs only its Bytes to
    ''' encode it again.
    ''' </summary>
    Private mRestrictingObject As SubPDU
    ''' <summary>
    ''' Both are created empty in the constructor, and parsing assigns only their Value.
    ''' </summary>
    Private mFromValue As Data
    Private mToValue As Data
    Private mSelectedValues As List(Of CaptureObject)

    Public Property RestrictingObject() As SubPDU
        Get
            Return mRestrictingObject
        End Get
        Set(ByVal value As SubPDU)
            mRestrictingObject = value
        End Set
    End Property
    Public ReadOnly Property FromValue() As Data
        Get
            Return mFromValue
        End Get
    End Property
    Public ReadOnly Property ToValue() As Data
        Get
            Return mToValue
        End Get
    End Property
    Public ReadOnly Property SelectedValues() As List(Of CaptureObject)
        Get
            Return mSelectedValues
        End Get
    End Property
    Public Sub New()
        MyBase.New(SubPduType.RangeDescriptor)
        mFromValue = New Data
        mToValue = New Data
        mSelectedValues = New List(Of CaptureObject)
    End Sub
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Dim dt As New Data(bytes)
        If dt.Type = Data.DataType.SequenceStructure Then
            Dim seq As SequenceStructure = CType(dt.GetValue, SequenceStructure)
            If seq.Elements.Count = 4 Then
                If seq.Elements(0).Type = Data.DataType.SequenceStructure Then
                    ' The restricting object is rebuilt by encoding the parsed structure again and
                    ' parsing that as a CaptureObject.
                    mRestrictingObject = New CaptureObject(CType(seq.Elements(0).Value, SequenceStructure).Bytes)
                Else
                    Throw New PduException("RangeDescriptor - Bad Element 1 Data Type: " & seq.Elements(0).Type.ToString)
                End If
                ' The from and to values are taken as they are, with no type check, so any data
                ' type is accepted here.
                mFromValue.Value = seq.Elements(1).Value
                mToValue.Value = seq.Elements(2).Value
                If seq.Elements(3).Type = Data.DataType.SequenceArray Then
                    mSelectedValues.Clear()
                    ' Each array entry is cast to SequenceStructure. An entry of another type
                    ' raises an invalid cast rather than PduException.
                    For Each d As Data In CType(seq.Elements(3).Value, SequenceArray).Elements
                        Dim capture As New CaptureObject(CType(d.Value, SequenceStructure).Bytes)
                        mSelectedValues.Add(capture)
                    Next
                Else
                    Throw New PduException("RangeDescriptor - Bad Element 4 Data Type: " & seq.Elements(3).Type.ToString)
                End If
            Else
                Throw New PduException("RangeDescriptor - Incorrect Element Count (4): " & seq.Elements.Count)
            End If
            seq = Nothing
        Else
            Throw New PduException("RangeDescriptor - Bad Data Type - not Structure: " & bytes(0))
        End If
    End Sub

    Private Function getData() As Data
        Dim dt As New Data
        Dim seq As New SequenceStructure
        Dim seqDt As Data
        ' Without a restricting object, the first element is written as a null data value so the
        ' structure keeps four elements.
        If mRestrictingObject Is Nothing Then
            Dim nullData As New NullData
            seqDt = New Data
            seqDt.Value = nullData
        Else
            seqDt = New Data
            seqDt.Type = Data.DataType.SequenceStructure
            ' Wraps the restricting object's Bytes again as a SequenceStructure, matching the
            ' structure body that CaptureObject.Bytes produces.
            seqDt.Value = New SequenceStructure(mRestrictingObject.Bytes)
        End If
        seq.Elements.Add(seqDt)
        seq.Elements.Add(mFromValue)
        seq.Elements.Add(mToValue)
        seqDt = New Data
        seqDt.Type = Data.DataType.SequenceArray
        Dim seqArr As New SequenceArray
        ' Example: two selected capture objects give a fourth element that is an array of two
        ' structures; an empty list gives an empty array.
        For Each co As CaptureObject In mSelectedValues
            Dim dts As New Data
            dts.Type = Data.DataType.SequenceStructure
            dts.Value = New SequenceStructure(co.Bytes)
            seqArr.Elements.Add(dts)
        Next
        seqDt.Value = seqArr
        seq.Elements.Add(seqDt)
        dt.Type = Data.DataType.SequenceStructure
        dt.Value = seq
        Return dt
    End Function
    Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
        Get
            Return getData.Bytes
        End Get
    End Property
    Public Overrides Function ToString() As String
        Return getData.ToString
    End Function

    Public Overrides Function GetValue() As Object
        Return getData()
    End Function
End Class
End Namespace
