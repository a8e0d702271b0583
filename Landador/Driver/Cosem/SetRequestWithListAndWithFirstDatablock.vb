' Represents a set request for several attributes whose data is sent starting with a first data
' block. It is made of an invoke id and priority, a list of attribute descriptors with selection,
' and then the first data block. The bytes constructor consumes the three parts from the front of
' a shared list in that order. Bytes concatenates them in the same order, with no flag bytes
' between them.
Namespace Driver.Cosem

    Friend Class SetRequestWithListAndWithFirstDatablock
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

        Private mAttributeDescriptorList As ListOfAttributeDescriptorWithSelection
        Public Property AttributeDescriptorList() As ListOfAttributeDescriptorWithSelection
            Get
                Return mAttributeDescriptorList
            End Get
            Set(Value As ListOfAttributeDescriptorWithSelection)
                mAttributeDescriptorList = Value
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
            MyBase.New(SubPduType.SetRequestWithListAndWithFirstDatablock)
        End Sub

        Public Sub New(bytes As List(Of Byte))
            Me.New()
            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)
            mAttributeDescriptorList = New ListOfAttributeDescriptorWithSelection(bytes)
            ' The block is read right after the descriptor list, so that list must consume exactly
            ' its own bytes for the block to start in the right place.
            mDataBlock = New DataBlockSA(bytes)
        End Sub

        Public Overrides ReadOnly Property Bytes As List(Of Byte)
            Get
                Dim ret As New List(Of Byte)
                With ret
                    ' All three parts must be set before Bytes is read, because a default instance
                    ' leaves them Nothing.
                    .AddRange(mInvokeIdAndPriority.Bytes)
                    .AddRange(mAttributeDescriptorList.Bytes)
                    .AddRange(mDataBlock.Bytes)
                End With
                Return ret
            End Get
        End Property

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(Misc.MemberToString(Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
            sb.AppendLine(Misc.MemberToString("AttributeDescriptorList", mAttributeDescriptorList))
            sb.AppendLine(Misc.MemberToString("DataBlock", mDataBlock))
            Return sb.ToString
        End Function

        Public Overrides Function GetValue() As Object
            ' Returns Nothing, as the request holds no single value.
            Return Nothing
        End Function

    End Class

End Namespace
