/*
 * Parses a pipe-separated order message into private typed fields and also lists the text keys
 * used for order records. setMessageForClient splits the text on '|' and reads positions 0 to 69
 * strictly in the order of the field declarations, so the message layout and the field list must
 * change together. Numeric positions become long, three become DateTime, and the rest stay
 * strings. The static keys and the count of 78 are separate from the parser: they are not used by
 * it and do not match its 70 positions.
 */
using System;

namespace Constants
{
	public class OrderBean
	{
		/// <summary>
		/// The private fields are declared in the same order as the positions setMessageForClient
		/// reads, from id at 0 to rowState at 69. Inserting a field means shifting every later
		/// index.
		/// </summary>
		private long id;
		private long exchange;
		private long market;
		private long segment;
		private long nseToken;
		private long bseToken;
		private long token;
		private string isIn;
		private string instrumentType;
		private string symbol;
		private string series;
		/// <summary>
		/// Values such as expiryDate, strikePrice, price and triggerPrice are kept as long integers
		/// exactly as parsed, with no scaling or date conversion, so their units come from the
		/// message producer.
		/// </summary>
		private long expiryDate;
		private long strikePrice;
		private string optionType;
		private long logTime;
		private long transactionCode;
		private long errorCode;
		private long usId;
		private string usLoginId;
		private long submitStatus;
		private long orderNumber;
		private long bookType;
		private long buySellIndicator;
		private long volume;
		private long volumeRemaining;
		private long disclosedVolume;
		private long disclosedVolumeRemaining;
		private long minimumVolume;
		private long volumeFilledToday;
		private long price;
		private long triggerPrice;
		private long flags;
		private string broker;
		private long traderId;
		private long branchId;
		private string remarks;
		private long entryDateTime;
		private long lastModifiedDateTime;
		private string participantType;
		private long competitorPeriod;
		private long solicitorPeriod;
		private string modifiedCancelledBy;
		private long reasonCode;
		private long auctionNumber;
		private string counterPartyBroker;
		private string suspendedSecurity;
		private long goodTillDate;
		private string settlor;
		private long proClientIndicator;
		private long settlementPeriod;
		private long caLevel;
		private string openClose;
		private string coverUnCover;
		private string giveUpFlag;
		private long purpose;
		private long adminUsId;
		private string reason;
		private long status;
		private long expectedApproverId;
		private long actualApproverId;
		private string approverRemarks;
		private long createdBy;
		/// <summary>
		/// Only createdAt, lastUpdatedAt and field2 are DateTime; every other date-like field is a
		/// long.
		/// </summary>
		private DateTime createdAt;
		private long lastUpdatedBy;
		private DateTime lastUpdatedAt;
		private long field1;
		private DateTime field2;
		private string field3;
		private string field4;
		private long rowState;

		public String getMessageForClient()
		{
			return "";
		}

