using System.ComponentModel;

namespace C1.Win.Command
{
	/// <summary>
	/// Provides data for a cancelable change of the selected panel.
	/// </summary>
	public class NavBarCancelEventArgs : CancelEventArgs
	{
		/// <summary>
		/// Initializes a new instance of the NavBarCancelEventArgs class.
		/// </summary>
		/// <param name="newSelectedIndex">The index of the panel to be selected.</param>
		/// <param name="newSelectedPanel">The panel to be selected.</param>
		/// <param name="cancel">true to cancel the event; otherwise, false.</param>
		public NavBarCancelEventArgs(int newSelectedIndex, C1NavBarPanel newSelectedPanel, bool cancel)
			: base(cancel)
		{
			// Set only here. Handlers can read the target index and panel, but can change only the
			// inherited Cancel flag.
			NewSelectedIndex = newSelectedIndex;
			NewSelectedPanel = newSelectedPanel;
		}

		/// <summary>
		/// Gets the index of the panel to be selected.
		/// </summary>
		public int NewSelectedIndex
		{
			get;
			private set;
		}

		/// <summary>
		/// Gets the panel to be selected.
		/// </summary>
		public C1NavBarPanel NewSelectedPanel
		{
			get;
			private set;
		}
	}
}
