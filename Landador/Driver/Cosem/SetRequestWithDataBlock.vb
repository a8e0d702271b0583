' Represents a set request that carries only an invoke id and priority followed by a data block,
' with no attribute descriptor. The bytes constructor reads the two parts from the front of a
' shared list, and Bytes writes them back in the same order.
Namespace Driver.Cosem

    Friend Class SetRequestWithDataBlock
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

        Private mDataBlock As DataBlockSA
        Public Property DataBlock() As DataBlockSA
            Get
                Return mDataBlock
            End Get
            Set(Value As DataBlockSA)
                mDataBlock = Value
            End Set
        End Property

        Public Sub New()
            MyBase.New(SubPduType.SetRequestWithDataBlock)
        End Sub

        Public Sub New(bytes As List(Of Byte))
            Me.New()
            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)
            ' Everything after the invoke id belongs to the data block, so it is parsed straight
            ' away with no flag byte in between.
            mDataBlock = New DataBlockSA(bytes)

        End Sub

        Public Overrides ReadOnly Property Bytes As List(Of Byte)
            Get
                Dim ret As New List(Of Byte)
                With ret
                    ' Both parts must be set before Bytes is read, because a default instance
                    ' leaves them Nothing.
                    .AddRange(mInvokeIdAndPriority.Bytes)
                    .AddRange(mDataBlock.Bytes)
                End With
                Return ret
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(Misc.MemberToString(Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
            sb.AppendLine(Misc.MemberToString("DataBlock", mDataBlock))
            Return sb.ToString
        End Function

        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

    End Class

End Namespace
