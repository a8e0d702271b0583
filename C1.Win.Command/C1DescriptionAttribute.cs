using System.ComponentModel;

namespace C1.Win.Command
{
	/// <summary>
	/// Property description shown by the designer. The key names the text; only the given text is kept.
	/// </summary>
	internal sealed class C1DescriptionAttribute : DescriptionAttribute
	{
		public C1DescriptionAttribute(string key, string text)
			: base(text)
		{
		}
	}
}
