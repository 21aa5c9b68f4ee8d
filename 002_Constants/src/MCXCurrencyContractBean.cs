/*
 * Lists the text keys for currency contract records of one exchange, using the same field layout
 * as the other contract class: margins, limits, dates, record-keeping keys, two servlet names and
 * a literal parameter count. All members are static; the empty constructor is not needed to read
 * any of them.
 */
namespace Constants
{
	public class MCXCurrencyContractBean
	{
		public MCXCurrencyContractBean() { }
 
		public static string f_Id = "MCCID";
        public static string f_Token = "MCCToken";

        /// <summary>
        /// The field is called InstrumentType but its value ends in InstrumentName, so reading
        /// "instrument type" returns whatever is stored under that name.
        /// </summary>
        public static string f_InstrumentType = "MCCInstrumentName";

        /// <summary>
        /// This holds the same string as f_ContractCode, so f_Symbol and f_ContractCode resolve to
        /// one key and always return the same value from a record.
        /// </summary>
        public static string f_Symbol = "MCCContractCode";

        public static string f_ExpiryDate = "MCCExpiryDate";
        /// <summary>
        /// This value has no MCC prefix and matches NSECurrencyContractBean.f_DisplayExpiryDate, so
        /// both classes refer to the same key for the displayed expiry.
        /// </summary>
        public static string f_DisplayExpiryDate = "DisplayExpiryDate";

        public static string f_StrikePrice = "MCCStrikePrice";

        public static string f_OptionType = "MCCOptionType";

        public static string f_UnderlyingAsset = "MCCUnderlyingAsset";

        public static string f_ContractCode = "MCCContractCode";
        public static string f_BasePrice = "MCCBasePrice";
        public static string f_ContractDescription = "MCCContractDescription";
        public static string f_QuotationUnit = "MCCQuotationUnit";
        public static string f_QuotationMetric = "MCCQuotationMetric";
        public static string f_BoardLot = "MCCBoardLot";
        public static string f_PriceTick = "MCCPriceTick";
        public static string f_NearMonthContract = "MCCNearMonthContract";
        public static string f_FarMonthContract = "MCCFarMonthContract";
        public static string f_StartDate = "MCCStartDate";
        public static string f_EndDate = "MCCEndDate";
        public static string f_TenderStartDate = "MCCTenderStartDate";
        public static string f_TenderEndDate = "MCCTenderEndDate";
        public static string f_DeliveryStartDate = "MCCDeliveryStartDate";
        public static string f_DeliveryEndDate = "MCCDeliveryEndDate";
        public static string f_MarginIndicator = "MCCMarginIndicator";
        public static string f_RegularBuyMargin = "MCCRegularBuyMargin";
        public static string f_RegularSellMargin = "MCCRegularSellMargin";
        /// <summary>
        /// These two values use a shorter prefix than their neighbours, and a lookup must use them
        /// exactly as written.
        /// </summary>
        public static string f_SpecialBuyMargin = "MCSpecialBuyMargin";
        public static string f_SpecialSellMargin = "MCSpecialSellMargin";
        public static string f_TenderBuyMargin = "MCCTenderBuyMargin";
        public static string f_TenderSellMargin = "MCCTenderSellMargin";
        public static string f_DeliveryBuyMargin = "MCCDeliveryBuyMargin";
        public static string f_DeliverySellMargin = "MCCDeliverySellMargin";
        /// <summary>
        /// The five limit keys separate limits that apply across all clients or own accounts from
        /// limits per client or per own account.
        /// </summary>
        public static string f_LimitForAllClient = "MCCLimitForAllClient";
        public static string f_LimitOnlyAllClient = "MCCLimitOnlyAllClient";
        public static string f_LimitOnlyAllOwn = "MCCLimitOnlyAllOwn";
        public static string f_LimitPerClient = "MCCLimitPerClient";
        public static string f_LimitPerOwn = "MCCLimitPerOwn";

        public static string f_Deleted = "MCCDeleted";
        public static string f_Remarks = "MCCRemarks";
        public static string f_CreatedBy = "MCCCreatedBy";
        public static string f_CreatedAt = "MCCCreatedAt";
        public static string f_LastUpdatedBy = "MCCLastUpdatedBy";
        public static string f_LastUpdatedAt = "MCCLastUpdatedAt";
        public static string f_Field1 = "MCCField1";
        public static string f_Field2 = "MCCField2";
        public static string f_Field3 = "MCCField3";
        public static string f_Field4 = "MCCField4";
        public static string f_RowState = "MCCRowState";
        /// <summary>
        /// Set to 51 as a literal and not computed from the fields. The keys declared after it
        /// leave it unchanged.
        /// </summary>
        public static int NUMBER_OF_PARAMETERS = 51;

        public static string f_PQFactor = "MCCPQFactor";
        public static string f_TradingUnit = "MCCTradingUnit";
        /// <summary>
        /// These servlet names carry no prefix or slash and are passed as plain names.
        /// </summary>
        public static string SERVLET_NAME_MCX_CURRENCY_CONTRACTS_SEARCH = "MCXCurrencyContractsSearch";
        public static string SERVLET_NAME_GET_MCX_CURRENCY_CONTRACT_DETAILS = "ListMCXCurrencyContracts";

	}
}
