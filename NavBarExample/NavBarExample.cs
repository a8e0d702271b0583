/*
 * Builds a form filled by a C1NavBar with one button per name, puts a centered label into the
 * panel at each button's index, and keeps the window title on the selected panel's button text.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using C1.Win.Command;

/// <summary>
/// A form with a C1NavBar of three buttons; each button shows its own panel.
/// </summary>
static class NavBarExample
{
	[STAThread]
	static void Main()
	{
		Form form = new Form();
		form.ClientSize = new Size(260, 420);
		C1NavBar bar = new C1NavBar();
		bar.Dock = DockStyle.Fill;
		foreach (string name in new string[] { "Meters", "Modbus", "Log" })
		{
			C1NavBarButton button = bar.Buttons.AddNewButton();
			button.Text = name;
			Label label = new Label();
			label.Text = "The " + name + " panel";
			label.TextAlign = ContentAlignment.MiddleCenter;
			label.Dock = DockStyle.Fill;
			bar.Panels[bar.Buttons.IndexOf(button)].Controls.Add(label);
		}
		bar.SelectedPanelChanged += delegate { form.Text = "C1NavBar: " + bar.SelectedPanel.Button.Text; };
		// The handler runs only on a change, so the first title is set by hand.
		form.Text = "C1NavBar: " + bar.SelectedPanel.Button.Text;
		form.Controls.Add(bar);
		Application.Run(form);
	}
}
