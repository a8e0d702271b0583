using System;
using System.Collections;
using System.ComponentModel;
using System.ComponentModel.Design.Serialization;
using System.ComponentModel.Design;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using C1.Win.Command.Localization;
using System.Globalization;

namespace C1.Win.Command
{
	/// <summary>
	/// Represents a button in C1NavBar.
	/// </summary>
	[DefaultProperty("Text")]
	[TypeConverter(typeof(NavBarButtonTypeConverter))]
	public class C1NavBarButton
	{
		/// <summary>
		/// Null for a button made by the parameterless constructor until a panel takes it. ID,
		/// Visible and the Text fallback read it without a check, so they need an attached panel.
		/// </summary>
		private C1NavBarPanel _panel;

		private Image _image;
		private Image _smallImage;
		private Color _imageTransparentColor;
		private string _text;
		private string _panelHeader;

		/// <summary>
		/// IsEmpty reports true only while this is set; SetActive and Reset2 write it.
		/// </summary>
		private bool _isDefault;

		internal C1NavBarButton()
		{
			// Color.Empty means no transparency colour, so images are stored unconverted.
			_imageTransparentColor = Color.Empty;
			_text = string.Empty;
			_panelHeader = string.Empty;
			_isDefault = true;
		}

		internal C1NavBarButton(C1NavBarPanel panel)
			: this()
		{
			_panel = panel;
		}

		#region Public properties

		/// <summary>
		/// Gets the ID of the C1NavBarButton.
		/// </summary>
		[Browsable(false)]
		public int ID
		{
			get { return _panel.ID; }
		}

		/// <summary>
		/// Gets or sets the image that is displayed on a C1NavBarButton.
		/// </summary>
		[C1Description("C1NavBarButton.Image", "Gets or sets the image that is displayed on the button.")]
		[C1Category("Appearance")]
		[DefaultValue(null)]
		public Image Image
		{
			get
			{
				return _image;
			}
			set
			{
				if (_image != value)
				{
					// MakeTransparent changes the given bitmap in place, so the caller's own
					// Bitmap object is altered. Icon-format bitmaps and non-Bitmap images are
					// stored as given.
					Bitmap bmp = value as Bitmap;
					if (bmp != null && _imageTransparentColor != Color.Empty)
					{
						if (bmp.RawFormat.Guid != ImageFormat.Icon.Guid)
							bmp.MakeTransparent(_imageTransparentColor);
						value = bmp;
					}

					_image = value;
					Invalidate();
				}
			}
		}

		/// <summary>
		/// Gets or sets the small image that is displayed on a C1NavBarButton in the button strip.
		/// </summary>
		[C1Description("C1NavBarButton.SmallImage", "Gets or sets the small image that is displayed in the button strip.")]
		[C1Category("Appearance")]
		[DefaultValue(null)]
		public Image SmallImage
		{
			get
			{
				return _smallImage;
			}
			set
			{
				if (_smallImage != value)
				{
					Bitmap bmp = value as Bitmap;
					if (bmp != null && _imageTransparentColor != Color.Empty)
					{
						if (bmp.RawFormat.Guid != ImageFormat.Icon.Guid)
							bmp.MakeTransparent(_imageTransparentColor);
						value = bmp;
					}
					_smallImage = value;
					Invalidate();
				}
			}
		}

		/// <summary>
		/// Gets or sets the color to treat as transparent in Image and SmallImage images.
		/// </summary>
		/// <remarks>
		/// Set the property to <strong>Empty</strong> to remove transparency.
		/// </remarks>
		[C1Description("C1NavBarButton.ImageTransparentColor", "Gets or sets the color to treat as transparent in Image and SmallImage images.")]
		[C1Category("Appearance")]
		public Color ImageTransparentColor
		{
			get
			{
				return _imageTransparentColor;
			}
			set
			{
				if (_imageTransparentColor != value)
				{
					_imageTransparentColor = value;
					// A new colour is applied to both images already set. Setting Empty only stops
					// further conversion; pixels already made transparent stay so.
					if (value != Color.Empty)
					{
						Bitmap bmp = _image as Bitmap;
						if (bmp != null && bmp.RawFormat.Guid != ImageFormat.Icon.Guid)
							bmp.MakeTransparent(_imageTransparentColor);
						bmp = _smallImage as Bitmap;
						if (bmp != null && bmp.RawFormat.Guid != ImageFormat.Icon.Guid)
							bmp.MakeTransparent(_imageTransparentColor);
					}
					Invalidate();
				}
			}
		}

