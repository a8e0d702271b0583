using System.ComponentModel;

namespace C1.Win.Command
{
	/// <summary>
	/// Property category shown by the designer.
	/// </summary>
	internal sealed class C1CategoryAttribute : CategoryAttribute
	{
		public C1CategoryAttribute(string category)
			: base(category)
		{
		}
	}
}
