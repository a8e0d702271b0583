Namespace Controlli

    ''' <summary>
    ''' A NumericUpDown that reads its value as an integer type and takes a value clamped to its range.
    ''' </summary>
    Public Class NumericUpDownEx
        Inherits NumericUpDown

        ''' <summary>
        ''' The forms give no Maximum to the boxes of addresses, times and sizes: they take any
        ''' UInteger (NumericUpDown's own default stops at 100).
        ''' </summary>
        Public Sub New()
            Maximum = UInteger.MaxValue
        End Sub

        ''' <summary>
        ''' The forms put a value in by setting Text. .NET's Value then parses that text; Mono's keeps
        ''' the old value, so the text is parsed here.
        ''' </summary>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                ParseEditText()
            End Set
        End Property

        Public ReadOnly Property IntegerValue As Integer
            Get
                Return CInt(Value)
            End Get
        End Property

        Public ReadOnly Property UShortValue As UShort
            Get
                Return CUShort(Value)
            End Get
        End Property

        Public ReadOnly Property UIntegerValue As UInteger
            Get
                Return CUInt(Value)
            End Get
        End Property

        ''' <summary>
        ''' Sets Value, clamped to Minimum..Maximum instead of throwing.
        ''' </summary>
        Public Sub SetValue(ByVal v As Decimal)
            Value = Math.Max(Minimum, Math.Min(Maximum, v))
        End Sub

        ''' <summary>
        ''' Appends the range to the control's tool tip. Minimum and Maximum are not changed.
        ''' </summary>
        Public Sub AddMinMaxToToolTip(ByVal tt As ToolTip, ByVal min As Decimal, ByVal max As Decimal)
            Dim range As String = String.Format("Min: {0} - Max: {1}", min, max)
            Dim text As String = tt.GetToolTip(Me)
            tt.SetToolTip(Me, If(String.IsNullOrEmpty(text), range, text & Environment.NewLine & range))
        End Sub

    End Class

End Namespace
