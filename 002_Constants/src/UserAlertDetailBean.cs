/*
 * Holds the codes a user alert is stored with: fourteen price types, numbered "1" to "14", and
 * three comparison types, numbered "1" to "3".
 */
using System;

namespace Constants
{
	/// <summary>Price types and comparison types of a user alert.</summary>
	public class UserAlertDetailBean
	{
		/// <summary>
		/// Price type codes run one after another from "1" to "14" with no gaps.
		/// </summary>
		public const string PRICETYPE_LTP_VALUE = "1";
		public const string PRICETYPE_LTPCHANGE_VALUE = "2";
		public const string PRICETYPE_LTPCHANGE_PERCENTAGE_VALUE = "3";
		public const string PRICETYPE_MBPBUY_VALUE = "4";
		public const string PRICETYPE_MBPSELL_VALUE = "5";
		public const string PRICETYPE_TRADEVOLUME_VALUE = "6";
		public const string PRICETYPE_TRADEVOLUMEVALUE_VALUE = "7";
		public const string PRICETYPE_UPPERCIRCUIT_VALUE = "8";
		public const string PRICETYPE_LOWERCIRCUIT_VALUE = "9";
		public const string PRICETYPE_ARBITRAG_VALUE = "10";
		public const string PRICETYPE_ARBITRAG_PERCENTAGE_VALUE = "11";
		public const string PRICETYPE_INDEX_VALUE = "12";
		public const string PRICETYPE_INDEXCHANGE_VALUE = "13";
		public const string PRICETYPE_INDEXCHANGE_PERCENTAGE_VALUE = "14";

		/// <summary>
		/// The comparison codes reuse "1" to "3". A code such as "2" means LTP change as a price
		/// type and greater-or-equal as a comparison, so it is only meaningful together with its
		/// field.
		/// </summary>
		public const string TYPE_EQUAL_VALUE = "1";
		public const string TYPE_GREATER_EQUAL_VALUE = "2";
		public const string TYPE_LESS_EQUAL_VALUE = "3";
	}
}
