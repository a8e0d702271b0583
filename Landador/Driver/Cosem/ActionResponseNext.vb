' Holds a next-block response made of an invoke-id/priority byte and a 32-bit block number. It
' mirrors ActionRequestNext field for field but is tagged with SubPduType.ActionResponseNext. The
' list constructor consumes the fields in wire order, and Bytes and ToString present them in the
' same order.
Imports Landador.Risorse

Namespace Driver.Cosem

    Friend Class ActionResponseNext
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

        ''' <summary>
        ''' The block number travels as a TypeUnsigned32, so its encoding comes from that type's
        ''' Bytes.
        ''' </summary>
        Private mBlockNumber As TypeUnsigned32
        Public Property BlockNumber() As TypeUnsigned32
            Set(ByVal Value As TypeUnsigned32)
                mBlockNumber = Value
            End Set
            Get
                Return mBlockNumber
            End Get
        End Property

#End Region

#Region " Costruttori "

        Public Sub New()

            MyBase.New(SubPduType.ActionResponseNext)

        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))

            Me.New()

            ' The invoke byte is taken first, which leaves the block number at the head of the
            ' list for TypeUnsigned32.
            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)
            mBlockNumber = New TypeUnsigned32(bytes)

        End Sub

#End Region

#Region " Proprieta' "

        ''' <summary>
        ''' Produces the invoke byte followed by the block number's own encoding, the order the list
        ''' constructor reads them in.
        ''' </summary>
        Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
            Get
                Dim retList As New List(Of Byte)
                retList.AddRange(mInvokeIdAndPriority.Bytes)
                retList.AddRange(mBlockNumber.Bytes)
                Return retList
            End Get
        End Property

#End Region

#Region " Metodi Pubblici "

        ''' <summary>
        ''' No single value to expose; callers use BlockNumber.
        ''' </summary>
        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

#End Region

#Region " Metodi Privati "

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(MemberToString(TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
            sb.AppendLine(MemberToString(TestiApp.BlockNumber, mBlockNumber))
            Return sb.ToString()
        End Function

#End Region

    End Class

End Namespace
