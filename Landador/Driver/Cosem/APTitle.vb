Imports System.Xml.Serialization
Imports Landador.Utility

Namespace Driver.Cosem
Class APTitle
    Inherits OctetString

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Parsed as a plain octet string, and only its value is kept.
    ''' </summary>
    Public Sub New(ByVal bytes As List(Of Byte))
        Me.New()
        Value = New OctetString(bytes).Value
    End Sub

    Overrides Function ToString() As String
        ' An empty title prints "(null)". Otherwise the visible text is followed by BitConverter
        ' hex, for example "(41-42)". NUL bytes are left out of the text: a text box ends at the first.
        If mValue.Count = 0 Then
            Return "(null)"
        Else
            Return ValueString.Replace(vbNullChar, "") & " (" & BitConverter.ToString(Value) & ")"
        End If
    End Function

    <XmlIgnore()> _
    Public Overrides Property ValueString() As String
        Get
            ' Both directions go through a hex string.
            Return HexStrToVisibleStr(ByteArrayToHexStr(Value))
        End Get
        Set(ByVal value As String)
            Me.Value = HexStrToByteArray(VisibleStrToHexStr(value))
        End Set
    End Property

End Class
End Namespace