		/// <summary>
		/// Checks if the ImageTransparentColor property is set.
		/// </summary>
		protected bool ShouldSerializeImageTransparentColor()
		{
			return (_imageTransparentColor != Color.Empty);
		}

		/// <summary>
		/// Resets the ImageTransparentColor property to Empty color.
		/// </summary>
		protected void ResetImageTransparentColor()
		{
			this.ImageTransparentColor = Color.Empty;
		}

		/// <summary>
		/// Gets or sets the text displayed on the C1NavBarButton.
		/// </summary>
		[C1Category("Appearance")]
		[C1Description("C1NavBarButton.Text", "Gets or sets the text displayed on the stack button, or in a tooltip when the button is in the bottom strip.")]
		[Localizable(true)]
		public string Text
		{
			get
			{
				// Empty text falls back to the default name plus ID, so ID 3 shows
				// PanelDefaultName followed by "3".
				return (MiscHelper.IsEmptyString(_text)) ? Strings.PanelDefaultName + ID.ToString() : _text;
			}
			set
			{
				if (_text != value)
				{
					// Null is stored as empty, which the getter then shows as the default name.
					_text = (value == null) ? string.Empty : value;
					// With no PanelHeader the change goes through FireDockChanged, as a
					// PanelHeader change does. With a header set, only a repaint is requested.
					if (_panelHeader.Length == 0)
						FireDockChanged(false);
					else
						Invalidate();
				}
			}
		}

		/// <summary>
		/// Checks if the Text property is set.
		/// </summary>
		protected bool ShouldSerializeText()
		{
			// Neither empty text nor the generated default name is written out.
			return _text != Strings.PanelDefaultName + ID.ToString() && !MiscHelper.IsEmptyString(_text);
		}

		/// <summary>
		/// Resets the Text property to an empty string.
		/// </summary>
		protected void ResetImageText()
		{
			this.Text = "";
		}

		/// <summary>
		/// Gets or sets the text shown on the panel header.
		/// </summary>
		[C1Description("C1NavBarButton.PanelHeader", "Gets or sets the text shown on the panel header.")]
		[DefaultValue("")]
		public string PanelHeader
		{
			get
			{
				return _panelHeader;
			}
			set
			{
				if (_panelHeader != value)
				{
					_panelHeader = (value == null) ? string.Empty : value;
					FireDockChanged(false);
				}
			}
		}

		/// <summary>
		/// Gets or sets the visibility of the C1NavBarButton.
		/// </summary>
		[C1Category("Behavior")]
		[C1Description("C1NavBarButton.Visible", "Gets or sets the visibility of the button.")]
		[DefaultValue(true)]
		[Browsable(false)]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool Visible
		{
			// Visibility lives on the panel, so it is not serialized here.
			get { return _panel.PanelVisible; }
			set { _panel.PanelVisible = value; }
		}
		#endregion

		/// <summary>
		/// Returns a string that represents the current object.
		/// </summary>
		public override string ToString()
		{
			if (_text.Length > 0)
				return _text;
			return Strings.PanelDefaultName + ID.ToString();
		}

		internal C1NavBar NavBar
		{
			get
			{
				// Null while the button has no panel; Invalidate and FireDockChanged then do
				// nothing.
				if (_panel != null)
					return _panel.Owner;
				return null;
			}
		}

		/// <summary>
		/// Type converter to display an clearer text in design mode.
		/// </summary>
		public class NavBarButtonTypeConverter : ExpandableObjectConverter
		{
			/// <summary>
			/// Text to show in a design mode.
			/// </summary>
			protected string Text
			{
				get { return "(C1NavBarButton)"; }
			}

			/// <summary>
			/// Returns whether this object supports properties using the specified context.
			/// </summary>
			public override bool GetPropertiesSupported(ITypeDescriptorContext context)
			{
				return true;
			}

