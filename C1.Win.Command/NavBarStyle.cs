using System.Windows.Forms;

namespace C1.Win.Command
{
	/// <summary>
	/// Sizes of the parts of a C1NavBar before scaling. The bar reads them at each layout.
	/// </summary>
	public class NavBarStyle
	{
		public NavBarStyle()
		{
			Grip = new NavBarPartStyle(7, new Padding(0, 2, 0, 2));
			Button = new NavBarPartStyle(32, new Padding(2));
			Panel = new NavBarAreaStyle(24, 0);
			Section = new NavBarAreaStyle(20, 8);
		}

		/// <summary>
		/// The grip between the panel and the buttons.
		/// </summary>
		public NavBarPartStyle Grip { get; private set; }

		/// <summary>
		/// Each stacked button.
		/// </summary>
		public NavBarPartStyle Button { get; private set; }

		/// <summary>
		/// The panel area with its header.
		/// </summary>
		public NavBarAreaStyle Panel { get; private set; }

		/// <summary>
		/// A section inside a panel, with its header.
		/// </summary>
		public NavBarAreaStyle Section { get; private set; }
	}

	/// <summary>
	/// Height and margins of a part of the bar.
	/// </summary>
	public class NavBarPartStyle
	{
		internal NavBarPartStyle(int height, Padding margins)
		{
			Height = height;
			Margins = margins;
		}

		public int Height { get; set; }

		public Padding Margins { get; set; }
	}

	/// <summary>
	/// An area of the bar, described by its header.
	/// </summary>
	public class NavBarAreaStyle
	{
		internal NavBarAreaStyle(int headerHeight, int headerIndent)
		{
			Header = new NavBarHeaderStyle(headerHeight, headerIndent);
		}

		public NavBarHeaderStyle Header { get; private set; }
	}

	/// <summary>
	/// Height and text indent of a header.
	/// </summary>
	public class NavBarHeaderStyle
	{
		internal NavBarHeaderStyle(int height, int indent)
		{
			Height = height;
			Indent = indent;
		}

		public int Height { get; set; }

		public int Indent { get; set; }
	}
}
