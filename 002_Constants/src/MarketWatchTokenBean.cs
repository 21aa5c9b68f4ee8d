/*
 * Supplies the column keys and table name for market-watch token rows, which link a watch list
 * (MwId) and an exchange id to a token. All members are static strings apart from one hand-set
 * count.
 */
namespace Constants
{
	public class MarketWatchTokenBean
	{
		public MarketWatchTokenBean() { }

		public static string f_Id = "MWTID";
		public static string f_MwId = "MWTMWID";
		public static string f_ExId = "MWTEXID";

		public static string f_SegmentId = "MWTSegmentId";
		public static string f_Token = "MWTToken";
		/// <summary>
		/// These two token keys use an MW prefix instead of MWT, so a lookup must use the exact
		/// text.
		/// </summary>
		public static string f_MwNseToken = "MWNSEToken";
		public static string f_MwBseToken = "MWBSEToken";
		public static string f_CreatedBy = "MWTCreatedBy";
		public static string f_CreatedAt = "MWTCreatedAt";
		public static string f_LastUpdatedBy = "MWTLastUpdatedBy";
		public static string f_LastUpdatedAt = "MWTLastUpdatedAt";
		public static string f_Field1 = "MWTFIELD1";
		public static string f_Field2 = "MWTFIELD2";
		public static string f_Field3 = "MWTFIELD3";
		public static string f_Field4 = "MWTFIELD4";
		public static string f_RowState = "MWTROWSTATE";
		public static string f_RowNo = "MWTRowNo";
		public static string f_LegId = "MWTLegId";
		/// <summary>
		/// This is a table name, not a column key, as its T_ prefix marks.
		/// </summary>
		public static string T_MarketWatchTokensTable = "MarketWatchTokens";
		/// <summary>
		/// Fixed at 16 as a literal and not derived from the keys above.
		/// </summary>
		public static int NUMBER_OF_MARKETWATCHTOKEN_PARAMETERS = 16;
	}
}
