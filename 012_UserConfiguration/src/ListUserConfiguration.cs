using System.Windows.Forms;

namespace UserConfiguration
{
    /// <summary>
    /// The list of users whose configuration can be opened; a configuration opened from it closes
    /// with it.
    /// </summary>
    public class ListUserConfiguration : GUI.cmpForm
    {
        internal readonly ListBox lstUsers = new ListBox();

        public ListUserConfiguration()
        {
            lstUsers.Dock = DockStyle.Fill;
            Controls.Add(lstUsers);
            Text = "User Configuration";
        }
    }
}