			/// <summary>
			/// Converts the given value object to the specified type.
			/// </summary>
			/// <remarks>
			/// Converts <see cref="C1NavBarButton" /> object to a <strong>String</strong> type
			/// for display in the Properties window.
			/// </remarks>
			/// <param name="context">An ITypeDescriptorContext that provides a format context. You can use ContainerContext to gain access to the C1NavBarButton directly.</param>
			/// <param name="culture">A CultureInfo object. If a null reference (Nothing in Visual Basic) is passed, the current culture is assumed.</param>
			/// <param name="value">The Object to convert.</param>
			/// <param name="type">The Type to convert the value parameter to.</param>
			/// <returns>An object that represents the converted value.</returns>
			public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type type)
			{
				if (type == typeof(string))
					return Text;
				return base.ConvertTo(context, culture, value, type);
			}
		}

		/// <summary>
		/// Custom collection for button objects.
		/// </summary>
		public class ButtonCollection : IList
		{
			/// <summary>
			/// A view over the owner's panels: the button at an index is that panel's Button, and
			/// Count, order and removal all act on the panel collection.
			/// </summary>
			C1NavBar _owner;
			C1NavBarPanel.PanelCollection _panels;

			internal ButtonCollection(C1NavBar owner)
			{
				_owner = owner;
				_panels = _owner.Panels;
			}

			/// <summary>
			/// Creates and adds a new button to the collection.
			/// </summary>
			/// <returns>The newly added button.</returns>
			public C1NavBarButton AddNewButton()
			{
				// The button starts without a panel; Add wraps it in a new one.
				C1NavBarButton button = new C1NavBarButton();
				Add(button);
				return button;
			}

			void SetButton(C1NavBarButton value, int index)
			{
				// Out-of-range indexes are ignored here and give null in GetButtonAt.
				if (index >= 0 && index < _panels.Count)
					_panels[index].Button = value;
			}

			internal C1NavBarButton GetButtonAt(int index)
			{
				if (index >= 0 && index < _panels.Count)
					return _panels[index].Button;
				return null;
			}

			private C1NavBarButton VerifyType(object value)
			{
				C1NavBarButton button = value as C1NavBarButton;
				// Null fails this test too, so every member using VerifyType throws for null.
				if (value is C1NavBarButton == false)
					throw new C1CommandException(Strings.OnlyOutPagesInOutPages);
				return button;
			}

			/// <summary>
			/// Restores order and visibility from entries of the form id, '|', flag, then one
			/// separator character. With ';' as the separator, "4|1;7|0;" makes panel 4 visible and
			/// first, and panel 7 hidden and second. The string must not be null, and a non-integer
			/// id makes int.Parse throw.
			/// </summary>
			internal void ApplyVisibilityState(string buttonsString)
			{
				int start = 0;
				// A '|' past this point has no flag character after it, so parsing stops there. An
				// empty string stops at once.
				int length = buttonsString.Length - 2;
				int index = 0;
				do
				{
					int pos = buttonsString.IndexOf('|', start);
					if (pos < 0 || pos > length)
						break;
					int id = int.Parse(buttonsString.Substring(start, pos - start));

					bool visible = buttonsString[pos + 1] == '1';

					// Skips the '|', the flag and the separator.
					start = pos + 3;
					pos = _panels.IndexOfID(id);
					if (pos >= 0)
					{
						C1NavBarPanel panel = _panels[pos];
						panel.PanelVisible = visible;
						if (pos != index)
							_panels.Move(panel, index);
					}
					// Advances even for an unknown id, so later panels keep their saved positions.
					index++;
				}
				while (start < length);
			}

			#region IList Members
			/// <summary>
			/// Gets a value indicating whether the collection is read-only.
			/// </summary>
			public bool IsReadOnly
			{
				get { return false; }
			}

			/// <summary>
			/// Gets or sets the button stored at the specified index.
			/// </summary>
			public C1NavBarButton this[int index]
			{
				get
				{
					return GetButtonAt(index);
				}
				set
				{
					SetButton(VerifyType(value), index);
				}
			}

			object IList.this[int index]
			{
				get
				{
					return GetButtonAt(index);
				}
				set
				{
					SetButton(VerifyType(value), index);
				}
			}

			/// <summary>
			/// Determines whether the specified button is located in the collection.
			/// </summary>
			/// <param name="value">The C1NavBarButton to locate in the collection.</param>
			/// <returns>true if the item is found in the collection; otherwise, false.</returns>
			public bool Contains(object value)
			{
				// Unlike IndexOf, a non-button value returns false instead of throwing.
				return value is C1NavBarButton && _panels.Contains((C1NavBarButton)value);
			}

