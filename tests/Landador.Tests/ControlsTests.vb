Imports System.Globalization
Imports System.Windows.Forms
Imports Landador.Controlli
Imports Landador.RegularExpressions

Public Class ControlsTests

    ' Set as the dialogs' designers do: their own pattern first, then the type.
    Private Shared Function box(type As RegExp.Patterns, designerPattern As String) As RegExTextBox2
        Dim t As New RegExTextBox2()
        ' Float is given an empty designer pattern, so its checks rest on the type and on the
        ' MinValue and MaxValue bounds.
        t.Pattern = designerPattern
        t.RegExMsgType = type
        t.RegExType = type
        Return t
    End Function

    <Fact>
    Public Sub ConnectionNameTakesWordCharactersOnly()
        Using t = box(RegExp.Patterns.NomeConnessione, "^((\w{1,32}))$")
            t.Text = "Meter_1"
            Assert.True(t.IsValid)
            t.Text = "Meter 1"
            Assert.False(t.IsValid)
            ' Thirty-three word characters, one more than the 32 the pattern allows.
            t.Text = New String("a"c, 33)
            Assert.False(t.IsValid)
            ' The error text is the shared message for the pattern type.
            Assert.Equal(RegExp.GetMessage(RegExp.Patterns.NomeConnessione), t.GetErrorMessage())
        End Using
    End Sub

    <Fact>
    Public Sub HostTakesAddressNameOrStation()
        Using t = box(RegExp.Patterns.HostStazioneLocaleORemoto, "^((\\\\[a-zA-Z]\w*\\[a-zA-Z]\w*|[a-zA-Z]\w*))$")
            ' The dotted address and the hyphenated name do not fit the designer pattern, so
            ' accepting them shows that the check in effect also takes addresses and host names.
            For Each ok In {"127.0.0.1", "meter-1.example.org", "localhost", "\\PC1\Server"}
                t.Text = ok
                Assert.True(t.IsValid, ok)
            Next
            ' Rejected: empty text, a space, an empty label between two dots, and a leading
            ' hyphen.
            For Each bad In {"", "my host", "host_name..x", "-host"}
                t.Text = bad
                Assert.False(t.IsValid, bad)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub FloatMustLieWithinMinAndMax()
        ' The decimal separator follows the current culture, so the test holds wherever it runs.
        Dim sep = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Using t = box(RegExp.Patterns.Float, "")
            t.MinValue = "0"
            t.MaxValue = "1000"
            t.Text = "2" & sep & "5"
            Assert.True(t.IsValid)
            t.Text = "1500"
            Assert.False(t.IsValid)
            ' The message for an out-of-range value names the bound that was crossed.
            Assert.Contains("1000", t.GetErrorMessage())
            t.Text = "abc"
            Assert.False(t.IsValid)
            ' Bounds written in the invariant culture (FrmVariabili.setScaledProperty).
            t.MinValue = Single.MinValue.ToString(CultureInfo.InvariantCulture)
            t.Text = "-5"
            Assert.True(t.IsValid)
        End Using
    End Sub

    <Fact>
    Public Sub NavigationBarPagesAndEnablesButtons()
        Dim steps As New List(Of NavigationBar.PerformScrollType)
        Using f As New Form(), nav As New NavigationBar()
            f.Controls.Add(nav)
            ' The form is shown so that the buttons are visible, since PerformClick raises Click
            ' only on a button that can be selected.
            f.Show()
            nav.PerformScroll = Sub(s) steps.Add(s)

            ' On the middle of three pages with valid input, every move is open and the fourth
            ' argument turns Apply on; each click reports its own scroll type.
            nav.UpdateNavButtons(1, 3, True, True)
            Assert.True(nav.btnApply.Enabled)
            nav.btnFirst.PerformClick()
            nav.btnPrev.PerformClick()
            nav.btnNext.PerformClick()
            nav.btnLast.PerformClick()
            Assert.Equal(New NavigationBar.PerformScrollType() {NavigationBar.PerformScrollType.First, NavigationBar.PerformScrollType.Previous,
                         NavigationBar.PerformScrollType.Next, NavigationBar.PerformScrollType.Last}, steps.ToArray())

            ' On the first page First and Previous are off, and with the fourth argument False,
            ' Apply is off too.
            nav.UpdateNavButtons(0, 3, True, False)
            Assert.False(nav.btnPrev.Enabled)
            Assert.False(nav.btnFirst.Enabled)
            Assert.True(nav.btnNext.Enabled)
            Assert.False(nav.btnApply.Enabled)

            nav.UpdateNavButtons(2, 3, True, False)
            Assert.True(nav.btnPrev.Enabled)
            Assert.False(nav.btnLast.Enabled)

            ' Invalid input or a new element (-1) stops paging.
            nav.UpdateNavButtons(1, 3, False, True)
            Assert.False(nav.btnNext.Enabled Or nav.btnPrev.Enabled Or nav.btnApply.Enabled)
            nav.UpdateNavButtons(-1, 3, True, True)
            Assert.False(nav.btnNext.Enabled Or nav.btnPrev.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub HiddenTabPageReturnsToItsPlace()
        Using tc As New TabControlEx()
            Dim pages = {New TabPage("a"), New TabPage("b"), New TabPage("c")}
            tc.TabPages.AddRange(pages)
            ' Hiding b and then a, and showing b and then a, must give the original order back, so
            ' each page returns to its old index instead of being appended.
            tc.HideTabPage(pages(1))
            tc.HideTabPage(pages(0))
            Assert.Equal(1, tc.TabCount)
            tc.ShowTabPage(pages(1))
            tc.ShowTabPage(pages(0))
            Assert.Equal(pages, tc.TabPages.Cast(Of TabPage)().ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ImageKeyOfMenuItemIsKeptAndShown()
        Using il As New IconImageList(), item As New ToolStripMenuItem()
            For Each key In {"Disconnesso", "Connesso", "Errore", "Indefinito", "LastKnowValue"}
                ' Each state key must already be in the image list.
                Assert.NotNull(il.ImageList.Images(key))
            Next
            il.SetImageKeyTSI(item, "Nuovo")
            Assert.NotNull(item.Image)
            Assert.Equal("Nuovo", il.GetImageKeyTSI(item))
        End Using
    End Sub

    <Fact>
    Public Sub ByteTextBoxReadsAndWritesHex()
        Using t As New ByteTextBox()
            t.AddSeparator = True
            t.ByteValue = New Byte() {&HA, &HFF, 1}
            Assert.Equal("0A FF 01", t.Text)
            ' Lower-case digits are read, and the unpaired trailing digit yields no byte.
            t.Text = "0aff0"
            Assert.Equal(New Byte() {&HA, &HFF}, t.ByteValue)
        End Using
    End Sub

End Class
