using System;

namespace Constants
{
	/// <summary>User parameter names and the numeric user types compared with the login's UserType.</summary>
	public class UserBean
	{
		public static string f_Id = "UserId";
		public static string f_LoginId = "UserLoginId";
		public static string f_BackOfficeId = "UserBackOfficeId";

		public const string USER_TYPE_ADMINISTRATOR = "1";
		public const string USER_TYPE_EMPLOYEE = "2";
		public const string USER_TYPE_NRI = "6";
	}
}
