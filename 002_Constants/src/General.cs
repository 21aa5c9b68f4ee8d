/*
 * Holds the string constants that screens compare with server and combo values. Each exchange,
 * market, segment, category, side, order type and retention name is paired with a numeric id, held
 * as text in its _VALUE constant. Instrument, validity and client type codes stand as plain names.
 * Because the ids are strings, they match only exact text: "01" is not "1". The last group gives
 * the record positions of a server reply and two names used elsewhere.
 */
using System;

namespace Constants
{
	/// <summary>
	/// Names and ids shared by every screen. Exchange, market and segment ids are the positions of the
	/// names in UtilityEMS's tables (All, BSE, NSE, NCDEX, NMCE, INDIAINX, DGCX, USE / All, EQUITY,
	/// DERIVATIVE, COMMODITIES, CURRENCY, MF, SLB, OFS, DEBT, DEBTT0, ITP / All, EQUITY, FUTURES,
	/// OPTIONS, COMMCASH, COMMFUTURES, COMMOPTIONS). A standard module for Visual Basic, so VB code
	/// reaches the members unqualified under Imports Constants (and as Constants.X).
	/// </summary>
	[Microsoft.VisualBasic.CompilerServices.StandardModule]
	public static class General
	{
		// exchanges
		public const string EX_BSE = "BSE";
		public const string EX_NSE = "NSE";
		public const string EX_NCDEX = "NCDEX";
		public const string EX_NMCE = "NMCE";
		public const string EX_INDIAINX = "INDIAINX";
		public const string EX_DGCX = "DGCX";
		public const string EX_USE = "USE";
		/// <summary>
		/// Ids run from 1 to 7 in the same order as the exchange names above; All, at position 0,
		/// has no constant.
		/// </summary>
		public const string EX_BSE_VALUE = "1";
		public const string EX_NSE_VALUE = "2";
		public const string EX_NCDEX_VALUE = "3";
		public const string EX_NMCE_VALUE = "4";
		public const string EX_INDIAINX_VALUE = "5";
		public const string EX_DGCX_VALUE = "6";
		public const string EX_USE_VALUE = "7";

		// markets
		public const string MKT_EQUITY = "EQUITY";
		public const string MKT_DERIVATIVE = "DERIVATIVE";
		public const string MKT_COMMODITIES = "COMMODITIES";
		public const string MKT_CURRENCY = "CURRENCY";
		public const string MKT_MF = "MF";
		public const string MKT_SLB = "SLB";
		public const string MKT_OFS = "OFS";
		public const string MKT_DEBT = "DEBT";
		public const string MKT_DEBTT0 = "DEBTT0";
		public const string MKT_ITP = "ITP";
		/// <summary>
		/// Ids are table positions. MF, DEBT and DEBTT0 sit at 5, 8 and 9 but have no id constant
		/// here, which is why SLB, OFS and ITP are 6, 7 and 10.
		/// </summary>
		public const string MKT_EQUITY_VALUE = "1";
		public const string MKT_DERIVATIVE_VALUE = "2";
		public const string MKT_COMMODITIES_VALUE = "3";
		public const string MKT_CURRENCY_VALUE = "4";
		public const string MKT_SLB_VALUE = "6";
		public const string MKT_OFS_VALUE = "7";
		public const string MKT_ITP_VALUE = "10";

		// segments; the delivery ids lie past the SEGMENTS table
		public const string SGT_EQUITY = "EQUITY";
		public const string SGT_FUTURES = "FUTURES";
		public const string SGT_OPTIONS = "OPTIONS";
		public const string SGT_COMM_CASH = "COMMCASH";
		public const string SGT_COMM_FUTURES = "COMMFUTURES";
		public const string SGT_COMM_OPTIONS = "COMMOPTIONS";
		/// <summary>
		/// The first six ids are the table positions of the six segment names above.
		/// </summary>
		public const string SGT_EQUITY_VALUE = "1";
		public const string SGT_FUTURES_VALUE = "2";
		public const string SGT_OPTIONS_VALUE = "3";
		public const string SGT_COMM_CASH_VALUE = "4";
		public const string SGT_COMM_FUTURES_VALUE = "5";
		public const string SGT_COMM_OPTIONS_VALUE = "6";
		/// <summary>
		/// Delivery ids 7 to 11 take the futures, options and three commodity segments in the same
		/// order as ids 2 to 6; equity has no delivery id.
		/// </summary>
		public const string SGT_FUTURES_DELIVERY_VALUE = "7";
		public const string SGT_OPTIONS_DELIVERY_VALUE = "8";
		public const string SGT_COMM_CASH_DELIVERY_VALUE = "9";
		public const string SGT_COMM_FUTURES_DELIVERY_VALUE = "10";
		public const string SGT_COMM_OPTIONS_DELIVERY_VALUE = "11";

