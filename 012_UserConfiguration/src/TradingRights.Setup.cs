using System;
using System.Windows.Forms;
using GUI;
using RecordSplitter;
using Utilities.UtilitiesHelper;

namespace UserConfiguration
{
	public partial class TradingRights
	{
		private UtilityEMS mobjUtilityEMS;
		private UtilityScript mobjUtilityScript;
		private RecordHelper mobjRecordHelper;
		private Form mobjCallingForm;
		private long mlngId;
		private int mintPreviousIndex = -1;
		private bool mblnUseAcceptButton, mblnUseCancelButton, mblnFillingOnEdit;
		private Search.frmUserSearch mobjFrmUserSearch;
		private Search.frmUserSearch mobjFrmProfileSearch;

		public TradingRights()
		{
			InitializeComponent();
		}

		/// <summary>The form the rights are set from; the user level choice works only with one.</summary>
		public Form CallingForm
		{
			get { return mobjCallingForm; }
			set { mobjCallingForm = value; }
		}

		public bool UseAcceptButton
		{
			get { return mblnUseAcceptButton; }
			set { mblnUseAcceptButton = value; }
		}

		public bool UseCancelButton
		{
			get { return mblnUseCancelButton; }
			set { mblnUseCancelButton = value; }
		}

		/// <summary>The user the rights are for: the level is USER with this login and back-office id.</summary>
		public string LoginId { get; set; }
		public string BackofficeId { get; set; }

		private void TradingRights_Load(object sender, EventArgs e)
		{
			mobjUtilityEMS = UtilityEMS.GetInstance;
			mobjUtilityScript = UtilityScript.GetInstance;
			InitializeEMS();
			AssighnCheckChangeEventToControl();
			// The permissions wait for a user level.
			EnableDisableControls(false);
			if (!string.IsNullOrEmpty(LoginId))
			{
				cboUserLevel.SelectedIndex = cboUserLevel.Items.IndexOf("USER");
				txtUSLOGINID.Text = LoginId;
				txtUSBackOfficeId.Text = BackofficeId;
			}
		}

		private void FillUserProfileLevel(ref cmpCombobox pcboUserLevel)
		{
			pcboUserLevel.Items.Clear();
			pcboUserLevel.Items.AddRange(new object[] { "USER", "PROFILE" });
		}

		/// <summary>Turns the rights (exchange, contract, order types and permissions) on or off.</summary>
		private void EnableDisableControls(bool pblnEnable)
		{
			cboTRGCategory.Enabled = pblnEnable;
			cboTRGExchange.Enabled = pblnEnable;
			cboTRGMarket.Enabled = pblnEnable;
			cboTRGSegment.Enabled = pblnEnable;
			lbxTRGOrderType.Enabled = pblnEnable;
			grpTRGPermissions.Enabled = pblnEnable;
			chkSelectALL.Enabled = pblnEnable;
			btnSave.Enabled = pblnEnable;
		}

		// Select All is checked exactly when every permission but the broadcast one is.
		private void CheckedChange(object sender, EventArgs e)
		{
			bool lblnAll = true;
			foreach (Control objCnt in grpTRGPermissions.Controls)
				if (objCnt is CheckBox && objCnt.Name != "chkBroadcastAllowed" && !((CheckBox)objCnt).Checked)
					lblnAll = false;
			chkSelectALL.CheckStateChanged -= chkSelectALL_CheckStateChanged;
			chkSelectALL.Checked = lblnAll;
			chkSelectALL.CheckStateChanged += chkSelectALL_CheckStateChanged;
		}

		private void AssighnCheckChangeEventToControl()
		{
			foreach (Control objCnt in grpTRGPermissions.Controls)
			{
				if (objCnt is CheckBox && objCnt.Name != "chkBroadcastAllowed")
				{
					((CheckBox)objCnt).CheckedChanged -= CheckedChange;
					((CheckBox)objCnt).CheckedChanged += CheckedChange;
				}
			}
		}

		private void ReceiveSelectedUser(object sender, Search.UserSearchEventArgs e)
		{
		}

		private void ReceiveSelectedProfile(object sender, Search.UserSearchEventArgs e)
		{
		}
	}
}
