using System.Drawing;
using System.Windows.Forms;
using GUI;

namespace UserConfiguration
{
	public partial class TradingRights
	{
		private System.ComponentModel.IContainer components;
		internal cmpCombobox cboUserLevel, cboTRGExchange, cboTRGMarket, cboTRGSegment;
		internal ComboBox cboTRGCategory, txtTRGSeries;
		internal ListBox lbxTRGOrderType;
		internal TextBox txtUSLOGINID, txtUSBackOfficeId, txtUSProfileId, txtTRGSymbol;
		internal Label lblUserLevel, lblLoginId, lblBackOfficeId, lblPFName, lblTRGCategory, lblTRGExchange, lblTRGMarket, lblTRGSegment, lblTRGSymbol, lblTRGSeries;
		internal Button btnFindUser, btnProfileSearch, btnSave, btnCancel, btnFindContract, btnClearContract, btnFindSymbol;
		internal GroupBox grpTRGPermissions;
		internal CheckBox chkSelectALL, chkTRGBuyAllowed, chkTRGSellAllowed, chkTRGModifyAllowed, chkTRGCancelAllowed, chkBroadcastAllowed;
		internal Panel pnlSymbolSeries;
		internal ContractSelector.ContractSelector ctlContractSelector;

		private static T Place<T>(Control pobjParent, T pobjControl, string pstrName, string pstrText, int x, int y, int w) where T : Control
		{
			pobjControl.Name = pstrName;
			if (pstrText != null) pobjControl.Text = pstrText;
			pobjControl.Location = new Point(x, y);
			pobjControl.Width = w;
			pobjParent.Controls.Add(pobjControl);
			return pobjControl;
		}

		private void InitializeComponent()
		{
			components = new System.ComponentModel.Container();
			SuspendLayout();
			lblUserLevel = Place(this, new Label(), "lblUserLevel", "User Level", 8, 11, 80);
			cboUserLevel = Place(this, new cmpCombobox(), "cboUserLevel", null, 90, 8, 100);
			cboUserLevel.DropDownStyle = ComboBoxStyle.DropDownList;
			lblLoginId = Place(this, new Label(), "lblLoginId", "Login Id", 8, 38, 80);
			txtUSLOGINID = Place(this, new TextBox(), "txtUSLOGINID", "", 90, 35, 100);
			lblBackOfficeId = Place(this, new Label(), "lblBackOfficeId", "Back Office Id", 200, 38, 85);
			txtUSBackOfficeId = Place(this, new TextBox(), "txtUSBackOfficeId", "", 290, 35, 100);
			btnFindUser = Place(this, new Button(), "btnFindUser", "...", 395, 34, 28);
			lblPFName = Place(this, new Label(), "lblPFName", "Profile", 8, 65, 80);
			txtUSProfileId = Place(this, new TextBox(), "txtUSProfileId", "", 90, 62, 100);
			btnProfileSearch = Place(this, new Button(), "btnProfileSearch", "...", 195, 61, 28);

			lblTRGCategory = Place(this, new Label(), "lblTRGCategory", "Category", 8, 96, 80);
			cboTRGCategory = Place(this, new ComboBox(), "cboTRGCategory", null, 90, 93, 100);
			cboTRGCategory.DropDownStyle = ComboBoxStyle.DropDownList;
			lblTRGExchange = Place(this, new Label(), "lblTRGExchange", "Exchange", 200, 96, 85);
			cboTRGExchange = Place(this, new cmpCombobox(), "cboTRGExchange", null, 290, 93, 100);
			cboTRGExchange.DropDownStyle = ComboBoxStyle.DropDownList;
			lblTRGMarket = Place(this, new Label(), "lblTRGMarket", "Market", 8, 123, 80);
			cboTRGMarket = Place(this, new cmpCombobox(), "cboTRGMarket", null, 90, 120, 100);
			cboTRGMarket.DropDownStyle = ComboBoxStyle.DropDownList;
			lblTRGSegment = Place(this, new Label(), "lblTRGSegment", "Segment", 200, 123, 85);
			cboTRGSegment = Place(this, new cmpCombobox(), "cboTRGSegment", null, 290, 120, 100);
			cboTRGSegment.DropDownStyle = ComboBoxStyle.DropDownList;

			ctlContractSelector = Place(this, new ContractSelector.ContractSelector(), "ctlContractSelector", null, 8, 150, 420);
			ctlContractSelector.Height = 28;
			btnFindContract = Place(this, new Button(), "btnFindContract", "Find", 432, 150, 45);
			btnClearContract = Place(this, new Button(), "btnClearContract", "Clear", 480, 150, 45);
			pnlSymbolSeries = Place(this, new Panel(), "pnlSymbolSeries", null, 8, 182, 420);
			pnlSymbolSeries.Height = 28;
			lblTRGSymbol = Place(pnlSymbolSeries, new Label(), "lblTRGSymbol", "Symbol", 0, 6, 80);
			txtTRGSymbol = Place(pnlSymbolSeries, new TextBox(), "txtTRGSymbol", "", 82, 3, 100);
			lblTRGSeries = Place(pnlSymbolSeries, new Label(), "lblTRGSeries", "Group/Series", 192, 6, 85);
			txtTRGSeries = Place(pnlSymbolSeries, new ComboBox(), "txtTRGSeries", null, 282, 3, 100);
			btnFindSymbol = Place(this, new Button(), "btnFindSymbol", "Find", 432, 183, 45);

			lbxTRGOrderType = Place(this, new ListBox(), "lbxTRGOrderType", null, 8, 218, 120);
			lbxTRGOrderType.SelectionMode = SelectionMode.MultiSimple;
			lbxTRGOrderType.Height = 100;
			grpTRGPermissions = Place(this, new GroupBox(), "grpTRGPermissions", "Permissions", 140, 214, 290);
			grpTRGPermissions.Height = 104;
			chkTRGBuyAllowed = Place(grpTRGPermissions, new CheckBox(), "chkTRGBuyAllowed", "Buy", 10, 20, 130);
			chkTRGSellAllowed = Place(grpTRGPermissions, new CheckBox(), "chkTRGSellAllowed", "Sell", 150, 20, 130);
			chkTRGModifyAllowed = Place(grpTRGPermissions, new CheckBox(), "chkTRGModifyAllowed", "Modify", 10, 46, 130);
			chkTRGCancelAllowed = Place(grpTRGPermissions, new CheckBox(), "chkTRGCancelAllowed", "Cancel", 150, 46, 130);
			chkBroadcastAllowed = Place(grpTRGPermissions, new CheckBox(), "chkBroadcastAllowed", "Broadcast", 10, 72, 130);
			chkSelectALL = Place(this, new CheckBox(), "chkSelectALL", "Select All", 440, 218, 90);

			btnSave = Place(this, new Button(), "btnSave", "Save", 350, 330, 75);
			btnCancel = Place(this, new Button(), "btnCancel", "Cancel", 430, 330, 75);

			Name = "TradingRights";
			Size = new Size(540, 365);
			Load += TradingRights_Load;
			cboUserLevel.SelectedIndexChanged += cboUserLevel_SelectedIndexChanged;
			cboTRGExchange.SelectedIndexChanged += cboTRGExchange_SelectedIndexChanged;
			cboTRGMarket.SelectedIndexChanged += cboTRGMarket_SelectedIndexChanged;
			chkSelectALL.CheckStateChanged += chkSelectALL_CheckStateChanged;
			ResumeLayout(false);
		}
	}
}
