/*
 * Holds the exact text keys for one contract type's records and two servlet names for searching
 * and listing those contracts. Every key shares the same prefix before its field name. All members
 * are static fields, so callers read them straight off the class and never need the empty
 * constructor. The integer NUMBER_OF_PARAMETERS sits among the strings but is a hand-set literal,
 * not something computed from them.
 */
namespace Constants
{
	public class AFXContractBean
	{
		public AFXContractBean() { }
		/// <summary>
		/// Each value is the literal key text, so renaming a value changes what gets looked up or
		/// written, while renaming only the field changes nothing at run time. Matching is by exact
		/// spelling and case, including the prefix.
		/// </summary>
		public static string f_Id = "BINXID";
        public static string f_SequenceId = "BINXSequenceId";
		public static string f_InstrumentName = "BINXInstrumentName";
		public static string f_InstrumentId = "BINXInstrumentId";
        public static string f_Token = "BINXToken";

        public static string f_UnderlyingAsset = "BINXUnderlyingAsset";

        public static string f_ContractCode = "BINXContractCode";

        public static string f_StrikePrice = "BINXStrikePrice";

        public static string f_OptionType = "BINXOptionType";
        public static string f_CommodityAsset = "BINXCommodityAsset";
        public static string f_CommodityGroup = "BINXCommodityGroup";
        /// <summary>
        /// Two expiry keys are kept: one for the stored expiry date and one for the date as shown.
        /// Code that reads or writes one has no link here to the other.
        /// </summary>
        public static string f_ExpiryDate = "BINXExpiryDate";
        public static string f_DisplayExpiryDate = "BINXDisplayExpiryDate";
        public static string f_BasePrice = "BINXBasePrice";
        public static string f_ContractDescription = "BINXContractDescription";
        public static string f_QuotationUnit = "BINXQuotationUnit";
        public static string f_QuotationMetric = "BINXQuotationMetric";
        public static string f_BoardLot = "BINXBoardLot";
        public static string f_PriceTick = "BINXPriceTick";
        public static string f_NearMonthContract = "BINXNearMonthContract";
        public static string f_FarMonthContract = "BINXFarMonthContract";
        public static string f_StartDate = "BINXStartDate";
        public static string f_EndDate = "BINXEndDate";
        public static string f_TenderStartDate = "BINXTenderStartDate";
        public static string f_TenderEndDate = "BINXTenderEndDate";
        public static string f_DeliveryStartDate = "BINXDeliveryStartDate";
        public static string f_DeliveryEndDate = "BINXDeliveryEndDate";
        public static string f_MarginIndicator = "BINXMarginIndicator";
        /// <summary>
        /// The margin keys come in buy/sell pairs for the regular, special, tender and delivery
        /// cases, so a new margin kind needs both keys to keep the pattern.
        /// </summary>
        public static string f_RegularBuyMargin = "BINXRegularBuyMargin";
        public static string f_RegularSellMargin = "BINXRegularSellMargin";
        public static string f_SpecialBuyMargin = "BINXSpecialBuyMargin";
        public static string f_SpecialSellMargin = "BINXSpecialSellMargin";
        public static string f_TenderBuyMargin = "BINXTenderBuyMargin";
        public static string f_TenderSellMargin = "BINXTenderSellMargin";
        public static string f_DeliveryBuyMargin = "BINXDeliveryBuyMargin";
        public static string f_DeliverySellMargin = "BINXDeliverySellMargin";
        public static string f_LimitForAllClient = "BINXLimitForAllClient";
        public static string f_LimitOnlyAllClient = "BINXLimitOnlyAllClient";
        public static string f_LimitOnlyAllOwn = "BINXLimitOnlyAllOwn";
        public static string f_LimitPerClient = "BINXLimitPerClient";
        public static string f_LimitPerOwn = "BINXLimitPerOwn";

        /// <summary>
        /// The block from Deleted to RowState holds record-keeping keys. Field1 to Field4 are
        /// generic extra slots whose meaning this class does not define.
        /// </summary>
        public static string f_Deleted = "BINXDeleted";
        public static string f_Remarks = "BINXRemarks";
        public static string f_CreatedBy = "BINXCreatedBy";
        public static string f_CreatedAt = "BINXCreatedAt";
        public static string f_LastUpdatedBy = "BINXLastUpdatedBy";
        public static string f_LastUpdatedAt = "BINXLastUpdatedAt";
        public static string f_Field1 = "BINXField1";
        public static string f_Field2 = "BINXField2";
        public static string f_Field3 = "BINXField3";
        public static string f_Field4 = "BINXField4";
        public static string f_RowState = "BINXRowState";
        /// <summary>
        /// Fixed at 51 and not derived from the fields above. Adding or removing a key leaves it
        /// unchanged, so any code that relies on it must be updated by hand.
        /// </summary>
        public static int NUMBER_OF_PARAMETERS = 51;

        /// <summary>
        /// These keys are declared after NUMBER_OF_PARAMETERS, and the count's value does not
        /// change because of them.
        /// </summary>
        public static string f_PQFactor = "BINXPQFactor";
        public static string f_TradingUnit = "BINXTradingUnit";
        /// <summary>
        /// These are bare servlet names, with no key prefix and no leading slash, unlike the f_
        /// keys.
        /// </summary>
        public static string SERVLET_NAME_AFX_CONTRACTS_SEARCH = "AFXContractsSearch";
        public static string SERVLET_NAME_GET_AFX_CONTRACT_DETAILS = "ListAFXContracts";
	}
}
