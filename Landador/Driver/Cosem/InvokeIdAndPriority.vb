' Packs the invoke id, service class and priority of a request into one byte, stored whole in
' mValue. InvokeID reads and writes its low four bits, while ServiceClass and Priority get and set
' bit indexes 6 and 7 through Converter. The list constructor takes one byte as is, and Bytes
' returns it as a one-byte list. ToString decodes the parts and adds the raw value in decimal and
' hex.
Imports Landador.Extensions
Imports Landador.Utils

Namespace Driver.Cosem

    Public Class InvokeIdAndPriority
        Inherits SubPDU

#Region " Members "

        Private mValue As Byte
        Public Property Value() As Byte
            Set(ByVal value As Byte)
                mValue = value
            End Set
            Get
                Return mValue
            End Get
        End Property

#End Region

#Region " Costruttori "

        Public Sub New()
            MyBase.New(SubPduType.InvokeIdAndPriority)
        End Sub

        ''' <summary>
        ''' Starts from a zero byte and sets each part through its property, so an invokeId outside
        ''' 0 to 15 throws PduException.
        ''' </summary>
        Public Sub New(ByVal invokeId As Integer, ByVal priority As Boolean, ByVal serviceClass As Boolean)

            Me.New()
            Me.InvokeID = invokeId
            Me.Priority = priority
            Me.ServiceClass = serviceClass

        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            ' Stored without validation: any byte is accepted, and the properties decode it on
            ' demand.
            Dim val As Byte = bytes(0)
            bytes.RemoveAt(0)
            mValue = val
        End Sub

#End Region

#Region " Proprieta' "

        Public Overrides ReadOnly Property Bytes() As List(Of Byte)
            Get
                Return New List(Of Byte)(New Byte() {mValue})
            End Get
        End Property

        Public Overrides Function ToString() As String

            Dim retString As String = "InvokeID = " & Me.InvokeID.ToString & " - Service Class = "

            If Me.ServiceClass Then
                retString &= "Confirmed"
            Else
                retString &= "Unconfirmed"
            End If

            retString &= " - Priority = "

            If Me.Priority Then
                retString &= "High"
            Else
                retString &= "Normal"
            End If

            ' Example: a raw value of 197 ends the text with "197 (0xC5)".
            retString &= " - " & mValue.ToString & " (0x" & mValue.ToString("X2") & ")"

            Return retString

        End Function

        Public Overrides Function GetValue() As Object
            Return mValue
        End Function

        Public Property InvokeID() As Integer
            Set(ByVal Value As Integer)
                If Value < 0 OrElse Value > 15 Then Throw New PduException("InvokeID: illegal value " & Value.ToString)
                ' And binds tighter than Or, so this keeps the upper four bits and replaces the
                ' lower four: mValue &HC3 with Value 5 gives &HC0 Or 5 = &HC5.
                mValue = CByte(mValue And &HF0 Or Value And &HF)
            End Set
            Get
                ' Masks to the low nibble, so the result is always 0 to 15 whatever the other bits
                ' hold.
                Return mValue And &HF
            End Get
        End Property

        Public Property ServiceClass() As Boolean
            Set(ByVal Value As Boolean)
                ' ToString reports this bit as Confirmed when set and Unconfirmed when clear.
                Converter.SetBit(mValue, 6, Value)
            End Set
            Get
                Return Converter.GetBit(mValue, 6)
            End Get
        End Property

        Public Property Priority() As Boolean
            Set(ByVal Value As Boolean)
                ' ToString shows this bit as High when set and Normal when clear.
                Converter.SetBit(mValue, 7, Value)
            End Set
            Get
                Return Converter.GetBit(mValue, 7)
            End Get
        End Property

#End Region

    End Class

End Namespace
