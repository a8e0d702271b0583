' Wraps an action response carried in blocks: the invoke-id/priority byte followed by a
' DataBlockSA, exposed under the name Result. The list constructor consumes both fields from the
' shared list in that order, and Bytes concatenates their encodings the same way. ToString labels
' both fields with TestiApp resource strings.
Namespace Driver.Cosem

    Friend Class ActionResponseWithBlock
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
        ''' Despite the name, this holds a DataBlockSA rather than an ActionResult.
        ''' </summary>
        Private mResult As DataBlockSA
        Public Property Result() As DataBlockSA
            Set(ByVal Value As DataBlockSA)
                mResult = Value
            End Set
            Get
                Return mResult
            End Get
        End Property

#End Region

#Region " Costruttori "

        Public Sub New()

            MyBase.New(SubPduType.ActionResponseWithBlock)

        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))

            Me.New()

            ' The invoke byte is removed first, so DataBlockSA starts reading at its last-block
            ' flag.
            mInvokeIdAndPriority = New InvokeIdAndPriority(bytes)
            mResult = New DataBlockSA(bytes)

        End Sub

#End Region

#Region " Proprieta' "

        Public Overrides ReadOnly Property Bytes() As System.Collections.Generic.List(Of Byte)
            Get
                ' Both fields must be set before encoding; a default-constructed instance throws
                ' here.
                Dim retList As New List(Of Byte)
                retList.AddRange(mInvokeIdAndPriority.Bytes)
                retList.AddRange(mResult.Bytes)
                Return retList
            End Get
        End Property

#End Region

#Region " Metodi Privati "

        Public Overrides Function ToString() As String
            Dim sb As New Text.StringBuilder
            sb.AppendLine(MemberToString(Risorse.TestiApp.InvokeIdAndPriority, mInvokeIdAndPriority))
            sb.AppendLine(MemberToString(Risorse.TestiApp.Result, mResult))
            Return sb.ToString()
        End Function

#End Region

#Region " Metodi pubblici "

        ''' <summary>
        ''' Composite PDU, so there is no single value to return.
        ''' </summary>
        Public Overrides Function GetValue() As Object
            Return Nothing
        End Function

#End Region

    End Class

End Namespace
