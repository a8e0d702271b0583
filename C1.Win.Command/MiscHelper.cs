namespace C1.Win.Command
{
	internal static class MiscHelper
	{
		/// <summary>
		/// True for null or a string of length zero.
		/// </summary>
		internal static bool IsEmptyString(string value)
		{
			return string.IsNullOrEmpty(value);
		}
	}
}
