/*
 * Gives the key for a user's DP id, maps two named values onto generic column keys, and lists the
 * slash-prefixed paths for listing, pre-editing and editing DPs.
 */
namespace Constants
{
	public class UserDPBean
	{
		public UserDPBean()
		{
		}

		public static string f_DpId = "UDPDPId";
		/// <summary>
		/// These two values point at generic numbered columns, so the column named in the key, not
		/// the field name, is what gets read.
		/// </summary>
		public static string DPAccountNumber = "UDPField4";
		public static string DPSystem = "UDPField6";

		public static string URL_LIST_DP = "/ListDps";
		public static string URL_PRE_EDIT_DP  = "/PreEditDp";
		public static string URL_EDIT_DP  = "/EditDp";

	}
}