		// categories
		public const string CTGRY_SECURITIES = "SECURITIES";
		public const string CTGRY_COMMODITIES = "COMMODITIES";
		public const string CTGRY_INDIAINX = "INDIAINX";
		public const string CTGRY_AFRINEX = "AFRINEX";
		/// <summary>
		/// Category ids 1 to 4 follow the order of the names above.
		/// </summary>
		public const string CTGRY_SECURITIES_VALUE = "1";
		public const string CTGRY_COMMODITIES_VALUE = "2";
		public const string CTGRY_INDIAINX_VALUE = "3";
		public const string CTGRY_AFRINEX_VALUE = "4";

		// instrument types (upper case: compared both with and without ToUpper)
		public const string INSTRUMENT_TYPE_EQUITY = "EQ";
		public const string INSTRUMENT_TYPE_ETF = "ETF";
		public const string INSTRUMENT_TYPE_GDR = "GDR";
		public const string INSTRUMENT_TYPE_INVIT = "INVIT";
		public const string INSTRUMENT_TYPE_REIT = "REIT";
		public const string INSTRUMENT_TYPE_ITP = "ITPINS";
		public const string INSTRUMENT_TYPE_OFS = "OFS";
		public const string INSTRUMENT_TYPE_WDM = "WDMINS";
		public const string INSTRUMENT_TYPE_FUTURE_INDEX = "FUTIDX";
		public const string INSTRUMENT_TYPE_FUTURE_STOCK = "FUTSTK";
		public const string INSTRUMENT_TYPE_FUTURE_INT = "FUTINT";
		public const string INSTRUMENT_TYPE_FUTURE_IRD = "FUTIRD";
		public const string INSTRUMENT_TYPE_FUTURE_IRT = "FUTIRT";
		public const string INSTRUMENT_TYPE_FUTURE_CURRENCY = "FUTCUR";
		public const string INSTRUMENT_TYPE_OPTION_INDEX = "OPTIDX";
		public const string INSTRUMENT_TYPE_OPTION_STOCK = "OPTSTK";
		public const string INSTRUMENT_TYPE_OPTION_CURRENCY = "OPTCUR";
		public const string INSTRUMENT_TYPE_COMMODITY_CASH = "COMCASH";
		public const string INSTRUMENT_TYPE_COMMODITY_FUTURE = "FUTCOM";
		public const string INSTRUMENT_TYPE_COMMODITY_OPTION = "OPTCOM";
		public const string INSTRUMENT_TYPE_SLB_FUTURE = "SLBINS";
		/// <summary>
		/// Each CPF or CPO code has a matching FUT or OPT code for index, stock, currency and
		/// commodity.
		/// </summary>
		public const string INSTRUMENT_TYPE_CMP_FUTURE_INDEX = "CPFIDX";
		public const string INSTRUMENT_TYPE_CMP_FUTURE_STOCK = "CPFSTK";
		public const string INSTRUMENT_TYPE_CMP_FUTURE_CURRENCY = "CPFCUR";
		public const string INSTRUMENT_TYPE_CMP_COMMODITY_FUTURE = "CPFCOM";
		public const string INSTRUMENT_TYPE_CMP_OPTION_INDEX = "CPOIDX";
		public const string INSTRUMENT_TYPE_CMP_OPTION_STOCK = "CPOSTK";
		public const string INSTRUMENT_TYPE_CMP_OPTION_CURRENCY = "CPOCUR";
		public const string INSTRUMENT_TYPE_CMP_COMMODITY_OPTION = "CPOCOM";

		// sides
		public const string BUY = "BUY";
		public const string SELL = "SELL";
		public const string BUY_VALUE = "1";
		public const string SELL_VALUE = "2";