		/// <summary>
		/// Overwrites the fields from one message. For "5|1|2|…" id becomes 5, exchange 1 and
		/// market 2. Assignment runs top to bottom, so if a part fails to convert, the fields
		/// before it already hold new values and the rest keep old ones.
		/// </summary>
		public void setMessageForClient(string pMessage)
		{
			// A null message throws NullReferenceException at Split. Text without '|' gives one
			// part, and GetValue(1) then throws IndexOutOfRangeException.
			string str = pMessage;
			Array arr;
			// Split keeps empty parts, so "a||b" gives three parts and positions stay aligned even
			// when a value is blank.
			arr = str.Split('|');
			// Every part is text: numeric fields are converted from it to long.
			id = Convert.ToInt64(arr.GetValue(0));
			// Convert.ToInt64 on a string part parses with the current culture: "7" gives 7 and
			// surrounding spaces are accepted. An empty part or "7.5" throws FormatException, and
			// a value beyond the long range throws OverflowException.
			exchange = Convert.ToInt64(arr.GetValue(1));
			market = Convert.ToInt64(arr.GetValue(2));
			segment = Convert.ToInt64(arr.GetValue(3));
			nseToken = Convert.ToInt64(arr.GetValue(4));
			bseToken = Convert.ToInt64(arr.GetValue(5));
			token = Convert.ToInt64(arr.GetValue(6));
			// String positions are copied as they are, so an empty part becomes an empty string
			// rather than an error.
			isIn = arr.GetValue(7).ToString();
			instrumentType =arr.GetValue(8).ToString();
			symbol = arr.GetValue(9).ToString();
			series = arr.GetValue(10).ToString();
			expiryDate = Convert.ToInt64(arr.GetValue(11));
			strikePrice = Convert.ToInt64(arr.GetValue(12));
			optionType = arr.GetValue(13).ToString();
			logTime =Convert.ToInt64(arr.GetValue(14));
			transactionCode =Convert.ToInt64(arr.GetValue(15));
			errorCode =Convert.ToInt64(arr.GetValue(16));
			usId =Convert.ToInt64(arr.GetValue(17));
			usLoginId =arr.GetValue(18).ToString();
			submitStatus =Convert.ToInt64(arr.GetValue(19));
			orderNumber = Convert.ToInt64(arr.GetValue(20));
			bookType = Convert.ToInt64(arr.GetValue(21));
			buySellIndicator = Convert.ToInt64(arr.GetValue(22));
			volume = Convert.ToInt64(arr.GetValue(23));
			volumeRemaining = Convert.ToInt64(arr.GetValue(24));
			disclosedVolume = Convert.ToInt64(arr.GetValue(25));
			disclosedVolumeRemaining = Convert.ToInt64(arr.GetValue(26));
			minimumVolume = Convert.ToInt64(arr.GetValue(27));
			volumeFilledToday = Convert.ToInt64(arr.GetValue(28));
			price = Convert.ToInt64(arr.GetValue(29));
			triggerPrice = Convert.ToInt64(arr.GetValue(30));
			flags = Convert.ToInt64(arr.GetValue(31));
			broker =arr.GetValue(32).ToString();
			traderId = Convert.ToInt64(arr.GetValue(33));
			branchId = Convert.ToInt64(arr.GetValue(34));
			remarks = arr.GetValue(35).ToString();
			entryDateTime =  Convert.ToInt64(arr.GetValue(36));
			lastModifiedDateTime = Convert.ToInt64(arr.GetValue(37)); 
			participantType = arr.GetValue(38).ToString();
			competitorPeriod = Convert.ToInt64(arr.GetValue(39));
			solicitorPeriod = Convert.ToInt64(arr.GetValue(40));
			modifiedCancelledBy = arr.GetValue(41).ToString();
			reasonCode = Convert.ToInt64(arr.GetValue(42));
			auctionNumber =Convert.ToInt64(arr.GetValue(43));
			counterPartyBroker = arr.GetValue(44).ToString();
			suspendedSecurity = arr.GetValue(45).ToString();
			goodTillDate = Convert.ToInt64(arr.GetValue(46));
			settlor = arr.GetValue(47).ToString();
			proClientIndicator = Convert.ToInt64(arr.GetValue(48));
			settlementPeriod = Convert.ToInt64(arr.GetValue(49));
			caLevel = Convert.ToInt64(arr.GetValue(50));
			openClose = arr.GetValue(51).ToString();
			coverUnCover = arr.GetValue(52).ToString();
			giveUpFlag = arr.GetValue(53).ToString();
			purpose = Convert.ToInt64(arr.GetValue(54));
			adminUsId = Convert.ToInt64(arr.GetValue(55));
			reason = arr.GetValue(56).ToString();
			status = Convert.ToInt64(arr.GetValue(57));
			expectedApproverId = Convert.ToInt64(arr.GetValue(58));
			actualApproverId = Convert.ToInt64(arr.GetValue(59));
			approverRemarks = arr.GetValue(60).ToString();
			createdBy = Convert.ToInt64(arr.GetValue(61));
			// Positions 62, 64 and 66 are converted to DateTime, not long.
			createdAt = Convert.ToDateTime(arr.GetValue(62));
			lastUpdatedBy = Convert.ToInt64(arr.GetValue(63));
			lastUpdatedAt = Convert.ToDateTime(arr.GetValue(64));
			field1 = Convert.ToInt64(arr.GetValue(65));
			field2 = Convert.ToDateTime(arr.GetValue(66));
			field3 = arr.GetValue(67).ToString();
			field4 = arr.GetValue(68).ToString();
			// Position 69 is the last one read. A message needs at least 70 parts, and any parts
			// after the seventieth are ignored.
			rowState = Convert.ToInt64(arr.GetValue(69));


		}
		/// <summary>
		/// These key names are static and independent of the parser. Several, such as f_Name,
		/// f_Group and the profit and stop-loss trigger prices, have no matching private field, and
		/// f_Exchange and f_Market name keys for fields the parser also fills.
		/// </summary>
		public static string f_Id = "OEID";
		public static string f_TableName = "OETableName";
		public static string f_Direction = "OEDirection";
		public static string f_Source = "OESource";
		public static string f_Destination = "OEDestination";
		public static string f_Market = "OEMarket";
		public static string f_Segment = "OESegment";
		public static string f_NseToken = "OENSEToken";
		public static string f_BseToken = "OEBSEToken";
		public static string f_Token = "OEToken";
		public static string f_IsIn = "OEISIN";
		public static string f_InstrumentType = "OEInstrumentType";
		public static string f_Symbol = "OESymbol";
        public static string f_Name = "OENAME";
		public static string f_Series = "OESeries";
        public static string f_Group = "OEGroup";
		public static string f_ExpiryDate = "OEExpiryDate";
		public static string f_StrikePrice = "OEStrikePrice";
		public static string f_OptionType = "OEOptionType";
		public static string f_MessageType = "OEMessageType";
		public static string f_Type = "OEType";
		public static string f_TimeStamp = "OETimestamp";
		public static string f_LogTime = "OELogTime";
		public static string f_AlphaChar = "OEAlphaChar";
		public static string f_TransactionCode = "OETransactionCode";
		public static string f_ErrorCode = "OEErrorCode";
		public static string f_TimeStamp1 = "OETimestamp1";
		public static string f_TimeStamp2 = "OETimestamp2";
		public static string f_UsId = "OEUSID";
		public static string f_UsLoginId = "OEUSLOGINID";
		public static string f_SubmitStatus = "OESubmitStatus";
		public static string f_OrderNumber = "OEOrderNumber";
		public static string f_BookType = "OEBookType";
		public static string f_BuySellIndicator = "OEBuySellIndicator";
		public static string f_Volume = "OEVolume";
		public static string f_VolumeRemaining = "OEVolumeRemaining";
		public static string f_DisclosedVolume = "OEDisclosedVolume";
		public static string f_DisclosedVolumeRemaining = "OEDisclosedVolumeRemaining";
		public static string f_MinimumVolume = "OEMinimumVolume";
		public static string f_VolumeFilledToday = "OEVolumeFilledToday";
		public static string f_Price = "OEPrice";
		public static string f_TriggerPrice = "OETriggerPrice";
        /// <summary>
        /// These two trigger price keys exist next to f_TriggerPrice, and the parser stores only
        /// the single triggerPrice.
        /// </summary>
        public static string f_ProfitTriggerPrice = "OEProfitTriggerPrice";
        public static string f_StopLossTriggerPrice = "OEStopLossTriggerPrice";
		public static string f_Flags = "OEFlags";
		public static string f_Broker = "OEBroker";
		public static string f_TraderId = "OETraderId";
		public static string f_BranchId = "OEBranchId";
		public static string f_Remarks = "OERemarks";
		public static string f_EntryDateTime = "OEEntryDateTime";
		public static string f_LastModifiedDateTime = "OELastModifiedDateTime";
		public static string f_ParticipantType = "OEParticipantType";
		public static string f_CompetitorPeriod = "OECompetitorPeriod";
		public static string f_SolicitorPeriod = "OESolicitorPeriod";
		public static string f_ModifiedCancelledBy = "OEModifiedCancelledBy";
		public static string f_ReasonCode = "OEReasonCode";
		public static string f_AuctionNumber = "OEAuctionNumber";
		public static string f_CounterPartyBroker = "OECounterPartyBroker";
		public static string f_SuspendedSecurity = "OESuspendedSecurity";
		public static string f_GoodTillDate = "OEGoodTillDate";
        /// <summary>
        /// f_GoodTillTime is a key beside f_GoodTillDate; the parser reads only the date, as a
        /// long.
        /// </summary>
        public static string f_GoodTillTime = "OEGoodTillTime";
		public static string f_Settlor = "OESettlor";
		public static string f_ProClientIndicator = "OEProClientIndicator";
		public static string f_SettlementPeriod = "OESettlementPeriod";
		public static string f_CaLevel = "OECALevel";
		public static string f_OpenClose = "OEOpenClose";
		public static string f_CoverUnCover = "OECoverUnCover";
		public static string f_GiveUpFlag = "OEGiveUpFlag";
		public static string f_Purpose = "OEPurpose";
		public static string f_AdminUsId = "OEAdminUSID";
		public static string f_Reason = "OEReason";
		public static string f_Status = "OEStatus";
		public static string f_ExpectedApproverId = "OEExpectedApproverID";
		public static string f_ActualApproverId = "OEActualApproverId";
		public static string f_ApproverRemarks = "OEApproverRemarks";
        public static string f_IntuitionalClient = "OEIntuitionalClient";
        public static string f_SellDestination = "OESellDestination";
        public static string f_BuyDestination = "OEBuyDestination";
        public static string f_BuyPrice = "OEBuyPrice";
        public static string f_SellPrice = "OESellPrice";
		public static string f_CreatedBy = "OECreatedBy";
		public static string f_CreatedAt = "OECreatedAt";
		public static string f_LastUpdatedBy = "OELastUpdatedBy";
		public static string f_LastUpdatedAt = "OELastUpdatedAt";
		public static string f_Field1 = "OEFIELD1";
		public static string f_Field2 = "OEFIELD2";
		public static string f_Field3 = "OEFIELD3";
		public static string f_Field4 = "OEFIELD4";
		public static string f_RowState = "OEROWSTATE";
		/// <summary>
		/// f_AuctionId, f_BlockDeal, f_DeptSegment, f_NegotiatingClients, f_DeliveryCentre and
		/// f_Identifier have no OE prefix (f_AuctionId is also lower case), so they must be matched
		/// exactly as written.
		/// </summary>
		public static string f_AuctionId = "auctionid";
		public static string f_BlockDeal = "BlockDeal";
		public static string f_AON = "OEAON";
		public static string f_SettlementType = "OESettlementType";
		/// <summary>
		/// These estimate keys and the value keys after them have no counterpart in the pipe
		/// message layout.
		/// </summary>
		public static string f_EstAccruedInterest = "OEEstAccruedInterest";
		public static string f_EstConsideration = "OEEstConsideration";
		public static string f_EstYieldToMaturity = "OEEstYieldToMaturity";
		public static string f_Value = "OEValue";
		public static string f_DisclosedValue = "OEDisclosedValue";

