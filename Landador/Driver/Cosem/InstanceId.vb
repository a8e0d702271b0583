' Holds a six-byte identifier as an OctetString whose encoding is the raw bytes alone. Its text
' adds a decimal form and a description looked up from the application's OBIS configuration.
Imports Landador.Driver.Cosem

Namespace Driver.Cosem

    Public Class InstanceId
        Inherits OctetString

        'mValue byte(0-5)

        Public Sub New()
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            Me.New()
            ' Parses through an OctetString with a length argument of 6 and keeps only its value
            ' bytes.
            Value = New OctetString(bytes, 6).Value
        End Sub

        Public Sub New(ByVal bos As OctetString)
            Me.New()
            Value = bos.Value
        End Sub

        Public Overrides Function ToString() As String
            Return MyBase.ToString & " (" & Misc.ByteArrayToDecStr(Value) & ") - " & Landador.modMain.LandadorApplication.ConfigObis.ObisCodes.GetObisDescription(Me)
        End Function

        <Xml.Serialization.XmlIgnore>
        Public Overrides ReadOnly Property Bytes As List(Of Byte)
            Get
                Dim ret As New List(Of Byte)
                With ret
                    ' No tag or length precedes the bytes here, so the result is just the stored
                    ' value.
                    .AddRange(mValue)
                End With

                Return ret
            End Get
        End Property

    End Class

End Namespace
