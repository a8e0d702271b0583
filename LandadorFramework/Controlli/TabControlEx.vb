Imports System.ComponentModel

Namespace Controlli

    ''' <summary>
    ''' A TabControl that draws its own tabs (page colour, darker when not selected with
    ''' TabColorDarker, a raised border with Bevel, the owner's colour behind the tabs with
    ''' UseBackColorBehindTabs) and can hide a page and show it again in its place.
    ''' </summary>
    Public Class TabControlEx
        Inherits TabControl

        Private mBevel As Boolean
        Private mTabColorDarker As Boolean
        Private mUseBackColorBehindTabs As Boolean
        ' The pages in their first order, so a page shown again goes back to its place.
        Private ReadOnly mOrder As New List(Of TabPage)

        Public Sub New()
            ' Without owner drawing, OnDrawItem is not raised and none of the custom look is
            ' drawn.
            DrawMode = TabDrawMode.OwnerDrawFixed
        End Sub

        <DefaultValue(False)>
        Public Property Bevel As Boolean
            Get
                Return mBevel
            End Get
            Set(ByVal value As Boolean)
                mBevel = value
                ' Invalidate repaints the tabs at once with the new setting.
                Invalidate()
            End Set
        End Property

        <DefaultValue(False)>
        Public Property TabColorDarker As Boolean
            Get
                Return mTabColorDarker
            End Get
            Set(ByVal value As Boolean)
                mTabColorDarker = value
                Invalidate()
            End Set
        End Property

        <DefaultValue(False)>
        Public Property UseBackColorBehindTabs As Boolean
            Get
                Return mUseBackColorBehindTabs
            End Get
            Set(ByVal value As Boolean)
                mUseBackColorBehindTabs = value
                Invalidate()
            End Set
        End Property

        Public Sub HideTabPage(ByVal page As TabPage)
            ' The current pages are recorded before the removal, so the hidden page keeps its
            ' place in mOrder. Without this, ShowTabPage would treat it as new and add it at the
            ' end.
            rememberOrder()
            If TabPages.Contains(page) Then TabPages.Remove(page)
        End Sub

        Public Sub ShowTabPage(ByVal page As TabPage)
            rememberOrder()
            If TabPages.Contains(page) Then Exit Sub
            Dim pos As Integer = mOrder.IndexOf(page)
            ' A page never seen before goes to the end of the tabs and of the order.
            If pos < 0 Then
                mOrder.Add(page)
                TabPages.Add(page)
                Exit Sub
            End If
            ' Placed after the pages before it in the first order that are still shown.
            Dim index As Integer = 0
            ' Only earlier pages that are still shown are counted. With the order A, B, C, D and
            ' with B and C hidden, showing C counts only A, so index is 1 and the tabs become A,
            ' C, D.
            For i As Integer = 0 To pos - 1
                If TabPages.Contains(mOrder(i)) Then index += 1
            Next
            TabPages.Insert(index, page)
        End Sub

        Private Sub rememberOrder()
            For Each tp As TabPage In TabPages
                ' Pages added to TabPages directly join the end of the order on the next call.
                ' Entries are never removed from mOrder.
                If Not mOrder.Contains(tp) Then mOrder.Add(tp)
            Next
        End Sub

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            Dim page As TabPage = TabPages(e.Index)
            Dim selected As Boolean = (e.Index = SelectedIndex)
            Dim g As Graphics = e.Graphics

            ' The strip is filled once per paint pass, while the last tab is drawn. It runs from
            ' that tab's right edge to the control's right edge, and from the top down to the
            ' tab's bottom; Math.Max keeps its width from going negative.
            If mUseBackColorBehindTabs AndAlso e.Index = TabCount - 1 AndAlso Parent IsNot Nothing Then
                Dim strip As Rectangle = GetTabRect(e.Index)
                Dim behind As New Rectangle(strip.Right, 0, Math.Max(0, Width - strip.Right), strip.Bottom)
                Using b As New SolidBrush(Parent.BackColor)
                    g.FillRectangle(b, behind)
                End Using
            End If

            Dim back As Color = page.BackColor
            ' Unselected tabs take a darker shade of their page's colour.
            If mTabColorDarker AndAlso Not selected Then back = Drawing.Colors.DarkColor(back, 15)
            Using b As New SolidBrush(back)
                g.FillRectangle(b, e.Bounds)
            End Using
            If mBevel Then
                ' The selected tab is raised and the others are etched.
                ControlPaint.DrawBorder3D(g, e.Bounds, If(selected, Border3DStyle.Raised, Border3DStyle.Etched))
            End If

            Dim textBounds As Rectangle = e.Bounds
            Dim flags As TextFormatFlags = TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine
            Dim img As Image = Nothing
            If ImageList IsNot Nothing Then
                ' ImageKey takes priority over ImageIndex. The index is checked against the image
                ' count, so an index out of range draws no image instead of throwing.
                If Not String.IsNullOrEmpty(page.ImageKey) Then
                    img = ImageList.Images(page.ImageKey)
                ElseIf page.ImageIndex >= 0 AndAlso page.ImageIndex < ImageList.Images.Count Then
                    img = ImageList.Images(page.ImageIndex)
                End If
            End If
            If img IsNot Nothing Then
                ' The image sits 3 px from the left and is centred vertically; for a 20 px tab and
                ' a 16 px image, its top is Bounds.Top + 2.
                g.DrawImage(img, e.Bounds.Left + 3, e.Bounds.Top + (e.Bounds.Height - img.Height) \ 2, img.Width, img.Height)
                ' The text starts 5 px after the image and is left aligned; a 16 px image moves it
                ' to Left + 21 and narrows it by 21 px.
                textBounds = New Rectangle(e.Bounds.Left + img.Width + 5, e.Bounds.Top, e.Bounds.Width - img.Width - 5, e.Bounds.Height)
                flags = TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPadding
            End If
            TextRenderer.DrawText(g, page.Text, Font, textBounds, page.ForeColor, flags)
            ' The base call raises DrawItem, so handlers draw over the custom tab.
            MyBase.OnDrawItem(e)
        End Sub

    End Class

End Namespace
