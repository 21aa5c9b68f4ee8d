using System;

namespace Constants
{
	/// <summary>
	/// Order servlet names and order parameter names. A standard module for Visual Basic, so
	/// PARAMORDER* resolve unqualified under Imports Constants. PARAMORDERIOC is also a validity
	/// shown in the order tickets and compared after ToUpper, so the names are upper case.
	/// </summary>
	[Microsoft.VisualBasic.CompilerServices.StandardModule]
	public static class OrderConstants
	{
		public const string URL_ADD_ORDER = "AddOrder";
		public const string URL_EDIT_ORDER = "EditOrder";
		public const string URL_ADD_SOR_ORDER = "AddSOROrder";
		public const string PARAMORDERIOC = "IOC";
		public const string PARAMORDERGTC = "GTC";
		public const string PARAMORDERFILLORKILL = "FOK";
	}
}
