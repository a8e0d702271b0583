Imports System.Drawing.Drawing2D

Namespace Controlli.Renderer

    ''' <summary>
    ''' Tool strips in the blue of Office 2007: a vertical gradient behind the strips and, while
    ''' AlterColor is set, item texts in OverrideColor.
    ''' </summary>
    Public Class Office2007Renderer
        Inherits ToolStripProfessionalRenderer

        Public Class ToolstripColors
            Public Property BackgroundTop As Color = Color.FromArgb(227, 239, 255)
            Public Property BackgroundBottom As Color = Color.FromArgb(173, 209, 255)
        End Class

        Public ReadOnly Property Toolstrip As New ToolstripColors()
        Public Property AlterColor As Boolean = True
        Public Property OverrideColor As Color = Color.FromArgb(21, 66, 139)

        Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
            If TypeOf e.ToolStrip Is ToolStripDropDown OrElse e.AffectedBounds.Height <= 0 OrElse e.AffectedBounds.Width <= 0 Then
                MyBase.OnRenderToolStripBackground(e)
                Exit Sub
            End If
            Using b As New LinearGradientBrush(e.AffectedBounds, Toolstrip.BackgroundTop, Toolstrip.BackgroundBottom, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(b, e.AffectedBounds)
            End Using
        End Sub

        Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
            If AlterColor Then e.TextColor = OverrideColor
            MyBase.OnRenderItemText(e)
        End Sub

    End Class

    Public NotInheritable Class Utils

        Public Enum RendererType
            Office2007
        End Enum

        Private Sub New()
        End Sub

        ''' <summary>
        ''' Sets the renderer that every tool strip of the application uses by default.
        ''' </summary>
        Public Shared Sub SetManagerRenderer(ByVal type As RendererType)
            Select Case type
                Case RendererType.Office2007
                    ToolStripManager.Renderer = New Office2007Renderer()
            End Select
        End Sub

    End Class

End Namespace
