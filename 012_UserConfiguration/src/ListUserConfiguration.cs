using System;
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
        private readonly Button btnOpen = new Button();

        /// <summary>A user was chosen (Open or a double click): SelectedLoginId names the user.</summary>
        public event EventHandler UserChosen;

        public ListUserConfiguration()
        {
            lstUsers.Dock = DockStyle.Fill;
            btnOpen.Text = "&Open";
            btnOpen.Dock = DockStyle.Bottom;
            Controls.Add(lstUsers);
            Controls.Add(btnOpen);
            Text = "User Configuration";
            lstUsers.DoubleClick += btnOpen_Click;
            btnOpen.Click += btnOpen_Click;
        }

        public void AddUser(string pstrLoginId)
        {
            lstUsers.Items.Add(pstrLoginId);
        }

        public string SelectedLoginId
        {
            get { return (string)lstUsers.SelectedItem; }
        }

        private void btnOpen_Click(object sender, EventArgs e)
        {
            if (lstUsers.SelectedItem != null && UserChosen != null)
                UserChosen(this, EventArgs.Empty);
        }
    }
}