			/// <summary>
			/// Determines the index of a specific button in the collection.
			/// </summary>
			/// <param name="value">The C1NavBarButton to locate in the collection.</param>
			/// <returns>The index of value if found in the list; otherwise, -1.</returns>
			public int IndexOf(object value)
			{
				C1NavBarButton button = VerifyType(value);
				return _panels.IndexOf(button);
			}

			/// <summary>
			/// Determines the index of a specific button in the collection by given ID.
			/// </summary>
			/// <param name="id">The ID value to locate in the collection.</param>
			/// <returns>The index of value if found in the list; otherwise, -1.</returns>
			public int IndexOfID(int id)
			{
				return _panels.IndexOfID(id);
			}

			/// <summary>
			/// Gets a value indicating whether the collection has a fixed size.
			/// </summary>
			public bool IsFixedSize
			{
				get { return false; }
			}

			/// <summary>
			/// Adds a new button to the collection.
			/// </summary>
			/// <param name="value">The button to add to the collection.</param>
			/// <returns>The position into which the new element was inserted.</returns>
			public int Add(object value)
			{
				// Every added button gets a new panel, and the returned index comes from the panel
				// collection.
				C1NavBarPanel panel = new C1NavBarPanel(VerifyType(value));
				return _owner.Panels.Add(panel);
			}

			/// <summary>
			/// Removes all buttons from the collection.
			/// </summary>
			public void Clear()
			{
				// Bracketed so the panel collection handles the clear as one update.
				_panels.BeginUpdate();
				_panels.Clear();
				_panels.EndUpdate();
			}

			/// <summary>
			/// Inserts a item into the collection at the specified index.
			/// </summary>
			/// <param name="index">The zero-based index at which value should be inserted.</param>
			/// <param name="value">The button to insert into the collection.</param>
			public void Insert(int index, object value)
			{
				C1NavBarButton button = VerifyType(value);
				_panels.BeginUpdate();
				// A button that already has a panel keeps it and is only reordered; otherwise a
				// new panel joins the owner's Controls. An index outside Controls.Count leaves the
				// panel where Controls.Add placed it.
				C1NavBarPanel panel = _panels.GetPanel(button);
				if (panel == null)
				{
					panel = new C1NavBarPanel(button);
					_owner.Controls.Add(panel);
				}
				if (index >= 0 && index < _owner.Controls.Count)
					_owner.Controls.SetChildIndex(panel, index);
				_panels.EndUpdate();
			}

			/// <summary>
			/// Removes the first occurrence of a specific object from the collection.
			/// </summary>
			/// <param name="value">The button to remove from the collection.</param>
			/// <exception cref="C1CommandException">
			/// Value is not found in the collection.
			/// </exception>
			public void Remove(object value)
			{
				int index = IndexOf(value);
				// Remove throws for a missing button, while RemoveAt ignores an out-of-range
				// index.
				if (index < 0)
					throw new C1CommandException(Strings.ObjectNotInCollection);
				RemoveAt(index);
			}

			/// <summary>
			/// Removes the object at the specified index.
			/// </summary>
			/// <param name="index">The zero-based index of the button to remove.</param>
			public void RemoveAt(int index)
			{
				if (index >= 0 && index < _panels.Count)
					_panels.RemoveAt(index);
			}
			#endregion

			#region ICollection Members

			/// <summary>
			/// Gets a value indicating whether access to the collection is synchronized (thread safe)
			/// </summary>
			public bool IsSynchronized
			{
				get { return false; }
			}

			/// <summary>
			/// Gets the number of elements contained in the ButtonCollection.
			/// </summary>
			public int Count
			{
				get { return _panels.Count; }
			}

			/// <summary>
			/// Copies the entire collection to a compatible one-dimensional Array, starting at the specified index of the target array.
			/// </summary>
			/// <param name="array"></param>
			/// <param name="index"></param>
			public void CopyTo(Array array, int index)
			{
				CopyTo(0, array, index, Count);
			}

			/// <summary>
			/// Gets an object that can be used to synchronize access to the collection.
			/// </summary>
			public object SyncRoot
			{
				get { return null; }
			}
			#endregion

			#region IEnumerable Members

			/// <summary>
			/// Returns an enumerator that can iterate through the button collection.
			/// </summary>
			/// <returns></returns>
			public IEnumerator GetEnumerator()
			{
				return new Enumerator(this);
			}
			#endregion

