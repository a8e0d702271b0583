' Represents a normal get request that carries an invoke id and priority, an attribute descriptor
' and an optional selective access descriptor. The bytes constructor reads these from the front of
' a shared list in that order, with a one-byte presence flag before the access part. Bytes writes
' them back in the same order with the same flag.
Namespace Driver.Cosem

    Friend Class GetRequestNormal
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

        Public Sub New()
            MyBase.New(SubPduType.GetRequestNormal)
        End Sub

        Public Sub New(bytes As List(Of Byte))
            Me.New()
            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)
            mAttributeDescriptor = New AttributeDescriptor(bytes)
            ' The presence flag must directly follow the descriptor. Any non-zero value means an
            ' access descriptor follows, and a list that ends here throws from the indexer.
            Dim b As Byte = bytes(0)
            bytes.RemoveAt(0)
            If b <> 0 Then
                mAccessSelection = New SelectiveAccessDescriptor(bytes)
            End If
        End Sub

        Public Overrides ReadOnly Property Bytes As List(Of Byte)
            Get
                Dim ret As New List(Of Byte)
                With ret
                    ' Both the invoke id and the descriptor must be set before Bytes is read,
                    ' since a default instance leaves them Nothing.
                    .AddRange(mInvokeIdAndPriority.Bytes)
                    .AddRange(mAttributeDescriptor.Bytes)
                    If mAccessSelection IsNot Nothing Then
                        ' Writes 1 rather than echoing the received flag, so a parsed flag of,
                        ' say, 5 is re-encoded as 1.
                        .Add(&H1)
                        .AddRange(mAccessSelection.Bytes)
                    Else
                        .Add(&H0)
                    End If
                End With
                Return ret
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(Misc.MemberToString("Invoke Id And Priority", mInvokeIdAndPriority))
            sb.AppendLine(Misc.MemberToString("Attribute Descriptor", mAttributeDescriptor))
            sb.AppendLine(Misc.MemberToString("Access Selection", mAccessSelection))
            Return sb.ToString
        End Function

        Public Overrides Function GetValue() As Object
            ' A request carries no result value, so there is nothing to return.
            Return Nothing
        End Function

    End Class

End Namespace
