Namespace Finestre

	''' <summary>
	''' The device dialog's test button: what to do with a readout imported from a text file, as
	''' the index frmDispositivi reads (0 add its values as variables, 1 decode it as a polling
	''' readout, 2 and 3 save it as profile P.01 or P.02).
	''' </summary>
	Friend Class frmImport
		Inherits Form

		Private ReadOnly lstAzione As New ListBox With {.Dock = DockStyle.Fill, .IntegralHeight = False}

		Public Sub New()
			Text = "Import"
			ClientSize = New Size(280, 150)
			FormBorderStyle = FormBorderStyle.FixedDialog
			StartPosition = FormStartPosition.CenterParent
			lstAzione.Items.AddRange({"Readout -> variables", "Readout -> values", "P.01", "P.02"})
			lstAzione.SelectedIndex = 0
			Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 34, .FlowDirection = FlowDirection.RightToLeft}
			Dim btnCancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
			Dim btnOk As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
			pnl.Controls.AddRange({btnCancel, btnOk})
			Controls.AddRange({lstAzione, pnl})
			AcceptButton = btnOk
			CancelButton = btnCancel
		End Sub

		Public ReadOnly Property SelectedIndex As Integer
			Get
				Return lstAzione.SelectedIndex
			End Get
		End Property

	End Class

End Namespace
