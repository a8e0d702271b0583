Namespace Finestre

	''' <summary>
	''' One DLMS load profile download of the device dialog: enable, profile, start date and time, or
	''' the last entries. Any change of its fields raises TextChanged, which the dialog takes as a
	''' modification.
	''' </summary>
	Public Class ctlDownloadDlmsProfile
		Inherits UserControl

		Friend WithEvents chkLpDlmsEnable As New CheckBox With {.Text = "Download", .Location = New Point(3, 5), .AutoSize = True}
		Friend WithEvents cmbLpDlmsProfile As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(90, 3), .Width = 230}
		Friend WithEvents dtpLpDlmsData As New DateTimePicker With {.Format = DateTimePickerFormat.Short, .Location = New Point(90, 30), .Width = 110}
		Friend WithEvents dtpLpDlmsOra As New DateTimePicker With {.Format = DateTimePickerFormat.Time, .ShowUpDown = True, .Location = New Point(210, 30), .Width = 110}
		Friend WithEvents chkScaricaUltimeEntry As New CheckBox With {.Text = "Entry", .Location = New Point(3, 59), .AutoSize = True}
		Friend WithEvents txtNumeroEntry As New NumericUpDown With {.Minimum = 1, .Maximum = 100000, .Location = New Point(90, 57), .Width = 110}

		Public Sub New()
			Size = New Size(330, 85)
			Controls.AddRange({chkLpDlmsEnable, cmbLpDlmsProfile, dtpLpDlmsData, dtpLpDlmsOra, chkScaricaUltimeEntry, txtNumeroEntry})
		End Sub

		Private Sub field_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles chkLpDlmsEnable.CheckedChanged,
				cmbLpDlmsProfile.SelectedIndexChanged, dtpLpDlmsData.ValueChanged, dtpLpDlmsOra.ValueChanged,
				chkScaricaUltimeEntry.CheckedChanged, txtNumeroEntry.ValueChanged
			OnTextChanged(EventArgs.Empty)
		End Sub

	End Class

End Namespace
