' Encodes and decodes a read request as a list of variable access specifications. Parsing first
' passes the list through GetBytesDecrypted, then reads a variable-length count and that many
' specifications. Bytes writes the type byte, the count and each specification, then passes the
' whole list to GetBytesCrypted. ToString adds the crypted message for GloReadRequest.
Imports System.Text

Namespace Driver.Cosem
Class ReadRequest
    Inherits PDU

    Protected mElements As New List(Of VariableAccessSpecification)

    Public Sub New(ByVal disp As Dispositivo)
        MyBase.New(disp)
        mType = PduType.ReadRequest
    End Sub

    Public Sub New(ByVal disp As Dispositivo, ByVal bytes As List(Of Byte))
        Me.New(disp)

        Me.GetBytesDecrypted(bytes)

        ' numbero degli elementi
        Dim arrayCount As Integer = DecodeVarLengthUnsignedInteger(bytes)

        ' Elements are cleared before decoding, so a count of 0 leaves the list empty.
        mElements.Clear()
        For ii As Integer = 0 To arrayCount - 1
            ' Formato element list ......................
            ' Ogni tipo ha una propria lunghezza
            mElements.Add(New VariableAccessSpecification(bytes))
        Next

    End Sub

    Public ReadOnly Property Elements As List(Of VariableAccessSpecification)
        Get
            Return mElements
        End Get
    End Property

    Overrides ReadOnly Property Bytes As List(Of Byte)
        Get
            Dim byteArray As New List(Of Byte)
            With byteArray
                .Add(mType)

                ' Numero degli elementi
                .AddRange(EncodeVarLengthUnsignedInteger(mElements.Count))

                ' Formato element list ......................
                ' Ogni tipo ha una propria lunghezza
                For ii As Integer = 0 To mElements.Count - 1
                    .AddRange(mElements(ii).Bytes)
                Next

            End With

            Me.GetBytesCrypted(byteArray)
            Return byteArray
        End Get
    End Property

    Overrides Function ToString() As String
        Dim s As New StringBuilder()
        With s
            .AppendLine("ReadRequest: " & mElements.Count & Landador.Risorse.TestiApp.Elements)
            If mElements.Count > 0 Then
                Dim i As Integer = 0
                ' After this loop i is Count - 1, so the last element is printed separately
                ' without a trailing line break. With 3 elements, the loop prints those numbered 1
                ' and 2 and leaves i at 2 for the third.
                For i = 0 To mElements.Count - 2
                    .AppendLine(Misc.MemberToString(Landador.Risorse.TestiApp.Element, i + 1))
                    .AppendLine(Misc.Indent(mElements(i).ToString))
                Next
                .AppendLine(Misc.MemberToString(Landador.Risorse.TestiApp.Element, i + 1))
                .Append(Misc.Indent(mElements(i).ToString))
            End If
        End With
        AddCryptedMessage(PduType.GloReadRequest, s)
        Return s.ToString
    End Function

End Class
End Namespace
