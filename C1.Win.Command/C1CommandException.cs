using System;

namespace C1.Win.Command
{
	/// <summary>
	/// The error the C1.Win.Command collections throw for a wrong item.
	/// </summary>
	public class C1CommandException : Exception
	{
		/// <summary>
		/// Initializes a new instance of the C1CommandException class with the given message.
		/// </summary>
		public C1CommandException(string message)
			: base(message)
		{
		}
	}
}
