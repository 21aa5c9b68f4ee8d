using System.Drawing;
using System.Windows.Forms;
using GUI;

namespace UserConfiguration
{
    public partial class ContractMargin
    {
        private System.ComponentModel.IContainer components;
        internal Panel pnlProfile, pnlSymbolSeries;
        internal cmpCombobox cboUserProfilelevel, cboCMMarginType, cboCMFIELD3, cboCMEXID, cboCMMarketId, cboCMSegmentId;
        internal ComboBox txtCMSeries;
        internal Button btnSelectSecurity, btnSave, btnCancel, btnSelectContract, btnClearContract;
        internal ContractSelector.ContractSelector ctlContractSelector;
        internal Label lblUserProfilelevel, lblCMEXID, lblCMMarketId, lblCMSegmentId, lblCMMarginType, lblCMSymbol, lblCMSeries, lblCMField3, lblCMField1;
        internal TextBox txtCMSymbol, txtCMFIELD1;

        private static T Place<T>(Control pobjParent, T pobjControl, string pstrName, string pstrText, int x, int y, int w) where T : Control
        {
            pobjControl.Name = pstrName;
            if (pstrText != null) pobjControl.Text = pstrText;
            pobjControl.Location = new Point(x, y);
            pobjControl.Width = w;
            pobjParent.Controls.Add(pobjControl);
            return pobjControl;
        }

        private static cmpCombobox List(Control pobjParent, string pstrName, int x, int y, params object[] pobjItems)
        {
            cmpCombobox lcboList = Place(pobjParent, new cmpCombobox(), pstrName, null, x, y, 100);
            lcboList.DropDownStyle = ComboBoxStyle.DropDownList;
            lcboList.Items.AddRange(pobjItems);
            return lcboList;
        }

        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            SuspendLayout();
            pnlProfile = Place(this, new Panel(), "pnlProfile", null, 8, 8, 420);
            pnlProfile.Height = 28;
            lblUserProfilelevel = Place(pnlProfile, new Label(), "lblUserProfilelevel", "User Level", 0, 6, 80);
            cboUserProfilelevel = List(pnlProfile, "cboUserProfilelevel", 82, 3);

            lblCMEXID = Place(this, new Label(), "lblCMEXID", "Exchange", 8, 45, 80);
            cboCMEXID = List(this, "cboCMEXID", 90, 42);
            lblCMMarketId = Place(this, new Label(), "lblCMMarketId", "Market", 200, 45, 85);
            cboCMMarketId = List(this, "cboCMMarketId", 290, 42);
            lblCMSegmentId = Place(this, new Label(), "lblCMSegmentId", "Segment", 8, 72, 80);
            cboCMSegmentId = List(this, "cboCMSegmentId", 90, 69);

            ctlContractSelector = Place(this, new ContractSelector.ContractSelector(), "ctlContractSelector", null, 8, 100, 420);
            ctlContractSelector.Height = 28;
            btnSelectContract = Place(this, new Button(), "btnSelectContract", "Find", 432, 100, 45);
            btnClearContract = Place(this, new Button(), "btnClearContract", "Clear", 480, 100, 45);
            pnlSymbolSeries = Place(this, new Panel(), "pnlSymbolSeries", null, 8, 132, 420);
            pnlSymbolSeries.Height = 28;
            lblCMSymbol = Place(pnlSymbolSeries, new Label(), "lblCMSymbol", "Symbol", 0, 6, 80);
            txtCMSymbol = Place(pnlSymbolSeries, new TextBox(), "txtCMSymbol", "", 82, 3, 100);
            lblCMSeries = Place(pnlSymbolSeries, new Label(), "lblCMSeries", "Group/Series", 192, 6, 85);
            txtCMSeries = Place(pnlSymbolSeries, new ComboBox(), "txtCMSeries", null, 282, 3, 100);
            btnSelectSecurity = Place(this, new Button(), "btnSelectSecurity", "Find", 432, 133, 45);

            lblCMMarginType = Place(this, new Label(), "lblCMMarginType", "Margin Type", 8, 171, 80);
            cboCMMarginType = List(this, "cboCMMarginType", 90, 168, "PERCENTAGE", "ABSOLUTE");
            lblCMField1 = Place(this, new Label(), "lblCMField1", "Margin", 200, 171, 85);
            txtCMFIELD1 = Place(this, new TextBox(), "txtCMFIELD1", "", 290, 168, 100);
            lblCMField3 = Place(this, new Label(), "lblCMField3", "Delivery", 8, 198, 80);
            cboCMFIELD3 = List(this, "cboCMFIELD3", 90, 195, "INTRADAY", "DELIVERY");

            btnSave = Place(this, new Button(), "btnSave", "Save", 350, 240, 75);
            btnCancel = Place(this, new Button(), "btnCancel", "Cancel", 430, 240, 75);

            Name = "ContractMargin";
            Size = new Size(540, 275);
            Load += ContractMargin_Load;
            cboCMEXID.SelectedIndexChanged += cboCMEXID_SelectedIndexChanged;
            cboCMMarketId.SelectedIndexChanged += cboCMMarketId_SelectedIndexChanged;
            ResumeLayout(false);
        }
    }
}
