' Represents the set request that sends the first data block. It is made of an invoke id and
' priority, the target attribute descriptor, an optional selective access descriptor behind a
' one-byte flag, and the block itself. Parsing consumes a shared byte list from the front in
' exactly that order, and Bytes writes the same sequence. The field order and the flag must
' therefore stay in step between the two.
Imports Landador.Extensions

Namespace Driver.Cosem

    Friend Class SetRequestWithFirstDataBlock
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

        Private mAttributeDescriptor As AttributeDescriptor
        Public Property AttributeDescriptor() As AttributeDescriptor
            Get
                Return mAttributeDescriptor
            End Get
            Set(Value As AttributeDescriptor)
                mAttributeDescriptor = Value
            End Set
        End Property

        Private mAccessSelection As SelectiveAccessDescriptor
        Public Property AccessSelection() As SelectiveAccessDescriptor
            Get
                Return mAccessSelection
            End Get
            Set(Value As SelectiveAccessDescriptor)
                mAccessSelection = Value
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
            MyBase.New(SubPduType.SetRequestWithFirstDataBlock)
        End Sub

        Public Sub New(bytes As List(Of Byte))
            Me.New()
            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)
            mAttributeDescriptor = New AttributeDescriptor(bytes)
            ' This flag byte follows the descriptor. Any non-zero value means an access descriptor
            ' follows, and zero means the data block starts at the next byte.
            Dim b As Byte = bytes(0)
            bytes.RemoveAt(0)
            If b <> 0 Then
                mAccessSelection = New SelectiveAccessDescriptor(bytes)
            End If
            ' The block is read last, after the optional access part, so the flag decides where
            ' the block begins.
            mDataBlock = New DataBlockSA(bytes)
        End Sub

        Public Overrides ReadOnly Property Bytes As List(Of Byte)
            Get
                Dim ret As New List(Of Byte)
                With ret
                    ' The invoke id, descriptor and data block must all be set before Bytes is
                    ' read, because a default instance leaves them Nothing.
                    .AddRange(mInvokeIdAndPriority.Bytes)
                    .AddRange(mAttributeDescriptor.Bytes)
                    If mAccessSelection IsNot Nothing Then
                        ' A present access part is always flagged as 1, so a received flag such as
                        ' 7 is re-encoded as 1.
                        .Add(&H1)
                        .AddRange(mAccessSelection.Bytes)
                    Else
                        .Add(&H0)
                    End If
                    .AddRange(mDataBlock.Bytes)
                End With
                Return ret
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(Misc.MemberToString(Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
            sb.AppendLine(Misc.MemberToString("AttributeDescriptor", mAttributeDescriptor))
            sb.AppendLine(Misc.MemberToString("AccessSelection", mAccessSelection))
            sb.AppendLine(Misc.MemberToString("DataBlock", mDataBlock))
            Return sb.ToString
        End Function

        Public Overrides Function GetValue() As Object
            ' A request holds no single value to return.
            Return Nothing
        End Function

    End Class

End Namespace
