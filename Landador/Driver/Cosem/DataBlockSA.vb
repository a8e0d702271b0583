' Represents one block of a segmented transfer: a last-block flag, a 32-bit block number and the
' block's raw bytes as an OctetString. The list constructor parses those three fields from the
' shared list in that order, and Bytes writes them in the same order. The action PDUs that carry
' blocks delegate to this class for both parsing and encoding.
Namespace Driver.Cosem

    Friend Class DataBlockSA
        Inherits SubPDU

#Region " Members "

        Private mBlockNumber As TypeUnsigned32
        Public Property BlockNumber() As TypeUnsigned32
            Set(ByVal Value As TypeUnsigned32)
                mBlockNumber = Value
            End Set
            Get
                Return mBlockNumber
            End Get
        End Property

        Private mLastBlock As TypeBoolean
        Public Property LastBlock() As TypeBoolean
            Set(ByVal Value As TypeBoolean)
                mLastBlock = Value
            End Set
            Get
                Return mLastBlock
            End Get
        End Property


        Private mRowData As OctetString
        Public Property RowData() As OctetString
            Set(ByVal Value As OctetString)
                mRowData = Value
            End Set
            Get
                Return mRowData
            End Get
        End Property

#End Region

#Region " Costruttori "

        Public Sub New()

            MyBase.New(SubPduType.DataBlockSA)

        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))

            Me.New()
            ' The wire order is flag, number, data, which differs from the order of the properties
            ' and ToString; parsing must follow this order.
            mLastBlock = New TypeBoolean(bytes)
            mBlockNumber = New TypeUnsigned32(bytes)
            mRowData = New OctetString(bytes)

        End Sub

#End Region

#Region " Proprieta' "

        ''' <summary>
        ''' Mirrors the constructor's order so that encoding and parsing agree.
        ''' </summary>
        Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
            Get
                Dim retList As New List(Of Byte)
                retList.AddRange(mLastBlock.Bytes)
                retList.AddRange(mBlockNumber.Bytes)
                retList.AddRange(mRowData.Bytes)
                Return retList
            End Get
        End Property

#End Region

#Region " Metodi Pubblici "

        ''' <summary>
        ''' Composite PDU; read the three properties instead.
        ''' </summary>
        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

#End Region

#Region " Metodi Privati "

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            ' Display order only; it does not reflect the byte layout.
            sb.AppendLine(MemberToString(Risorse.TestiApp.BlockNumber, mBlockNumber))
            sb.AppendLine(MemberToString("LastBlock", mLastBlock))
            sb.AppendLine(MemberToString("RowData", mRowData))
            Return sb.ToString
        End Function

#End Region

    End Class

End Namespace
