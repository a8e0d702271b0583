Namespace Controlli

    ' The forms' controls that add nothing to the standard ones.

    Public Class ButtonEx2
        Inherits Button
    End Class

    Public Class ComboBoxEx2
        Inherits ComboBox
    End Class

    Public Class GroupBoxEx
        Inherits GroupBox
    End Class

    Public Class LabelEx
        Inherits Label
    End Class

    Public Class TreeViewEx
        Inherits TreeView
    End Class

    Public Class ListViewEx
        Inherits ListView

        ''' <summary>
        ''' The header colour of the lists, the light blue of the Office 2007 look.
        ''' </summary>
        Public Shared ReadOnly Property DefaultHeaderBackColor As Color
            Get
                Return Color.FromArgb(217, 229, 245)
            End Get
        End Property
    End Class

End Namespace
