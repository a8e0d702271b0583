' Handles the single-result action response: invoke-id/priority, an ActionResult byte, and
' optional return parameters behind a presence byte. The result is stored as a
' ListOfSingleActionResponse, but the list constructor fills it with exactly one
' SingleActionResponse. Bytes encodes only the first element. The list type is shared with
' ActionResponseWithList, but here it holds a single result.
Namespace Driver.Cosem

    Friend Class ActionResponseNormal
        Inherits SubPDU

#Region " Members "

        Private mInvokeIdAndPriority As InvokeIdAndPriority
        Public Property InvokeIdAndPriority() As InvokeIdAndPriority
            Set(ByVal Value As InvokeIdAndPriority)
                mInvokeIdAndPriority = Value
            End Set
            Get
                Return mInvokeIdAndPriority
            End Get
        End Property

        Private mResult As ListOfSingleActionResponse
        Public Property Result() As ListOfSingleActionResponse
            Set(ByVal Value As ListOfSingleActionResponse)
                mResult = Value
            End Set
            Get
                Return mResult
            End Get
        End Property

#End Region

#Region " Costruttori "

        Public Sub New()

            MyBase.New(SubPduType.ActionResponseNormal)

        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))

            Me.New()

            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)

            mResult = New ListOfSingleActionResponse()

            Dim opt As Byte

            ' The element is assembled field by field here, instead of being parsed by the list
            ' type, to match the single-result layout.
            Dim elem As New SingleActionResponse()

            ' ActionResult removes its one byte and throws PduException for a code outside its
            ' enum, for example 5.
            elem.Result = New ActionResult(bytes)

            opt = bytes(0)
            bytes.RemoveAt(0)
            ' Non-zero means return parameters follow. A zero leaves ReturnParameters as Nothing,
            ' so Bytes writes 0 back.
            If opt > 0 Then elem.ReturnParameters = New Data(bytes)

            mResult.Elements.Add(elem)

        End Sub

#End Region

#Region " Proprieta' "

        Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
            Get

                Dim retList As New List(Of Byte)

                With retList

                    .AddRange(mInvokeIdAndPriority.Bytes)
                    ' Only Elements(0) is encoded, so further elements added through Result are
                    ' not written, and an empty list makes this indexing throw.
                    .AddRange(mResult.Elements(0).Result.Bytes)
                    If mResult.Elements(0).ReturnParameters IsNot Nothing Then
                        .Add(1)
                        .AddRange(mResult.Elements(0).ReturnParameters.Bytes)
                    Else
                        .Add(0)
                    End If

                End With

                Return retList

            End Get
        End Property

#End Region

#Region " Metodi Privati "

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(MemberToString(Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
            ' Uses the label-less MemberToString overload, unlike the other lines that pass a
            ' TestiApp label.
            sb.AppendLine(MemberToString(mResult))
            Return sb.ToString()
        End Function

#End Region

#Region " Metodi pubblici "

        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
