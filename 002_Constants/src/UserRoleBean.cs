/*
 * Lists the column keys for the user-role link (URUSID to user, URROID to role), a literal count
 * of 12, and the servlet names for viewing, editing, adding and deleting links and for searching
 * users and roles.
 */
namespace Constants
{
	public class UserRoleBean
	{
		public UserRoleBean() { }
 
		public static string f_Id = "URID";
		public static string f_UsId = "URUSID";
		public static string f_RoId = "URROID";
		public static string f_CreatedAt = "URCREATEDAT";
		public static string f_CreatedBy = "URCREATEDBY";
		public static string f_LastUpdatedAt = "URLASTUPDATEDAT";
		public static string f_LastUpdatedBy = "URLASTUPDATEDBY";
		public static string f_Field1 = "URFIELD1";
		public static string f_Field2 = "URFIELD2";
		public static string f_Field3 = "URFIELD3";
		public static string f_Field4 = "URFIELD4";
		public static string f_RowState = "URROWSTATE";
		/// <summary>
		/// Set to 12 by hand and not derived from the keys.
		/// </summary>
		public static int NUMBER_OF_USERROLE_PARAMETERS = 12;

		/// <summary>
		/// This holds the same "GetRolesUsers" value as SERVLET_GETROLES_AND_USERS, so both
		/// constants send a request to one servlet.
		/// </summary>
		public static string SERVLET_GET_USERROLES_DETAILS = "GetRolesUsers";
		public static string SERVLET_VIEW_USERROLES = "ViewUserRole";
		public static string SERVLET_EDIT_USERROLES = "EditUserRole";
		public static string SERVLET_ADD_USERROLES = "AddUserRole";
		public static string SERVLET_DELETE_USERROLES ="DeleteUserRole";

		public static string SERVLET_GETROLES_AND_USERS = "GetRolesUsers";
		public static string SERVLET_GET_SEARCH_USERS = "GetUsers";
		/// <summary>
		/// This matches RoleBean.SERVLET_LIST_ROLES, so role search and role listing share the
		/// "ListRole" servlet name.
		/// </summary>
		public static string SERVLET_GET_SEARCH_ROLES = "ListRole";
		public static string SERVLET_SAVE_ROLE_USERS = "EditRoleUsers";
		
	}
}
