/*
 * Checks a navigation bar: each added button gets its own panel owned by the bar, clicking a
 * button selects its panel, a canceled SelectedPanelChanging keeps the old panel shown, and
 * removing a button from another bar throws and leaves the panels unchanged.
 */
using System.Drawing;
using System.Windows.Forms;
using C1.Win.Command;
using Xunit;

public class NavBarTests
{
	// A bar whose buttons can be clicked from a test.
	class ClickableNavBar : C1NavBar
	{
		public void ClickAt(int x, int y)
		{
			// OnMouseDown is protected, so this subclass raises one left click at client point x,
			// y.
			OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0));
		}
	}

	static ClickableNavBar ShownBar(Form form, int buttons)
	{
		ClickableNavBar bar = new ClickableNavBar();
		bar.Dock = DockStyle.Fill;
		for (int i = 0; i < buttons; i++)
			bar.Buttons.AddNewButton();
		form.ClientSize = new Size(200, 300);
		form.Controls.Add(bar);
		// Showing the form lays the bar out at the 200 by 300 client size, so click positions fall
		// on real buttons.
		form.Show();
		return bar;
	}

	[Fact]
	public void AddingButtonsAddsTheirPanels()
	{
		C1NavBar bar = new C1NavBar();
		C1NavBarButton first = bar.Buttons.AddNewButton();
		C1NavBarButton second = bar.Buttons.AddNewButton();
		Assert.Equal(2, bar.Panels.Count);
		Assert.Same(first, bar.Panels[0].Button);
		Assert.Same(second, bar.Panels[1].Button);
		Assert.Same(bar, bar.Panels[1].Owner);
		// Each button is named after its own panel.
		Assert.Equal("Panel" + bar.Panels[1].ID, second.Text);
		Assert.NotEqual(first.Text, second.Text);
	}

	[Fact]
	public void ClickingAButtonShowsItsPanel()
	{
		using (Form form = new Form())
		{
			ClickableNavBar bar = ShownBar(form, 3);
			Assert.Equal(0, bar.SelectedIndex);
			// The last button lies at the bottom of the bar.
			bar.ClickAt(20, bar.ClientSize.Height - 5);
			Assert.Equal(2, bar.SelectedIndex);
			Assert.True(bar.Panels[2].Visible);
			Assert.False(bar.Panels[0].Visible);
		}
	}

	[Fact]
	public void CanceledChangeKeepsTheOldPanel()
	{
		using (Form form = new Form())
		{
			ClickableNavBar bar = ShownBar(form, 2);
			C1NavBarPanel asked = null;
			// Records the panel being asked for, then vetoes the change.
			bar.SelectedPanelChanging += (s, e) => { asked = e.NewSelectedPanel; e.Cancel = true; };
			bar.SelectedIndex = 1;
			Assert.Same(bar.Panels[1], asked);
			Assert.Equal(0, bar.SelectedIndex);
			Assert.True(bar.Panels[0].Visible);
			Assert.False(bar.Panels[1].Visible);
		}
	}

	[Fact]
	public void RemovingAButtonNotInTheBarThrows()
	{
		C1NavBar bar = new C1NavBar();
		bar.Buttons.AddNewButton();
		C1NavBarButton other = new C1NavBar().Buttons.AddNewButton();
		Assert.Throws<C1CommandException>(() => bar.Buttons.Remove(other));
		// The failed removal must leave the bar's own panel in place.
		Assert.Equal(1, bar.Panels.Count);
	}
}
