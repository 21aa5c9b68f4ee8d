using System;

namespace Constants
{
	/// <summary>Column and parameter names of a formula record.</summary>
	public class Formula
	{
		public static string f_Id = "FormulaId";
		public static string f_Name = "FormulaName";
		public static string f_FormuLa = "Formula";
		public static string f_NoofleGs = "FormulaNoOfLegs";
		public static string f_Field3 = "FormulaField3";
		public static string f_RowState = "FormulaRowState";
	}
}
