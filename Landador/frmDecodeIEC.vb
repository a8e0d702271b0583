Imports System.Text
Imports System.Reflection
Imports Landador.DriverIO

Friend Class frmDecodeIEC

    Private mFrmDecodeDlms As frmDecodeDLMS

    Public Sub New(ByVal f As frmDecodeDLMS)

        'La chiamata è richiesta da Progettazione Windows Form.
        InitializeComponent()
        Me.Icon = AssemblyVersion.Icon

        mFrmDecodeDlms = f

    End Sub
    Private Sub frmLoad(sender As System.Object, e As System.EventArgs) Handles MyBase.Load


    End Sub

    Private Sub btnClose_Click(sender As System.Object, e As System.EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    Private Sub btnDecode_Click(sender As System.Object, e As System.EventArgs) Handles btnDecode.Click

        decode()

    End Sub

    Private Sub decode()
        Try

            Dim input As String = txtInput.Text.Trim

            ' The double-space replacement is a single pass, so runs of three or more spaces still
            ' leave empty tokens, which the split discards.
            input = input.Replace(vbCrLf, " ").Replace(vbTab, " ").Replace("  ", " ")

            Dim a As String() = input.Split(New Char() {CChar(" "), CChar("-")}, StringSplitOptions.RemoveEmptyEntries)

            Dim buffer(0 To a.Length - 1) As Byte
            Dim i As Integer
            For i = 0 To a.Length - 1

                Try
                    ' Empty tokens are dropped by the split, so none take a slot in buffer. Each token
                    ' is read as hex ("B1" gives 177). A non-hex token or one above FF throws, and the
                    ' outer handler writes the exception into txtOutput.
                    buffer(i) = CByte("&H" & a(i))
                Catch ex As Exception
                    Throw ex
                End Try

            Next
            If chkTogliParity.Checked Then
                ChannelPh.ParityRemove(buffer)
            End If


            ' ASCII decoding turns bytes above 7F into '?', so unticked parity shows B1 as '?'.
            Dim myDecodedString As String = System.Text.Encoding.ASCII.GetString(buffer)


            Dim log As String = Driver.Connessione.getFormattedLog(myDecodedString)

            txtOutput.Text = log


            ' Every decode replaces the clipboard contents, including each keystroke through
            ' TextChanged.
            With My.Computer.Clipboard
                .Clear()
                .SetText(log)
            End With
        Catch ex As Exception
            txtOutput.Text = ex.ToString
        End Try

    End Sub

    Private Sub txtInput_TextChanged(sender As System.Object, e As System.EventArgs) Handles txtInput.TextChanged

        decode()
    End Sub

    Private Sub btnIncolla_Click(sender As System.Object, e As System.EventArgs) Handles btnIncolla.Click
        Me.txtInput.Text = Clipboard.GetText
        decode()
    End Sub

    Private Sub btnDecodeIEC_Click(sender As System.Object, e As System.EventArgs) Handles btnDecodeIEC.Click
        mFrmDecodeDlms.Activate()
    End Sub

    Private Sub frmDecodeIEC_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Icon = AssemblyVersion.Icon
    End Sub

    Private Sub btnOutputCopy_Click(sender As System.Object, e As System.EventArgs) Handles btnOutputCopy.Click
        Clipboard.SetText(Me.txtOutput.Text)
    End Sub

    Private Sub chkTogliParity_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkTogliParity.CheckedChanged
        decode()
    End Sub
End Class
