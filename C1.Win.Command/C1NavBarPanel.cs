using System.ComponentModel;
using System.Windows.Forms;

namespace C1.Win.Command
{
	/// <summary>
	/// The panel a C1NavBarButton shows in its C1NavBar.
	/// </summary>
	[ToolboxItem(false)]
	public class C1NavBarPanel : Control
	{
		private C1NavBarButton _button;
		private int _id;
		private bool _panelVisible = true;

		internal C1NavBarPanel(C1NavBarButton button)
		{
			// Hidden until the bar selects it.
			Visible = false;
			Button = button;
		}

		/// <summary>
		/// Gets the ID the bar gave the panel; it stays while the panel is in the bar.
		/// </summary>
		[Browsable(false)]
		public int ID
		{
			get { return _id; }
			internal set { _id = value; }
		}

		/// <summary>
		/// Gets or sets whether the panel's button is shown in the bar.
		/// </summary>
		[DefaultValue(true)]
		public bool PanelVisible
		{
			get
			{
				return _panelVisible;
			}
			set
			{
				if (_panelVisible != value)
				{
					_panelVisible = value;
					if (Owner != null)
						Owner.PanelsChanged();
				}
			}
		}

		/// <summary>
		/// Gets the bar holding the panel, or null.
		/// </summary>
		[Browsable(false)]
		public C1NavBar Owner
		{
			get { return Parent as C1NavBar; }
		}

		/// <summary>
		/// Gets the button of the panel.
		/// </summary>
		[Browsable(false)]
		public C1NavBarButton Button
		{
			get
			{
				return _button;
			}
			internal set
			{
				// The old button lets go of the panel and the new one takes it.
				if (_button != null && _button.Panel == this)
					_button.Panel = null;
				_button = value;
				_button.Panel = this;
				if (Owner != null)
					Owner.FireModifyDock(false);
			}
		}

		/// <summary>
		/// The panels of a C1NavBar, in button order. A view over the bar's Controls, which hold
		/// only panels.
		/// </summary>
		public class PanelCollection
		{
			private C1NavBar _owner;
			private int _updateCount;

			internal PanelCollection(C1NavBar owner)
			{
				_owner = owner;
			}

			/// <summary>
			/// Gets the number of panels.
			/// </summary>
			public int Count
			{
				get { return _owner.Controls.Count; }
			}

			/// <summary>
			/// Gets the panel at the given index.
			/// </summary>
			public C1NavBarPanel this[int index]
			{
				get { return (C1NavBarPanel)_owner.Controls[index]; }
			}

			/// <summary>
			/// Adds a panel at the end and returns its index.
			/// </summary>
			public int Add(C1NavBarPanel panel)
			{
				_owner.Controls.Add(panel);
				return _owner.Controls.GetChildIndex(panel);
			}

			/// <summary>
			/// Returns the index of the panel with the given ID, or -1.
			/// </summary>
			public int IndexOfID(int id)
			{
				for (int i = 0; i < Count; i++)
					if (this[i].ID == id)
						return i;
				return -1;
			}

			/// <summary>
			/// Moves a panel, and its button, to the given index.
			/// </summary>
			public void Move(C1NavBarPanel panel, int index)
			{
				_owner.Controls.SetChildIndex(panel, index);
				_owner.PanelsChanged();
			}

			/// <summary>
			/// Determines whether a panel of the collection has the given button.
			/// </summary>
			public bool Contains(C1NavBarButton button)
			{
				return IndexOf(button) >= 0;
			}

			/// <summary>
			/// Returns the index of the panel with the given button, or -1.
			/// </summary>
			public int IndexOf(C1NavBarButton button)
			{
				for (int i = 0; i < Count; i++)
					if (this[i].Button == button)
						return i;
				return -1;
			}

			/// <summary>
			/// Returns the panel with the given button, or null.
			/// </summary>
			public C1NavBarPanel GetPanel(C1NavBarButton button)
			{
				int index = IndexOf(button);
				return (index < 0) ? null : this[index];
			}

			/// <summary>
			/// Removes the panel at the given index.
			/// </summary>
			public void RemoveAt(int index)
			{
				_owner.Controls.RemoveAt(index);
			}

			/// <summary>
			/// Removes all panels.
			/// </summary>
			public void Clear()
			{
				BeginUpdate();
				_owner.Controls.Clear();
				EndUpdate();
			}

			/// <summary>
			/// Holds back selection and layout until the matching EndUpdate.
			/// </summary>
			public void BeginUpdate()
			{
				_updateCount++;
			}

			/// <summary>
			/// Ends an update; the last one selects a panel if needed and lays the bar out.
			/// </summary>
			public void EndUpdate()
			{
				if (_updateCount > 0 && --_updateCount == 0)
					_owner.PanelsChanged();
			}

			internal bool IsUpdating
			{
				get { return _updateCount > 0; }
			}
		}
	}
}
