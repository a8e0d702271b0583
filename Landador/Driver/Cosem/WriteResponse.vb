' Encodes and decodes a write response as a counted list of single write results. Parsing passes
' the list through GetBytesDecrypted, then reads a variable-length count and that many
' SingleWriteResponse items. Bytes writes the count and each item, then passes the list to
' GetBytesCrypted; no type byte is added here.
Imports System.Text

Namespace Driver.Cosem
Class WriteResponse
    Inherits PDU

    Protected mElements As New List(Of SingleWriteResponse)

    Public Sub New(ByVal disp As Dispositivo)
        MyBase.New(disp)
        mType = PduType.WriteResponse
    End Sub

    Public Sub New(ByVal disp As Dispositivo, ByVal bytes As List(Of Byte))
        Me.New(disp)

        Me.GetBytesDecrypted(bytes)

        ' numbero degli elementi
        Dim arrayCount As Integer = DecodeVarLengthUnsignedInteger(bytes)

        ' Cleared first, so a count of 0 yields an empty list.
        mElements.Clear()
        For ii As Integer = 0 To arrayCount - 1
            ' Formato element list ......................
            ' Ogni tipo ha una propria lunghezza
            mElements.Add(New SingleWriteResponse(bytes))
        Next

    End Sub

    Public ReadOnly Property Elements As List(Of SingleWriteResponse)
        Get
            Return mElements
        End Get
    End Property

    Overrides ReadOnly Property Bytes As List(Of Byte)
        Get
            Dim byteArray As New List(Of Byte)
            With byteArray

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
            .AppendLine("WriteResponse: " & mElements.Count & Landador.Risorse.TestiApp.Elements)
            Dim i As Integer = 0
            ' After the loop i is Count - 1, so the last element is printed without a trailing
            ' line break. With one element the loop is skipped and i stays 0, so at least one
            ' element is needed.
            For i = 0 To mElements.Count - 2
                .AppendLine(Misc.MemberToString(Landador.Risorse.TestiApp.Element, i + 1))
                .AppendLine(Misc.Indent(mElements(i).ToString))
            Next
            .AppendLine(Misc.MemberToString(Landador.Risorse.TestiApp.Element, i + 1))
            .Append(Misc.Indent(mElements(i).ToString))
        End With
        AddCryptedMessage(PduType.GloWriteResponse, s)
        Return s.ToString
    End Function

End Class
End Namespace
