using System;

namespace Constants
{
	/// <summary>Formula servlet names and the back-office id parameter.</summary>
	public class UserConstants
	{
		public const string PARAMUSERBACKOFFICEID = "UserBackOfficeId";
		public const string URL_ADD_Formula = "AddFormula";
		public const string URL_EDIT_FORMULA = "EditFormula";
		public const string URL_PRE_EDIT_Formula = "PreEditFormula";
	}
}
