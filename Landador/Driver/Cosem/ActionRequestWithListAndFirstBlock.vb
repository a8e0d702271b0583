' Starts a block-wise action on several methods. It carries the invoke-id/priority byte, the list
' of method descriptors and the first DataBlockSA. The list constructor reads these three from a
' shared byte list in that order, and Bytes concatenates their encodings in the same order.
' ToString shows each part, taking the invoke-id label from the TestiApp resources.
Namespace Driver.Cosem

    Friend Class ActionRequestWithListAndFirstBlock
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

        Private mMethodDescriptorList As ListOfMethodDescriptor
        Public Property MethodDescriptorList() As ListOfMethodDescriptor
            Set(ByVal Value As ListOfMethodDescriptor)
                mMethodDescriptorList = Value
            End Set
            Get
                Return mMethodDescriptorList
            End Get
        End Property

        ''' <summary>
        ''' The first data block of the transfer; no separate invocation parameters field exists in
        ''' this PDU.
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

            MyBase.New(SubPduType.ActionRequestWithListAndFirstBlock)

        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))

            Me.New()

            ' The three parsers share one list and each reads where the previous one stopped, so
            ' this call order is the wire order.
            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)
            mMethodDescriptorList = New ListOfMethodDescriptor(bytes)
            mBlock = New DataBlockSA(bytes)

        End Sub

#End Region

#Region " Proprieta' "

        Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
            Get
                ' All three fields must be set; a Nothing field makes the corresponding .Bytes
                ' access throw.
                Dim retList As New List(Of Byte)
                retList.AddRange(mInvokeIdAndPriority.Bytes)
                retList.AddRange(mMethodDescriptorList.Bytes)
                retList.AddRange(mBlock.Bytes)
                Return retList
            End Get
        End Property

#End Region

#Region " Metodi Privati "

        Public Overrides Function ToString() As String

            Dim sb As New Text.StringBuilder

            ' Uses the qualified Risorse path because this file has no Imports for that namespace.
            sb.AppendLine(MemberToString(Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
            sb.AppendLine(MemberToString("MethodDescriptorList", mMethodDescriptorList))
            sb.AppendLine(MemberToString("Block", mBlock))

            Return sb.ToString

        End Function

#End Region

#Region " Metodi Pubblici "

        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
