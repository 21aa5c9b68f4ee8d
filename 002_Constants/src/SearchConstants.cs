namespace Constants
{
	/// <summary>
	/// The names of the pairs posted to the contract search servlet
	/// (AFXContractBean.SERVLET_NAME_AFX_CONTRACTS_SEARCH).
	/// </summary>
	public class SearchConstants
	{
		public const string PARAMSYMBOL = "Symbol";
		public const string PARAMINSTRUMENTTYPE = "InstrumentType";
		public const string PARAMEXPIRYDATE = "ExpiryDate";
		public const string PARAMOPTIONTYPE = "OptionType";
		public const string PARAMCONTRACTID = "ContractId";
	}
}
