Imports System.Text

Namespace Driver.Cosem
    ''' <summary>
    ''' Password or challenge of the association: the length, then the bytes.
    ''' </summary>
    Friend Class AuthenticationValue
        Inherits OctetString

        Public Sub New()
            MyBase.New()
            mSubPduType = SubPduType.AuthenticationValue
        End Sub

        ''' <summary>
        ''' A low-security password, taken as ASCII text.
        ''' </summary>
        Public Sub New(ByVal value As String)
            Me.New()
            Me.Value = Encoding.ASCII.GetBytes(value)
        End Sub

        Public Sub New(ByVal bytes As List(Of Byte))
            MyBase.New(bytes)
            mSubPduType = SubPduType.AuthenticationValue
        End Sub
    End Class
End Namespace
