Imports System.Text
Imports System.Xml.Serialization

Namespace Driver.Cosem
    Friend Class CosemException : Inherits Exception

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

    End Class

    Friend Class BerPDU

        Private mPDU As PDU
        Public Property PDU As PDU
            Get
                Return mPDU
            End Get
            Set(value As PDU)
                mPDU = value
            End Set
        End Property


        Public Sub New()
        End Sub

        Public Sub New(ByVal pdu As PDU)
            mPDU = pdu
        End Sub

        ''' <summary>
        ''' Reads the length prefix with DecodeVarLengthUnsignedInteger, then lets PDU.GetFromBytes
        ''' build the PDU from the same list, passing disp on to it.
        ''' </summary>
        Public Sub New(ByVal bytes As List(Of Byte), disp As Dispositivo)
            Dim pduLength As Integer = DecodeVarLengthUnsignedInteger(bytes)
            mPDU = Cosem.PDU.GetFromBytes(bytes, disp)
        End Sub


        ''' <summary>
        ''' mPDU must be set before this is read; unlike ToString, there is no Nothing check here.
        ''' </summary>
        Public ReadOnly Property Bytes() As List(Of Byte)
            Get
                Dim res As New List(Of Byte)
                Dim pduBytes As List(Of Byte)
                With res
                    pduBytes = mPDU.Bytes
                    .AddRange(pduBytes)
                    ' The body is encoded first so that its size is known, and then the encoded
                    ' size is inserted at index 0. For example, a 5-byte PDU gives the prefix for
                    ' 5 followed by those 5 bytes.
                    .InsertRange(0, EncodeVarLengthUnsignedInteger(pduBytes.Count))
                End With
                Return res
            End Get
        End Property


        ''' <summary>
        ''' Gives "Empty" when no PDU is held. Otherwise it gives the PDU's type name on one line
        ''' and its own text indented below.
        ''' </summary>
        Public Overrides Function ToString() As String
            If mPDU Is Nothing Then
                Return "Empty"
            End If
            Dim sb As New StringBuilder
            sb.AppendLine(mPDU.GetType.Name)
            sb.Append(Indent(mPDU.ToString))
            Return sb.ToString
        End Function

    End Class
End Namespace
