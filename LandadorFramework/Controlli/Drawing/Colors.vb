Namespace Controlli.Drawing

    Public NotInheritable Class Colors

        Private Sub New()
        End Sub

        ''' <summary>
        ''' The colour darkened by the given percentage (0 leaves it, 100 gives black).
        ''' </summary>
        Public Shared Function DarkColor(ByVal c As Color, ByVal percent As Integer) As Color
            Dim f As Double = (100 - Math.Max(0, Math.Min(100, percent))) / 100.0
            Return Color.FromArgb(c.A, CInt(c.R * f), CInt(c.G * f), CInt(c.B * f))
        End Function

    End Class

End Namespace
