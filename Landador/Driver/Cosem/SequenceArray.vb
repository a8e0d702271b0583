Imports System.Text

Namespace Driver.Cosem
    Public Class SequenceArray : Inherits SubPDU

#Region " Constructors "

        ''' <summary>
        ''' Created at declaration, so the list exists even for the parameterless constructor.
        ''' </summary>
        Protected mElements As New List(Of Data)


        Public Sub New()
            MyBase.New(SubPduType.SequenceArray)
        End Sub

        ''' <summary>
        ''' Reads the element count, then decodes that many Data items in order. Each item consumes
        ''' its own bytes from the same list, so the list ends just past the array. A count of 0
        ''' leaves the list empty.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            Dim totElementi As Integer = DecodeVarLengthUnsignedInteger(bytes)
            mElements.Clear()
            For i As Integer = 0 To totElementi - 1
                mElements.Add(New Data(bytes))
            Next
        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' Returns the live list, so adding or removing items changes what Bytes encodes.
        ''' </summary>
        Public ReadOnly Property Elements() As List(Of Data)
            Get
                Return mElements
            End Get
        End Property

        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Dim res As New List(Of Byte)
                With res
                    ' The element count comes first, then each element's encoding in list order.
                    .AddRange(EncodeVarLengthUnsignedInteger(mElements.Count))
                    For i As Integer = 0 To mElements.Count - 1
                        Dim elementBytes As List(Of Byte) = mElements(i).Bytes
                        .AddRange(elementBytes)
                    Next
                End With
                Return res
            End Get
        End Property

#End Region

#Region " Methods "

        Public Overrides Function ToString() As String
            Dim sb As New StringBuilder
            ' After the header line with the count, every element but the last ends with a
            ' newline. The last one is appended without a newline so the text does not end in a
            ' blank line. When the loop finishes, i equals Count - 1, and with a single element
            ' the loop body never runs and i stays 0.
            sb.AppendLine(mElements.Count & Risorse.TestiApp.Elements)
            If mElements.Count > 0 Then
                Dim i As Integer
                For i = 0 To mElements.Count - 2
                    sb.AppendLine(Indent(MemberToString(Risorse.TestiApp.Element, i + 1)))
                    sb.AppendLine(Indent(Indent(mElements(i).ToString)))
                Next
                sb.AppendLine(Indent(MemberToString(Risorse.TestiApp.Element, i + 1)))
                sb.Append(Indent(Indent(mElements(i).ToString)))
            End If
            Return sb.ToString
        End Function

        Public Overrides Function GetValue() As Object
            ' Upper bound Count - 1 gives an empty array when there are no elements. Each slot
            ' holds the inner value of its element.
            Dim res(mElements.Count - 1) As Object
            For i As Integer = 0 To mElements.Count - 1
                res(i) = mElements(i).Value.GetValue
            Next
            Return res
        End Function

#End Region

        Public Overrides ReadOnly Property ValueToString As String
            Get
                ' Two elements "1" and "2" first build "[1,2,", the trailing comma is cut off, and
                ' the result is "[1,2]". No elements give "[]".
                Dim res As String = "["
                For i As Integer = 0 To mElements.Count - 1
                    res &= mElements(i).Value.ValueToString & ","
                Next
                If mElements.Count > 0 Then
                    res = res.Substring(0, res.Length - 1)
                End If
                res &= "]"
                Return res
            End Get
        End Property

    End Class
End Namespace