		public static string f_DeptSegment = "DeptSegment";
		public static string f_NegotiatingClients = "NegotiatingClients";
		public static string f_Category = "OECategory";
		public static string f_DeliveryCentre = "DeliveryCentre";
		/// <summary>
		/// Set to 78 as a literal. It differs from the 70 positions setMessageForClient reads and
		/// is not computed from the keys, so neither number follows changes to the other.
		/// </summary>
		public static int NUMBER_OF_ORDER_PARAMETERS = 78;
		public static string f_Exchange = "OEExchange";
		public static string f_Identifier = "Identifier";

        	/// <summary>
        	/// The login-id and back-office keys below stand beside the numeric id keys above, for
        	/// example f_ExpectedApproverLoginID next to f_ExpectedApproverId.
        	/// </summary>
        	public static string f_USBackOfficeId = "OEUSBackOfficeId";
		public static string f_AdminUSBackOfficeId = "OEAdminUSBackOfficeId";
		public static string f_ExpectedApproverLoginID = "OEExpectedApproverLoginID";
		public static string f_ActualApproverLoginId = "OEActualApproverLoginId";
		public static string f_OldVolume = "OEOldVolume";
		public static string f_OldPrice = "OEOldPrice";
		/// <summary>
		/// f_OldVolume, f_OldPrice and f_ErrorMessage have no field in the parser; the message
		/// carries only the current volume, price and errorCode.
		/// </summary>
		public static string f_ErrorMessage = "OEErrorMessage";
		public static string f_CreatedByLoginId = "OECreatedByLoginId";
		public static string f_LastUpdatedByLoginId = "OELastUpdatedByLoginId";
    }
}
