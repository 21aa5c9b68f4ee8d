using System;

namespace Constants
{
	/// <summary>First field of the lines DirectController sends (005's beans).</summary>
	public class MessageIdentifiers
	{
		public const string MESSAGE_MARKET_BY_PRICE_TEXT = "60";
		public const string MESSAGE_Concise_Index = "69";
	}
}
