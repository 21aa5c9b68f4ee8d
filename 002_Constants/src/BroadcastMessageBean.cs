/*
 * Defines the text keys for broadcast message records, each made of one prefix plus a field name,
 * along with a hand-set parameter count and the broadcast servlet's path. All members are static,
 * so nothing depends on an instance of the class.
 */
namespace Constants
{
	public class BroadcastMessageBean
	{
		public BroadcastMessageBean() { }
		public static string f_Id = "BMID";
		public static string f_MessageId = "BMMessageId";
		public static string f_TableName = "BMTableName";
		public static string f_Direction = "BMDirection";
		public static string f_Source = "BMSource";
		public static string f_Destination = "BMDestination";
		public static string f_Segment = "BMSegment";
		/// <summary>
		/// Three token keys are kept side by side: one per exchange plus a general one. Callers
		/// choose the key; nothing here maps one to another.
		/// </summary>
		public static string f_NseToken = "BMNSEToken";
		public static string f_BseToken = "BMBSEToken";
		public static string f_Token = "BMToken";
		public static string f_IsIn = "BMISIN";
		public static string f_InstrumentType = "BMInstrumentType";
		public static string f_Symbol = "BMSymbol";
		public static string f_Series = "BMSeries";
		public static string f_ExpiryDate = "BMExpiryDate";
		public static string f_StrikePrice = "BMStrikePrice";
		public static string f_OptionType = "BMOptionType";
		public static string f_MessageType = "BMMessageType";
		public static string f_Type = "BMType";
		/// <summary>
		/// TimeStamp, Timestamp1 and Timestamp2 are separate keys. The field name f_TimeStamp
		/// differs in case from its value's "Timestamp", and lookups use the value.
		/// </summary>
		public static string f_TimeStamp = "BMTimestamp";
		public static string f_LogTime = "BMLogTime";
		public static string f_AlphaChar = "BMAlphaChar";
		public static string f_TransactionCode = "BMTransactionCode";
		public static string f_ErrorCode = "BMErrorCode";
		public static string f_Timestamp1 = "BMTimestamp1";
		public static string f_Timestamp2 = "BMTimestamp2";
		public static string f_BranchId = "BMBranchId";
		public static string f_BrokerNumber = "BMBrokerNumber";
		public static string f_ActionCode = "BMActionCode";
		public static string f_Message = "BMMessage";
		public static string f_CreatedBy = "BMCreatedBy";
		public static string f_CreatedAt = "BMCreatedAt";
		public static string f_LastUpdatedBy = "BMLastUpdatedBy";
		public static string f_LastUpdatedAt = "BMLastUpdatedAt";
		public static string f_Field1 = "BMFIELD1";
		public static string f_Field2 = "BMFIELD2";
		public static string f_Field3 = "BMFIELD3";
		public static string f_Field4 = "BMFIELD4";
		public static string f_RowState = "BMROWSTATE";
		/// <summary>
		/// Set to 39 as a literal. It does not track the fields, and the keys declared below it do
		/// not change it.
		/// </summary>
		public static int NUMBER_OF_BROADCASTMESSAGE_PARAMETERS = 39;

		public static string f_USID = "BMUSID";
		public static string f_USBackOfficeId = "BMUSBackOfficeId";
		/// <summary>
		/// From f_ExchangeId to f_LastUpdatedByLoginId the values use a different prefix from the
		/// rest of the class, so lookups must use these strings exactly as written.
		/// </summary>
		public static string f_ExchangeId = "MBExchangeId";
		public static string f_MarketId = "MBMarketId";
		public static string f_SegmentId = "MBSegmentId";
		public static string f_BuySell = "MBBuySell";
		public static string f_CreatedByLoginId = "MBCreatedByLoginId";
		public static string f_LastUpdatedByLoginId = "MBLastUpdatedByLoginId";

		/// <summary>
		/// Unlike the bare servlet names in the contract classes, this value starts with a slash,
		/// so it is used as a path.
		/// </summary>
		public static string URL_BROADCAST_SERVLET = "/BroadcastServlet";
	}
}
