namespace C1.Win.Command.Localization
{
	/// <summary>
	/// Texts the library shows or throws.
	/// </summary>
	internal static class Strings
	{
		/// <summary>
		/// Start of a button's text while none is set; the button's ID follows it.
		/// </summary>
		public static string PanelDefaultName
		{
			get { return "Panel"; }
		}

		public static string OnlyOutPagesInOutPages
		{
			get { return "Only C1NavBarButton objects can be placed in the button collection."; }
		}

		public static string ObjectNotInCollection
		{
			get { return "The object is not in the collection."; }
		}
	}
}
