' Encodes the first action request of a block-wise transfer, which names the method once and then
' carries the first data block. Its fields are invoke-id/priority, method descriptor and a
' DataBlockSA. Unlike ActionRequestNormal it has no presence byte, because the block is always
' parsed and always written. Parsing and Bytes walk the fields in that same order.
Namespace Driver.Cosem

    Friend Class ActionRequestWithFirstBlock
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

        Private mMethodDescriptor As MethodDescriptor
        Public Property MethodDescriptor() As MethodDescriptor
            Set(ByVal Value As MethodDescriptor)
                mMethodDescriptor = Value
            End Set
            Get
                Return mMethodDescriptor
            End Get
        End Property

        ''' <summary>
        ''' Holds the first data block. ActionRequestWithBlock carries a block without a method
        ''' descriptor.
        ''' </summary>
        Private mBlock As DataBlockSA
        Public Property Block() As DataBlockSA
            Set(ByVal Value As DataBlockSA)
                mBlock = Value
            End Set
            Get
                Return mBlock
            End Get
        End Property

#End Region

#Region " Costruttori "

        Public Sub New()

            MyBase.New(SubPduType.ActionRequestWithFirstBlock)

        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))

            Me.New()

            ' Each parser takes its field from the front of the list, so swapping these three
            ' lines would misread the stream.
            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)
            mMethodDescriptor = New MethodDescriptor(bytes)
            mBlock = New DataBlockSA(bytes)

        End Sub

#End Region

#Region " Proprieta' "

        ''' <summary>
        ''' The output order mirrors the constructor, so a parsed instance re-encodes in the layout
        ''' it was read from.
        ''' </summary>
        Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
            Get
                Dim retList As New List(Of Byte)
                retList.AddRange(mInvokeIdAndPriority.Bytes)
                retList.AddRange(mMethodDescriptor.Bytes)
                retList.AddRange(mBlock.Bytes)
                Return retList
            End Get
        End Property

#End Region

#Region " Metodi Privati "

        Public Overrides Function ToString() As String

            Dim sb As New Text.StringBuilder

            sb.AppendLine(MemberToString("Invoke Id And Priority", mInvokeIdAndPriority))
            sb.AppendLine(MemberToString("Method Descriptor", mMethodDescriptor))
            sb.AppendLine(MemberToString("Block", mBlock))

            Return sb.ToString

        End Function

#End Region

#Region " Metodi Pubblici "

        ''' <summary>
        ''' Composite PDU; GetValue yields Nothing, and callers use the three properties.
        ''' </summary>
        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
