/*
 * Holds the pixel sizes that C1NavBar uses for layout, each scaled through the owner's ScaledInt,
 * ScaledSize or ScaledPadding. The constructor fills every value by calling the three loaders.
 * Base metrics scale fixed constants, image metrics scale the owner's image and strip settings,
 * and style metrics scale sizes read from the owner's Style. Each value is a snapshot from its
 * loader's last run, so a group goes stale until its loader is called again, and each loader can
 * be rerun on its own without touching the other groups.
 */
using System.Drawing;
using System.Windows.Forms;
using C1.Win.Command;

internal class NavBarMetrics
{
	/// <summary>
	/// Source of every scaling call and every setting read; a null owner makes the constructor
	/// throw at the first loader call.
	/// </summary>
	private C1NavBar _owner;

	private int _buttonSpacing;
	private int _buttonGap;
	private int _panelSpacing;
	private int _iconSpacing;
	private int _scrollOffset;
	private int _borderWidth;
	private int _doubleBorderWidth;
	private int _splitterWidth;
	private Size _imageSize;
	private int _imageIndent;
	private int _textImageGap;
	private int _stripHeight;
	private int _gripHeight;
	private int _buttonHeight;
	private Padding _buttonMargins;
	private Padding _gripMargins;
	private int _panelHeaderHeight;
	private int _sectionHeaderIndent;
	private int _sectionHeaderHeight;

	/// <summary>
	/// All three loaders run here so each property holds a scaled value before the first read; none
	/// of them reads another group's results.
	/// </summary>
	public NavBarMetrics(C1NavBar owner)
	{
		this._owner = owner;
		LoadBaseMetrics();
		LoadImageMetrics();
		LoadStyleMetrics();
	}

	/// <summary>
	/// Each property has a private setter, so only the loaders in this class change its value.
	/// </summary>
	public int ButtonSpacing
	{
		get
		{
			return _buttonSpacing;
		}
		private set
		{
			_buttonSpacing = value;
		}
	}

	public int ButtonGap
	{
		get
		{
			return _buttonGap;
		}
		private set
		{
			_buttonGap = value;
		}
	}

	public int PanelSpacing
	{
		get
		{
			return _panelSpacing;
		}
		private set
		{
			_panelSpacing = value;
		}
	}

	public int IconSpacing
	{
		get
		{
			return _iconSpacing;
		}
		private set
		{
			_iconSpacing = value;
		}
	}

	public int ScrollOffset
	{
		get
		{
			return _scrollOffset;
		}
		private set
		{
			_scrollOffset = value;
		}
	}

	public int BorderWidth
	{
		get
		{
			return _borderWidth;
		}
		private set
		{
			_borderWidth = value;
		}
	}

	public int DoubleBorderWidth
	{
		get
		{
			return _doubleBorderWidth;
		}
		private set
		{
			_doubleBorderWidth = value;
		}
	}

	public int SplitterWidth
	{
		get
		{
			return _splitterWidth;
		}
		private set
		{
			_splitterWidth = value;
		}
	}

	public Size ImageSize
	{
		get
		{
			return _imageSize;
		}
		private set
		{
			_imageSize = value;
		}
	}

	public int ImageIndent
	{
		get
		{
			return _imageIndent;
		}
		private set
		{
			_imageIndent = value;
		}
	}

	public int TextImageGap
	{
		get
		{
			return _textImageGap;
		}
		private set
		{
			_textImageGap = value;
		}
	}

	public int StripHeight
	{
		get
		{
			return _stripHeight;
		}
		private set
		{
			_stripHeight = value;
		}
	}

	public int GripHeight
	{
		get
		{
			return _gripHeight;
		}
		private set
		{
			_gripHeight = value;
		}
	}

	public int ButtonHeight
	{
		get
		{
			return _buttonHeight;
		}
		private set
		{
			_buttonHeight = value;
		}
	}

	public Padding ButtonMargins
	{
		get
		{
			return _buttonMargins;
		}
		private set
		{
			_buttonMargins = value;
		}
	}

	public Padding GripMargins
	{
		get
		{
			return _gripMargins;
		}
		private set
		{
			_gripMargins = value;
		}
	}

	public int PanelHeaderHeight
	{
		get
		{
			return _panelHeaderHeight;
		}
		private set
		{
			_panelHeaderHeight = value;
		}
	}

	public int SectionHeaderIndent
	{
		get
		{
			return _sectionHeaderIndent;
		}
		private set
		{
			_sectionHeaderIndent = value;
		}
	}

	public int SectionHeaderHeight
	{
		get
		{
			return _sectionHeaderHeight;
		}
		private set
		{
			_sectionHeaderHeight = value;
		}
	}

	/// <summary>
	/// These sizes come from constants rather than owner settings, so only a change in scaling
	/// alters them.
	/// </summary>
	public void LoadBaseMetrics()
	{
		ButtonSpacing = _owner.ScaledInt(16);
		ButtonGap = _owner.ScaledInt(16);
		PanelSpacing = _owner.ScaledInt(22);
		IconSpacing = _owner.ScaledInt(18);
		ScrollOffset = _owner.ScaledInt(12);
		BorderWidth = _owner.ScaledInt(1);
		// Doubled after scaling, so it stays exactly twice BorderWidth whatever rounding ScaledInt
		// applies: a scaled width of 2 gives 4.
		DoubleBorderWidth = BorderWidth * 2;
		SplitterWidth = _owner.ScaledInt(3);
	}

	/// <summary>
	/// Copies the owner's current values; later changes to these owner properties show up here only
	/// after this method runs again.
	/// </summary>
	public void LoadImageMetrics()
	{
		ImageSize = _owner.ScaledSize(_owner.ImageScalingSize);
		ImageIndent = _owner.ScaledInt(_owner.ImageIndent);
		TextImageGap = _owner.ScaledInt(_owner.TextImageGap);
		StripHeight = _owner.ScaledInt(_owner.StripHeight);
	}

	/// <summary>
	/// Reads nested Style objects, so Style, Grip, Button, Panel.Header and Section.Header must all
	/// be non-null when this runs.
	/// </summary>
	public void LoadStyleMetrics()
	{
		GripHeight = _owner.ScaledInt(_owner.Style.Grip.Height);
		ButtonHeight = _owner.ScaledInt(_owner.Style.Button.Height);
		ButtonMargins = _owner.ScaledPadding(_owner.Style.Button.Margins);
		GripMargins = _owner.ScaledPadding(_owner.Style.Grip.Margins);
		PanelHeaderHeight = _owner.ScaledInt(_owner.Style.Panel.Header.Height);
		SectionHeaderIndent = _owner.ScaledInt(_owner.Style.Section.Header.Indent);
		SectionHeaderHeight = _owner.ScaledInt(_owner.Style.Section.Header.Height);
	}
}
