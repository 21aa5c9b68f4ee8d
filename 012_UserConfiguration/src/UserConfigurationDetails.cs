/*
 * Hosts a TradingRights control and a ContractMargin control on two tab pages and forwards shared
 * settings to them. LoginId and BackofficeId are kept in the trading rights control, and
 * ProfileVisible in the contract margin control. The accept and cancel flags are written to both
 * controls but read back from the trading rights one. Setting GetParentForm also makes that form
 * the trading rights' CallingForm. When the assigned ListUserConfiguration closes,
 * ParentFormClosing calls Close on the trading rights control and then closes the parent form.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace UserConfiguration
{
    /// <summary>
    /// A user's configuration: the trading rights and the contract margins, each on its page. The
    /// form it is on closes when the list it was opened from closes.
    /// </summary>
    public class UserConfigurationDetails : GUI.cmpUserControl
    {
        private readonly TabControl tabDetails = new TabControl();
        internal readonly TradingRights ctlTradingRights = new TradingRights();
        internal readonly ContractMargin ctlContractMargin = new ContractMargin();
        private Form mobjParentForm;
        private ListUserConfiguration mobjListUserConfiguration;

        public UserConfigurationDetails()
        {
            TabPage lobjRights = new TabPage("Trading Rights");
            TabPage lobjMargin = new TabPage("Contract Margin");
            ctlTradingRights.Dock = DockStyle.Fill;
            ctlContractMargin.Dock = DockStyle.Fill;
            lobjRights.Controls.Add(ctlTradingRights);
            lobjMargin.Controls.Add(ctlContractMargin);
            tabDetails.TabPages.Add(lobjRights);
            tabDetails.TabPages.Add(lobjMargin);
            tabDetails.Dock = DockStyle.Fill;
            Controls.Add(tabDetails);
        }

        public string BackofficeId
        {
            get { return ctlTradingRights.BackofficeId; }
            set { ctlTradingRights.BackofficeId = value; }
        }

        public Utilities.BusinessLogic BusinessLayer { get; set; }
        public Form CallingForm { get; set; }
        public DataForStocks.ConnectionParameters ConnectionParameters { get; set; }
        public DataForStocks.GetDataForStocks GetDataFromServer { get; set; }
        public string Id { get; set; }
        public bool IsMdiChild { get; set; }
        /// <summary>
        /// The value is stored in the trading rights control, whose Load selects the USER level and
        /// fills the login and back-office boxes when it is not empty. Set it before that control
        /// loads.
        /// </summary>
        public string LoginId
        {
            get { return ctlTradingRights.LoginId; }
            set { ctlTradingRights.LoginId = value; }
        }

        public string ProfileId { get; set; }
        public string ProfileName { get; set; }
        public string UserId { get; set; }

        public bool ProfileVisible
        {
            get { return ctlContractMargin.ProfileVisible; }
            set { ctlContractMargin.ProfileVisible = value; }
        }

        public bool UseAcceptButton
        {
            get { return ctlTradingRights.UseAcceptButton; }
            // The value is written to both controls, but the getter returns only the trading
            // rights value. The two stay equal only when they are set through this property.
            set { ctlTradingRights.UseAcceptButton = value; ctlContractMargin.UseAcceptButton = value; }
        }

        public bool UseCancelButton
        {
            get { return ctlTradingRights.UseCancelButton; }
            set { ctlTradingRights.UseCancelButton = value; ctlContractMargin.UseCancelButton = value; }
        }

        /// <summary>The form the control is on; the trading rights are set from it.</summary>
        public Form GetParentForm
        {
            get { return mobjParentForm; }
            set
            {
                mobjParentForm = value;
                ctlTradingRights.CallingForm = value;
            }
        }

        /// <summary>The list the configuration was opened from; closing it closes this one.</summary>
        public ListUserConfiguration ListUserConfiguration
        {
            get { return mobjListUserConfiguration; }
            set
            {
                // Detaching from the old list first means closing a replaced list no longer closes
                // this form. Assigning the same list twice still leaves just one handler, because
                // the handler is removed and then added back.
                if (mobjListUserConfiguration != null)
                    mobjListUserConfiguration.FormClosed -= ListUserConfiguration_FormClosed;
                mobjListUserConfiguration = value;
                if (mobjListUserConfiguration != null)
                    mobjListUserConfiguration.FormClosed += ListUserConfiguration_FormClosed;
            }
        }

        private void ListUserConfiguration_FormClosed(object sender, FormClosedEventArgs e)
        {
            ParentFormClosing();
        }

        /// <summary>Closes the form the control is on.</summary>
        public void ParentFormClosing()
        {
            ctlTradingRights.Close();
            // With no parent form set, only the trading rights control is closed.
            if (mobjParentForm != null)
                mobjParentForm.Close();
        }
    }
}
