Imports System.ComponentModel
Imports System.Globalization

Namespace Controlli

    ''' <summary>
    ''' The button bar of the dialogs: OK, Cancel, Apply and Help, and the paging buttons that move
    ''' through a list of elements (First, Previous, Next, Last) through the PerformScroll delegate.
    ''' </summary>
    Public Class NavigationBar
        Inherits UserControl

        ''' <summary>
        ''' The step passed to PerformScroll; btnScroll_Click maps each of the four paging buttons
        ''' to exactly one member.
        ''' </summary>
        Public Enum PerformScrollType
            First
            Previous
            [Next]
            Last
        End Enum

        Public Delegate Sub PerformScrollDelegate(ByVal type As PerformScrollType)

        ''' <summary>
        ''' Each event is raised with the bar as sender, not the button. Cancel has no event of its
        ''' own: its DialogResult is set in New instead.
        ''' </summary>
        Public Event ButtonOkClick As EventHandler
        Public Event ButtonApplyClick As EventHandler
        Public Event ButtonHelpClick As EventHandler

        ''' <summary>
        ''' Keeps the last value set, so the getter answers True until NavigationBarVisible is first
        ''' changed.
        ''' </summary>
        Private mNavigationBarVisible As Boolean = True

        Public WithEvents btnOK As ButtonEx2
        Public WithEvents btnCancel As ButtonEx2
        Friend WithEvents btnApply As ButtonEx2
        Friend WithEvents btnHelp As ButtonEx2
        Friend WithEvents btnFirst As ButtonEx2
        Friend WithEvents btnPrev As ButtonEx2
        Friend WithEvents btnNext As ButtonEx2
        Friend WithEvents btnLast As ButtonEx2

        ''' <summary>Called with the step of the paging button clicked.</summary>
        <Browsable(False), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)>
        Public Property PerformScroll As PerformScrollDelegate

        Public Sub New()
            ' Only an English UI culture gets the English captions; any other language gets the
            ' Italian ones. OK and the paging symbols are the same in both.
            Dim en As Boolean = (CultureInfo.CurrentUICulture.TwoLetterISOLanguageName = "en")
            Size = New Size(460, 30)
            ' Paging buttons are 30 wide with a 2-pixel gap: 3, 35 (3+30+2), 67, 99. They stay on
            ' the left when the bar is resized.
            btnFirst = newButton("|<", 3, 30, AnchorStyles.Left)
            btnPrev = newButton("<", 35, 30, AnchorStyles.Left)
            btnNext = newButton(">", 67, 30, AnchorStyles.Left)
            btnLast = newButton(">|", 99, 30, AnchorStyles.Left)
            ' Right-anchored buttons are 75 wide and 4 apart: 145, 224, 303, 382, so Help ends at
            ' 457, inside the 460-pixel width, and all four follow the right edge.
            btnOK = newButton("OK", 145, 75, AnchorStyles.Right)
            btnCancel = newButton(If(en, "Cancel", "Annulla"), 224, 75, AnchorStyles.Right)
            btnApply = newButton(If(en, "Apply", "Applica"), 303, 75, AnchorStyles.Right)
            btnHelp = newButton(If(en, "Help", "Aiuto"), 382, 75, AnchorStyles.Right)
            ' Inside a modal dialog this closes the form with Cancel without any handler.
            btnCancel.DialogResult = DialogResult.Cancel
            ' Apply starts disabled until UpdateNavButtons reports input that is both valid and
            ' modified.
            btnApply.Enabled = False
        End Sub

        Private Function newButton(ByVal text As String, ByVal left As Integer, ByVal width As Integer, ByVal anchor As AnchorStyles) As ButtonEx2
            Dim b As New ButtonEx2()
            b.Text = text
            ' Every button sits 3 pixels from the top and is 23 high, centred in the 30-pixel bar.
            b.SetBounds(left, 3, width, 23)
            ' Top is always added, so a caller passes only Left or Right.
            b.Anchor = anchor Or AnchorStyles.Top
            b.UseVisualStyleBackColor = True
            Controls.Add(b)
            Return b
        End Function

        ''' <summary>Shows or hides the paging buttons.</summary>
        <DefaultValue(True)>
        Public Property NavigationBarVisible As Boolean
            Get
                Return mNavigationBarVisible
            End Get
            Set(ByVal value As Boolean)
                mNavigationBarVisible = value
                btnFirst.Visible = value
                btnPrev.Visible = value
                btnNext.Visible = value
                btnLast.Visible = value
            End Set
        End Property

        ''' <summary>
        ''' Apply needs a valid, modified element. Paging needs valid input and an element in the
        ''' list (index -1 is a new one): backwards from the second, forwards up to the last but one.
        ''' </summary>
        Public Sub UpdateNavButtons(ByVal index As Integer, ByVal count As Integer, ByVal isOK As Boolean, ByVal modified As Boolean)
            ' Apply is set by the two-argument overload first. Example with count 3 and valid
            ' input: index 0 disables First and Previous and enables Next and Last; index 2 does
            ' the opposite; index -1 disables all four.
            UpdateNavButtons(isOK, modified)
            Dim back As Boolean = isOK AndAlso index > 0
            Dim forward As Boolean = isOK AndAlso index >= 0 AndAlso index < count - 1
            btnFirst.Enabled = back
            btnPrev.Enabled = back
            btnNext.Enabled = forward
            btnLast.Enabled = forward
        End Sub

        Public Sub UpdateNavButtons(ByVal isOK As Boolean, ByVal modified As Boolean)
            ' Invalid input keeps Apply disabled even when modified is True.
            btnApply.Enabled = isOK AndAlso modified
        End Sub

        ''' <summary>
        ''' The click arrives through WithEvents and is passed on as ButtonOkClick with the bar as
        ''' sender.
        ''' </summary>
        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            RaiseEvent ButtonOkClick(Me, e)
        End Sub

        Private Sub btnApply_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApply.Click
            RaiseEvent ButtonApplyClick(Me, e)
        End Sub

        Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnHelp.Click
            RaiseEvent ButtonHelpClick(Me, e)
        End Sub

        Private Sub btnScroll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFirst.Click, btnPrev.Click, btnNext.Click, btnLast.Click
            ' With no delegate set, the paging clicks do nothing.
            If PerformScroll Is Nothing Then Exit Sub
            If sender Is btnFirst Then
                PerformScroll.Invoke(PerformScrollType.First)
            ElseIf sender Is btnPrev Then
                PerformScroll.Invoke(PerformScrollType.Previous)
            ElseIf sender Is btnNext Then
                PerformScroll.Invoke(PerformScrollType.Next)
            Else
                ' Any sender that is not one of the first three lands here; since Handles lists
                ' only four buttons, that is btnLast.
                PerformScroll.Invoke(PerformScrollType.Last)
            End If
        End Sub

    End Class

End Namespace