			#region Structures
			/// <summary>
			/// Enumerator for button collection.
			/// </summary>
			public class Enumerator : IEnumerator
			{
				/// <summary>
				/// Reads the live collection through GetButtonAt with no change check. Current
				/// before the first MoveNext or past the end is null.
				/// </summary>
				private ButtonCollection _buttons;
				private int _index = -1;

				internal Enumerator(ButtonCollection buttons)
				{
					_buttons = buttons;
				}

				/// <summary>
				/// Sets the enumerator to its initial position, which is before the first element in the collection.
				/// </summary>
				public void Reset()
				{
					_index = -1;
				}

				/// <summary>
				/// Gets the current element in the collection.
				/// </summary>
				public object Current
				{
					get
					{
						return _buttons.GetButtonAt(_index);
					}
				}

				/// <summary>
				/// Advances the enumerator to the next element of the collection.
				/// </summary>
				public bool MoveNext()
				{
					return ++_index < _buttons.Count;
				}
			}

			#endregion

			#region ICollection Members

			/// <summary>
			/// Copies the entire collection to a compatible one-dimensional Array, starting at the beginning of the target array.
			/// </summary>
			/// <param name="array">The destination array.</param>
			public void CopyTo(Array array)
			{
				CopyTo(0, array, 0, Count);
			}

			/// <summary>
			/// Copies an array of items starting at the specified index.
			/// </summary>
			/// <param name="index">A zero-based index indicating the starting index at which the items will be copied.</param>
			/// <param name="array">The destination array.</param>
			/// <param name="arrayIndex">A zero-based index indicating the starting index in the destination array at which the items will be copied.</param>
			/// <param name="count">The number of items to copy.</param>
			public void CopyTo(int index, Array array, int arrayIndex, int count)
			{
				// Indexes past Count copy null, and the destination must hold count slots from
				// arrayIndex.
				for (int i = index; i < index + count; i++)
					array.SetValue(GetButtonAt(i), arrayIndex++);
			}

			/// <summary>
			/// Copies an ICollection to the end of the collection.
			/// </summary>
			/// <remarks>
			/// The method can copy the items of the collection which is passed in the parameter
			/// into another instance of NavBar.
			/// </remarks>
			/// <param name="c">The collection to copy.</param>
			public void AddRange(ICollection c)
			{
				// Each item goes through Add and gets a new panel. A non-button throws after
				// earlier items were already added.
				foreach (object button in c)
					Add(button);
			}

			/// <summary>
			/// Removes a <strong>Count</strong> number of items from the collection starting at the specified index.
			/// </summary>
			/// <param name="index">A zero-based index indicating the starting index at which the items will be removed.</param>
			/// <param name="count">The number of items to remove.</param>
			public void RemoveRange(int index, int count)
			{
				// Runs from the end so each removal leaves the indexes still to be removed
				// unshifted.
				for (int i = index + count - 1; i >= index; i--)
					RemoveAt(i);
			}
			#endregion
		}

		internal C1NavBarPanel Panel
		{
			get { return _panel; }
			set { _panel = value; }
		}

		/// <summary>
		/// Clears the fields directly with no repaint or dock notification, and sets the default
		/// flag again.
		/// </summary>
		internal void Reset2()
		{
			_isDefault = true;
			_panelHeader = "";
			_text = "";
			_imageTransparentColor = Color.Empty;
			_smallImage = null;
			_image = null;
		}

		/// <summary>
		/// True only while the default flag is set and no header, text, transparency colour or
		/// image is set.
		/// </summary>
		internal bool IsEmpty()
		{
			if (!_isDefault)
				return false;
			if (_panelHeader != "")
				return false;
			if (!MiscHelper.IsEmptyString(_text))
				return false;
			if (!_imageTransparentColor.IsEmpty)
				return false;
			if (_smallImage != null)
				return false;
			if (_image != null)
				return false;
			return true;
		}

		internal void SetActive(bool value)
		{
			_isDefault = value;
		}

		// notify C1NavBar about modifications that affect visual appearance
		private void Invalidate()
		{
			if (NavBar != null)
				NavBar.InvalidateButton(this);
		}

		// notify C1NavBar about modification of panel header
		private void FireDockChanged(bool setSelectedPanel)
		{
			if (NavBar != null)
				NavBar.FireModifyDock(setSelectedPanel);
		}
	}
}