		// order types; RL and SL ids agree with GetOrderTypeIdContract's "1" and "3"
		public const string ORDER_TYPE_RL = "RL";
		public const string ORDER_TYPE_LIMIT = "LIMIT";
		public const string ORDER_TYPE_SL = "SL";
		public const string ORDER_TYPE_OCO = "OCO";
		public const string ORDER_TYPE_PF_CONV = "PF-CONV";
		public const string ORDER_TYPE_PF_KILL = "PF-KILL";
		public const string ORDER_TYPE_STOPLOSS_CONV = "STOPLOSS-CONV";
		public const string ORDER_TYPE_STOPLOSS_NONCONV = "STOPLOSS-NONCONV";
		public const string ORDER_TYPE_RollOver = "ROLLOVER";
		/// <summary>
		/// Ids 1 to 9 follow the names above in order; id 10 has no name constant.
		/// </summary>
		public const string ORDER_TYPE_RL_VALUE = "1";
		public const string ORDER_TYPE_LIMIT_VALUE = "2";
		public const string ORDER_TYPE_SL_VALUE = "3";
		public const string ORDER_TYPE_OCO_VALUE = "4";
		public const string ORDER_TYPE_PF_CONV_VALUE = "5";
		public const string ORDER_TYPE_PF_KILL_VALUE = "6";
		public const string ORDER_TYPE_STOPLOSS_CON_VALUE = "7";
		public const string ORDER_TYPE_STOPLOSS_NONCONV_VALUE = "8";
		public const string ORDER_TYPE_RollOver_VALUE = "9";
		public const string ORDER_TYPE_BlockDeal_VALUE = "10";

		// retention and validity (upper case: combo texts are compared after ToUpper)
		public const string EOSESS = "EOSESS";
		public const string EOSTLM = "EOSTLM";
		public const string EOTODY = "EOTODY";
		/// <summary>
		/// Ids 1 to 3 follow EOSESS, EOSTLM and EOTODY.
		/// </summary>
		public const string EOSESS_VALUE = "1";
		public const string EOSTLM_VALUE = "2";
		public const string EOTODY_VALUE = "3";
		/// <summary>
		/// GFD, GTC, GTD, GTDAYS, COL and FOK have no id constants, unlike the three retention
		/// names above.
		/// </summary>
		public const string GOOD_FOR_A_DAY = "GFD";
		/// <summary>
		/// Holds the same text as GOOD_FOR_A_DAY, so a comparison with either gives the same
		/// result.
		/// </summary>
		public const string RETENTION_GFD = "GFD";
		public const string GOOD_TILL_CANCEL = "GTC";
		public const string GOOD_TILL_DATE = "GTD";
		public const string GOOD_TILL_DAYS = "GTDAYS";
		public const string CANCEL_ON_LOGOUT = "COL";
		public const string FILL_OR_KILL = "FOK";

		// client types
		public const string CLIENT = "CLIENT";
		/// <summary>
		/// Client types have no id constants; MF here holds the same text as MKT_MF.
		/// </summary>
		public const string SPLCLI = "SPLCLI";
		public const string INSTITUTION = "INSTITUTION";
		public const string OTHERS = "OTHERS";
		public const string OWN = "OWN";
		public const string QFI = "QFI";
		public const string HNI = "HNI";
		public const string BCO = "BCO";
		public const string DFI = "DFI";
		public const string FII = "FII";
		public const string MF = "MF";
		public const string BANK = "BANK";
		public const string NRI = "NRI";

		public const string YESNO_Y = "Y";
		public const string YESNO_N = "N";

		// server replies (RecordSplitter.RecordHelper): status in record 0 field 0, then the
		// column-name and first data rows
		public const string SUCCESS_FLAG = "0";
		/// <summary>
		/// Zero-based record indexes: column names are in record 2 and data starts at record 3, so
		/// a reply with one data row has at least four records.
		/// </summary>
		public const int ROW_COLUMN_NAME = 2;
		public const int ROW_DATA_START = 3;

		public const string DATABASE_TRANSACTION = "FrontEndTransaction";
		/// <summary>
		/// The full type name of the WinForms CheckBox; comparing a control's type name with it
		/// matches CheckBox itself but not a class derived from it.
		/// </summary>
		public const string TYPE_CHECK_BOX = "System.Windows.Forms.CheckBox";
	}
}
