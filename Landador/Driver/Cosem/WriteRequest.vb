' Encodes and decodes a write request as two lists: the variable access specifications to write
' and the data values for them. Parsing passes the list through GetBytesDecrypted, then reads a
' variable-length count and that many specifications, then a second count and that many data
' items. Bytes writes the type byte followed by the same two counted lists, then passes the whole
' result to GetBytesCrypted. ToString pairs the two lists by position.
Imports System.Text

Namespace Driver.Cosem
Class WriteRequest
    Inherits PDU

    Protected mListOfVariableAccessSpecification As New List(Of VariableAccessSpecification)
    Protected mListOfData As New List(Of Data)

    Public Sub New(ByVal disp As Dispositivo)
        MyBase.New(disp)
        mType = PduType.WriteRequest
    End Sub

    Public Sub New(ByVal disp As Dispositivo, ByVal bytes As List(Of Byte))
        Me.New(disp)

        Me.GetBytesDecrypted(bytes)

        ' Decodifica la List_Of_Variable_Access_Specification
        ' numbero degli elementi
        Dim arrayCount As Integer = DecodeVarLengthUnsignedInteger(bytes)

        ' Both lists are cleared before filling. Each count is read just before its own items, so
        ' the specifications must be fully read before the data count.
        mListOfVariableAccessSpecification.Clear()
        For ii As Integer = 0 To arrayCount - 1
            ' Formato element list ......................
            ' Ogni tipo ha una propria lunghezza
            mListOfVariableAccessSpecification.Add(New VariableAccessSpecification(bytes))
        Next

        ' Decodifica la List_Of_data
        ' Numero degli elementi
        Dim arrayDataCount As Integer = DecodeVarLengthUnsignedInteger(bytes)

        mListOfData.Clear()
        For ii As Integer = 0 To arrayDataCount - 1
            ' Formato element list ......................
            ' Ogni tipo ha una propria lunghezza
            mListOfData.Add(New Data(bytes))
        Next

    End Sub

    Public ReadOnly Property ListOfVariableAccessSpecification As List(Of VariableAccessSpecification)
        Get
            Return mListOfVariableAccessSpecification
        End Get
    End Property

    Public ReadOnly Property ListOfData As List(Of Data)
        Get
            Return mListOfData
        End Get
    End Property

    Overrides ReadOnly Property Bytes As List(Of Byte)
        Get
            Dim byteArray As New List(Of Byte)
            With byteArray
                ' For example, one specification and one data item give the type byte, a count,
                ' the specification bytes, another count and the data bytes, before encryption.
                .Add(mType)

                ' Encode la List_Of_Variable_Access_Specification
                ' Numero degli elementi
                .AddRange(EncodeVarLengthUnsignedInteger(mListOfVariableAccessSpecification.Count))

                ' Formato element list ......................
                ' Ogni tipo ha una propria lunghezza
                For ii As Integer = 0 To mListOfVariableAccessSpecification.Count - 1
                    .AddRange(mListOfVariableAccessSpecification(ii).Bytes)
                Next

                ' Encode la List_Of_Data
                ' Numero degli elementi
                .AddRange(EncodeVarLengthUnsignedInteger(mListOfData.Count))

                ' Formato element list ......................
                ' Ogni tipo ha una propria lunghezza
                For ii As Integer = 0 To mListOfData.Count - 1
                    .AddRange(mListOfData(ii).Bytes)
                Next

            End With

            Me.GetBytesCrypted(byteArray)
            Return byteArray
            End Get
    End Property

    Overrides Function ToString() As String
        Dim s As New StringBuilder()

        With s
            .AppendLine("WriteRequest: " & mListOfVariableAccessSpecification.Count & Landador.Risorse.TestiApp.Elements)

            Dim i As Integer = 0
            ' Prints each specification with the data item at the same index. It expects at least
            ' one specification and a data item for each. After the loop i is Count - 1, so the
            ' last pair is printed without a trailing line break.
            For i = 0 To mListOfVariableAccessSpecification.Count - 2
                .AppendLine(Misc.MemberToString("Variable Access Specifications", i + 1))
                .AppendLine(Misc.Indent(mListOfVariableAccessSpecification(i).ToString))
                .AppendLine(Misc.MemberToString("Data", i + 1))
                .AppendLine(Misc.Indent(mListOfData(i).ToString))
            Next
            .AppendLine(Misc.MemberToString("Variable Access Specifications", i + 1))
            .AppendLine(Misc.Indent(mListOfVariableAccessSpecification(i).ToString))
            .AppendLine(Misc.MemberToString("Data", i + 1))
            .Append(Misc.Indent(mListOfData(i).ToString))
        End With
        ' Passes the listing to AddCryptedMessage with GloWriteRequest as the crypted type.
        AddCryptedMessage(PduType.GloWriteRequest, s)

        Return s.ToString
    End Function

End Class
End Namespace
