' Holds a read response as a list of GetDataResult elements, decoded from received bytes or
' encoded for sending. The plain layout is the type byte, the element count and the elements, with
' ciphering applied around it by the base PDU's GetBytesDecrypted and GetBytesCrypted.
Imports Landador.Risorse

Namespace Driver.Cosem
    Class ReadResponse
        Inherits PDU
        Protected mElements As New List(Of GetDataResult)

        Public Sub New(ByVal disp As Dispositivo)
            MyBase.New(disp)
            mType = PduType.ReadResponse
        End Sub

        Public Sub New(ByVal disp As Dispositivo, ByVal bytes As List(Of Byte))
            Me.New(disp)
            ' Decryption runs first, and the count and elements are then read from the list it
            ' leaves.
            GetBytesDecrypted(bytes)
            Dim count As Integer
            count = Misc.DecodeVarLengthUnsignedInteger(bytes)
            mElements.Clear()
            ' Each GetDataResult removes its own bytes from the list. The loop stops early when
            ' the list runs out, so a count of 5 with data for only 2 yields 2 elements.
            For i = 0 To count - 1
                mElements.Add(New GetDataResult(bytes))
                If bytes.Count = 0 Then Exit For
            Next

        End Sub

        Public ReadOnly Property Elements() As List(Of GetDataResult)
            Get
                Return mElements
            End Get
        End Property

        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Bytes = New List(Of Byte)
                With Bytes
                    .Add(mType)
                    .AddRange(Misc.EncodeVarLengthUnsignedInteger(mElements.Count))
                    For i = 0 To mElements.Count - 1
                        .AddRange(mElements(i).Bytes)
                    Next
                End With
                ' The type, the count and all elements are assembled first, then passed through
                ' GetBytesCrypted as one block.
                GetBytesCrypted(Bytes)
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            With sb
                .AppendLine("ReadResponse: " & mElements.Count & TestiApp.Elements)
                If mElements.Count > 0 Then
                    Dim i As Integer
                    ' Every element but the last ends with a newline, and the last is appended
                    ' without one. Because i is declared outside the loop, it holds Count - 1
                    ' afterwards: 2 for three elements, and 0 for one element, since the loop body
                    ' then never runs.
                    For i = 0 To mElements.Count - 2
                        .AppendLine(Misc.MemberToString(TestiApp.Element, i + 1))
                        .AppendLine(Misc.Indent(mElements(i).ToString))
                    Next
                    .AppendLine(Misc.MemberToString(TestiApp.Element, i + 1))
                    .Append(Misc.Indent(mElements(i).ToString))
                End If
            End With

            ' GloReadResponse is passed as the ciphered type code that matches this PDU.
            AddCryptedMessage(PduType.GloReadResponse, sb)

            Return sb.ToString
        End Function

    End Class
End Namespace
