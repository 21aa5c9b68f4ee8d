/*
 * Defines the column keys for role records, a literal count of 11 and the servlet names for
 * adding, fetching and listing roles.
 */
namespace Constants
{
	public class RoleBean
	{
		public RoleBean() { }
 
		public static string f_Id = "ROID";
		public static string f_Name = "ROName";
		public static string f_CreatedAt = "ROCREATEDAT";
		public static string f_CreatedBy = "ROCREATEDBY";
		public static string f_LastUpdatedAt = "ROLASTUPDATEDAT";
		public static string f_LastUpdatedBy = "ROLASTUPDATEDBY";
		public static string f_Field1 = "ROFIELD1";
		public static string f_Field2 = "ROFIELD2";
		public static string f_Field3 = "ROFIELD3";
		public static string f_Field4 = "ROFIELD4";
		public static string f_RowState = "ROROWSTATE";
		/// <summary>
		/// Set to 11 by hand, not counted from the keys above.
		/// </summary>
		public static int NUMBER_OF_ROLE_PARAMETERS = 11;

		
		public static string SERVLET_ADD_ROLE = "AddRole";
		public static string SERVLET_GET_ROLE_DETAILS = "GetRoleDetails";
		/// <summary>
		/// UserRoleBean.SERVLET_GET_SEARCH_ROLES holds the same "ListRole" value, so both route to
		/// one servlet name.
		/// </summary>
		public static string SERVLET_LIST_ROLES = "ListRole";
	}
}
