' Represents the response to the last data block of a multi-attribute set request, made of an
' invoke id and priority, a list of data access results, and the 32-bit unsigned block number.
' Parsing consumes the three from the front of a shared list in that order, and Bytes emits them
' in the same order.
Namespace Driver.Cosem

    Friend Class SetResponseForLastDataBlockWithList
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

        Private mBlockNumber As TypeUnsigned32
        Public Property BlockNumber() As TypeUnsigned32
            Get
                Return mBlockNumber
            End Get
            Set(value As TypeUnsigned32)
                mBlockNumber = value
            End Set
        End Property

        Public Sub New()
            MyBase.New(SubPduType.SetResponseForLastDataBlockWithList)
        End Sub

        Public Sub New(bytes As List(Of Byte))
            Me.New()
            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)
            ' The result list is read before the block number, so it must take exactly its own
            ' bytes for the number to line up.
            mResult = New ListOfDataAccessResult(bytes)
            mBlockNumber = New TypeUnsigned32(bytes)
        End Sub

        Public Overrides ReadOnly Property Bytes As List(Of Byte)
            Get
                Dim ret As New List(Of Byte)
                With ret
                    ' The invoke id, result list and block number must all be set before Bytes is
                    ' read, because a default instance leaves them Nothing.
                    .AddRange(mInvokeIdAndPriority.Bytes)
                    .AddRange(mResult.Bytes)
                    .AddRange(mBlockNumber.Bytes)
                End With
                Return ret
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(Misc.MemberToString(Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
            sb.AppendLine(Misc.AddTrattino(Risorse.TestiApp.Result))
            ' The list is printed under its own label line as indented text. It must be set, since
            ' ToString is called on it directly.
            sb.AppendLine(Misc.Indent(mResult.ToString))
            sb.AppendLine(Misc.MemberToString(Risorse.TestiApp.BlockNumber, mBlockNumber))
            Return sb.ToString
        End Function

        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

    End Class

End Namespace
