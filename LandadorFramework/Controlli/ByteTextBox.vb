Imports System.ComponentModel
Imports System.Text

Namespace Controlli

    ''' <summary>
    ''' A TextBox for a byte string written in hex. Only hex digits and separators can be typed;
    ''' ByteValue reads every pair of hex digits (a last single digit is not a byte yet) and writes
    ''' the bytes as hex, separated by a space when AddSeparator is set.
    ''' </summary>
    Public Class ByteTextBox
        Inherits TextBox

        <DefaultValue(False)>
        Public Property AddSeparator As Boolean

        <Browsable(False)>
        Public Property ByteValue As Byte()
            Get
                Dim digits As New StringBuilder()
                For Each c As Char In Text
                    If Uri.IsHexDigit(c) Then digits.Append(c)
                Next
                Dim b(digits.Length \ 2 - 1) As Byte
                For i As Integer = 0 To b.Length - 1
                    b(i) = Convert.ToByte(digits.ToString(i * 2, 2), 16)
                Next
                Return b
            End Get
            Set(ByVal value As Byte())
                Dim sep As String = If(AddSeparator, " ", String.Empty)
                Text = If(value Is Nothing, String.Empty, String.Join(sep, value.Select(Function(x) x.ToString("X2"))))
            End Set
        End Property

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If Not (Uri.IsHexDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse e.KeyChar = " "c OrElse e.KeyChar = "-"c) Then
                e.Handled = True
            End If
            MyBase.OnKeyPress(e)
        End Sub

    End Class

End Namespace
