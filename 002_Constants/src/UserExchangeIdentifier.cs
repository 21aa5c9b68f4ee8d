/*
 * Names the column keys for a user's per-exchange identifiers (exchange, market, segment, trader,
 * broker and others) and three servlet names for adding, listing and deleting them.
 */
namespace Constants
{
	public class UserExchangeIdentifier
	{
		public UserExchangeIdentifier() { }

		public static string f_Id = "UEIID";
		public static string f_Exchange = "UEIExchange";
		public static string f_Market = "UEIMarket";
		public static string f_Segment = "UEISegment";
		public static string f_PinCode = "UEIPincode";
		public static string f_BranchCode = "UEIBranchCode";
		public static string f_ClientId = "UEIClientId";
		public static string f_ProgramTrading = "UEIProgramTrading";
		public static string f_VendorCode = "UEIVendorCode";
		public static string f_UserId = "UEIUserId";
		public static string f_TraderId = "UEITraderId";
		public static string f_BrokerId = "UEIBrokerId";
		public static string f_NnfExchangeId = "UEINNFExchangeId";
		/// <summary>
		/// The record-keeping keys use a UD prefix instead of UEI, so they must be matched exactly
		/// as written.
		/// </summary>
		public static string f_CreatedBy = "UDCreatedBy";
		public static string f_CreatedAt = "UDCreatedAt";
		public static string f_LastUpdatedBy = "UDLastUpdatedBy";
		public static string f_LastUpdatedAt = "UDLastUpdatedAt";
		public static string f_Field1 = "UDFIELD1";
		public static string f_Field2 = "UDFIELD2";
		public static string f_Field3 = "UDFIELD3";
		public static string f_Field4 = "UDFIELD4";
		public static string f_RowState = "UDROWSTATE";
        /// <summary>
        /// The field names differ in case ("EXCHANGEiDENTIFIER"), but the values are ordinary
        /// servlet names.
        /// </summary>
        public static string SERVLET_NAME_ADD_EXCHANGEiDENTIFIER = "AddUserExchangeIdentifier";
        public static string SERVLET_NAME_FIND_EXCHANGEIDENTIFIER = "ListUserExchangeIdentifier";
        public static string SERVLET_NAME_DELETE_EXCHANGEiDENTIFIER = "DeleteUserExchangeIdentifier";
	}
}
