/*
 * Lists the text keys for another exchange's currency contract records, ending with a literal
 * parameter count and two servlet names for listing and searching. All members are static, and
 * most values are upper-case with an NCC prefix.
 */
namespace Constants
{
	public class NSECurrencyContractBean
	{
		public NSECurrencyContractBean() { }


        public static string f_Id = "NCCID";
        /// <summary>
        /// The token key here ends in CONTRACTTOKEN, not plain Token as in the sibling classes, so
        /// shared code cannot assume one naming pattern across classes.
        /// </summary>
        public static string f_Token = "NCCCONTRACTTOKEN";
        public static string f_InstrumentType = "NCCINSTRUMENT";
        public static string f_Symbol = "NCCSYMBOL";
        public static string f_Series = "NCCSERIES";
        public static string f_ExpiryDate = "NCCEXPIRYDATE";
        /// <summary>
        /// This value has no prefix and is the same text as
        /// MCXCurrencyContractBean.f_DisplayExpiryDate.
        /// </summary>
        public static string f_DisplayExpiryDate = "DisplayExpiryDate";
        public static string f_StrikePrice = "NCCSTRIKEPRICE";
        public static string f_OptionType = "NCCOPTIONTYPE";
        public static string f_CaLevel = "NCCCALEVEL";
        public static string f_IssuedCapital = "NCCISSUEDCAPITAL";
        public static string f_WarningQuantity = "NCCWARNINGQTY";
        public static string f_CreditRating = "NCCCREDITRATING";
        public static string f_IssueRate = "NCCISSUERATE";
        public static string f_IssueStartDate = "NCCISSUESTARTDATE";
        public static string f_TickSize = "NCCTICKSIZE";
        public static string f_Name = "NCCSTOCKNAME";
        public static string f_ExpulsionDate = "NCCEXPULSIONDATE ";
        public static string f_ReAdmissionDate = "NCCREADMISSIONDATE";
        public static string f_RecordDate = "NCCRECORDDATE";
        public static string f_NoDeliveryStartDate = "NCCNODELIVERYSTARTDATE";
        public static string f_NoDeliveryEndDate = "NCCNODELIVERYENDDATE";
        public static string f_BookClosureStartDate = "NCCBOOKCLOSURESTARTDATE";
        public static string f_BookClosureEndDate = "NCCBOOKCLOSUREENDDATE";
        /// <summary>
        /// The date keys come in start/end pairs (no-delivery, book closure, exercise), and each
        /// bound of a pair is a separate key.
        /// </summary>
        public static string f_ExerciseStartDate = "NCCEXERCISESTARTDATE";
        public static string f_ExerciseEndDate = "NCCEXERCISEENDDATE";
        public static string f_AssetInstrument = "NCCASSETINSTRUMENT";
        public static string f_AssetToken = "NCCASSETTOKEN";
        public static string f_CreatedBy = "NCCCreatedBy";
        public static string f_CreatedAt = "NCCCreatedAt";
        public static string f_LastUpdatedBy = "NCCLastUpdatedBy";
        public static string f_LastUpdatedAt = "NCCLastUpdatedAt";
        public static string f_Field1 = "NCCFIELD1";
        public static string f_Field2 = "NCCFIELD2";
        public static string f_Field3 = "NCCFIELD3";
        public static string f_Field4 = "NCCFIELD4";
        public static string f_RowState = "NCCROWSTATE";
        /// <summary>
        /// Set to 37 as a literal; it is not tied to how many keys the class declares.
        /// </summary>
        public static int NUMBER_OF_NSE_CURRENCY_CONTRACT_PARAMETERS = 37;

        public static string SERVLET_NAME_LIST_NSE_CURRENCY_CONTRACT = "ListNSECurrencyContract";
        public static string SERVLET_NAME_NSE_CURRENCY_CONTRACTS_SEARCH = "NseCurrencyContractSearch";
	}
}
