' Represents the response to a set request for several attributes, made of an invoke id and
' priority followed by a list of data access results. The bytes constructor reads both from the
' front of a shared list. Bytes writes them back in that order, with nothing between them.
Namespace Driver.Cosem

    Friend Class SetResponseWithList
        Inherits SubPDU

        Private mInvokeIdAndPriority As InvokeIdAndPriority
        Public Property InvokeIdAndPriority() As InvokeIdAndPriority
            Get
                Return mInvokeIdAndPriority
            End Get
            Set(value As InvokeIdAndPriority)
                mInvokeIdAndPriority = value
            End Set
        End Property

        Private mResult As ListOfDataAccessResult
        Public Property Result() As ListOfDataAccessResult
            Get
                Return mResult
            End Get
            Set(value As ListOfDataAccessResult)
                mResult = value
            End Set
        End Property

        Public Sub New()
            MyBase.New(SubPduType.SetResponseWithList)
        End Sub

        Public Sub New(bytes As List(Of Byte))
            Me.New()
            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)
            mResult = New ListOfDataAccessResult(bytes)
        End Sub

        Public Overrides ReadOnly Property Bytes As List(Of Byte)
            Get
                Dim ret As New List(Of Byte)
                With ret
                    ' Both fields must be set before Bytes is read, because a default instance
                    ' leaves them Nothing.
                    .AddRange(mInvokeIdAndPriority.Bytes)
                    .AddRange(mResult.Bytes)
                End With
                Return ret
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(Misc.MemberToString(Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
            ' The result list is printed under a label line as indented text. It must not be
            ' Nothing, because its ToString is called directly.
            sb.AppendLine(Misc.AddTrattino(Risorse.TestiApp.Result))
            sb.AppendLine(Misc.Indent(mResult.ToString))
            Return sb.ToString
        End Function

        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

    End Class

End Namespace
