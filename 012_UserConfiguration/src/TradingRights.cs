/*
 * Part of a user control for editing trading rights of a user or a profile. It fills the exchange,
 * segment, market, category, order-type and user-level pickers, then keeps them and the contract
 * selector in step as each selection changes, routing every cascade through mobjUtilityEMS. It
 * also switches which identity fields can be edited, binds btnSave and btnCancel to the host
 * form's Enter and Escape keys by two flags, and detaches the search-form callbacks on Close.
 */
using System;
using System.Windows.Forms;
using GUI;
using Constants;
using Search;
using RecordSplitter;
using Utilities;
using Infrastructure;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Utilities.UtilitiesHelper;

namespace UserConfiguration
{
	public partial class TradingRights : cmpUserControl
	{
		/// <summary>
		/// No_Of_Keys_To_Check comes last, so its value, 4, equals the number of keys declared
		/// before it.
		/// </summary>
		public enum ValidCombinationKeys
		{
			User,
			Exchange,
			Segment,
			Group,
			No_Of_Keys_To_Check
		}

		private void InitializeEMS()
		{
			// Without mobjUtilityEMS nothing is filled, and the controls keep whatever items the
			// designer gave them.
			if (mobjUtilityEMS != null)
			{
				ComboBox objCombo = cboTRGExchange;
				mobjUtilityEMS.FillExchangeCombo(ref objCombo, true);
				objCombo = cboTRGSegment;
				mobjUtilityEMS.FillSegmentCombo(ref objCombo, true, false);
				objCombo = cboTRGMarket;
				mobjUtilityEMS.FillMarketCombo(ref objCombo, true);
				// The category list is reset to the single CTGRY_AFRINEX entry and that entry is
				// selected.
				cboTRGCategory.Items.Clear();
				cboTRGCategory.Items.Add(General.CTGRY_AFRINEX);
				cboTRGCategory.SelectedIndex = 0;
				cboTRGCategory.Sorted = false;
				cmpCombobox objExchange = cboTRGExchange;
				cmpCombobox objMarket = cboTRGMarket;
				cmpCombobox objSegment = cboTRGSegment;
				ListBox objOrderType = lbxTRGOrderType;
				modGeneralUtility.FillOrderType(ref objExchange, ref objMarket, ref objSegment, ref objOrderType);
				// Each field passed through a ref local is written back, because the callee may
				// have reassigned the reference.
				lbxTRGOrderType = objOrderType;
				Control.ControlCollection objControls = this.Controls;
				// Special key handling is mapped only onto the direct child controls of this
				// control.
				UtilityKeyEvents.MapSpecialKeyPressEvent(ref objControls);
				cmpCombobox objUserLevel = cboUserLevel;
				FillUserProfileLevel(ref objUserLevel);
				cboUserLevel = objUserLevel;
			}
		}

		private void cboUserLevel_SelectedIndexChanged(object sender, EventArgs e)
		{
			// The non-short-circuit & evaluates both conditions, and the block runs only with a
			// calling form set and mlngId equal to 0.
			if (mobjCallingForm != null & mlngId == 0L)
			{
				// Reselecting the same level exits early, so the typed identifiers are not wiped.
				if (mintPreviousIndex == cboUserLevel.SelectedIndex)
				{
					return;
				}
				EnableDisableControls(true);
				txtUSLOGINID.Text = "";
				txtUSBackOfficeId.Text = "";
				txtUSProfileId.Text = "";
				// USER enables login and back-office entry and disables profile entry. PROFILE
				// does the reverse. Any other text keeps the state left by
				// EnableDisableControls(true).
				if (cboUserLevel.Text == "USER")
				{
					txtUSLOGINID.Enabled = true;
					txtUSBackOfficeId.Enabled = true;
					lblBackOfficeId.Enabled = true;
					lblLoginId.Enabled = true;
					btnFindUser.Enabled = true;
					txtUSProfileId.Enabled = false;
					btnProfileSearch.Enabled = false;
					lblPFName.Enabled = false;
				}
				else if (cboUserLevel.Text == "PROFILE")
				{
					txtUSProfileId.Enabled = true;
					btnProfileSearch.Enabled = true;
					lblPFName.Enabled = true;
					txtUSLOGINID.Enabled = false;
					txtUSBackOfficeId.Enabled = false;
					lblBackOfficeId.Enabled = false;
					lblLoginId.Enabled = false;
					btnFindUser.Enabled = false;
				}
			}
			// This is recorded even when the guard above fails, so the next comparison uses the
			// latest selection.
			mintPreviousIndex = cboUserLevel.SelectedIndex;
		}

		protected override void OnParentChanged(EventArgs e)
		{
			if (ParentForm != null)
			{
				// Buttons are compared by window handle. An accept button that is set to some
				// other button is left alone. One that is already btnSave is cleared only when
				// mblnUseAcceptButton is false.
				if (ParentForm.AcceptButton == null)
				{
					if (mblnUseAcceptButton)
						ParentForm.AcceptButton = btnSave;
				}
				else if (((Button)ParentForm.AcceptButton).Handle.ToInt32() == btnSave.Handle.ToInt32())
				{
					if (!mblnUseAcceptButton)
						ParentForm.AcceptButton = null;
				}
				// The cancel button follows the same rule with btnCancel and mblnUseCancelButton.
				if (ParentForm.CancelButton == null)
				{
					if (mblnUseCancelButton)
						ParentForm.CancelButton = btnCancel;
				}
				else if (((Button)ParentForm.CancelButton).Handle.ToInt32() == btnCancel.Handle.ToInt32())
				{
					if (!mblnUseCancelButton)
						ParentForm.CancelButton = null;
				}
			}
			base.OnParentChanged(e);
		}

		private void chkSelectALL_CheckStateChanged(object sender, EventArgs e)
		{
			// CheckedChange is detached before each box is set, so it does not fire once per box.
			// chkBroadcastAllowed is excluded from select-all.
			foreach (Control objCnt in grpTRGPermissions.Controls)
			{
				if (objCnt.GetType().ToString() == General.TYPE_CHECK_BOX && objCnt.Name != "chkBroadcastAllowed")
				{
					((CheckBox)objCnt).CheckedChanged -= CheckedChange;
					((CheckBox)objCnt).Checked = chkSelectALL.Checked;
				}
			}
			// CheckedChange runs once with null arguments, and only then are the handlers attached
			// again.
			CheckedChange(null, null);
			AssighnCheckChangeEventToControl();
		}

		private void cboTRGExchange_SelectedIndexChanged(object sender, EventArgs e)
		{
			try
			{
				ctlContractSelector.SetExchangeMarket(mobjUtilityEMS.GetExchangeId(cboTRGExchange.Text.Trim()), mobjUtilityEMS.GetMarketId(cboTRGMarket.Text.Trim()));
				ComboBox objExchange = cboTRGExchange;
				ComboBox objMarket = cboTRGMarket;
				ComboBox objSegment = cboTRGSegment;
				ComboBox objCategory = cboTRGCategory;
				mobjUtilityEMS.OnExchangesChanged(ref objExchange, ref objMarket, ref objSegment, false, ref objCategory, false);
				ctlContractSelector.ExpiryDates = mobjUtilityScript.get_FetchScriptExpiryDates(mobjUtilityEMS.GetExchangeId(cboTRGExchange.Text.Trim()));
				// The series list source depends on the exchange: BSE lists equity groups, NSE
				// lists series, and any other exchange lists nothing.
				if (mobjUtilityEMS.GetExchangeId(cboTRGExchange.Text.Trim()) == General.EX_BSE_VALUE)
				{
					txtTRGSeries.DataSource = ContractSelector.ContractSelector.mobjUtilityScip.GetDistinctGroup(Conversions.ToInteger(General.EX_BSE_VALUE), Conversions.ToInteger(General.MKT_EQUITY_VALUE), true);
					lblTRGSeries.Text = "Group";
				}
				else if (mobjUtilityEMS.GetExchangeId(cboTRGExchange.Text.Trim()) == General.EX_NSE_VALUE)
				{
					txtTRGSeries.DataSource = ContractSelector.ContractSelector.mobjUtilityScip.GetDistinctSeries(true);
					lblTRGSeries.Text = "Series";
				}
				else
				{
					txtTRGSeries.DataSource = null;
					lblTRGSeries.Text = "Group/Series";
				}
				// The saved field is looked up by the control name from its fourth character, so
				// "txtTRGSeries" reads "TRGSeries". The item matching that trimmed value is then
				// selected.
				txtTRGSeries.SelectedIndex = txtTRGSeries.Items.IndexOf(mobjRecordHelper.getFieldByName(General.ROW_DATA_START, Strings.Mid(txtTRGSeries.Name, 4)).Trim());
			}
			catch (Exception exp)
			{
				// Failures are logged and not rethrown, so the selection change still completes.
				Logger.WriteLog("Error in cboTRGExchange_SelectedIndexChanged : " + exp.Message);
			}
		}

		private void cboTRGCategory_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (cboTRGCategory.Text != "")
			{
				ComboBox objCategory = cboTRGCategory;
				ComboBox objExchange = cboTRGExchange;
				ComboBox objMarket = cboTRGMarket;
				ComboBox objSegment = cboTRGSegment;
				mobjUtilityEMS.OnCategoryChanged(ref objCategory, ref objExchange, ref objMarket, ref objSegment, true);
				// After the cascade, the other category's entry is removed from the exchange list.
				if (cboTRGCategory.Text.ToUpper() == General.CTGRY_AFRINEX.ToUpper())
					cboTRGExchange.Items.Remove(General.CTGRY_INDIAINX);
				else if (cboTRGCategory.Text.ToUpper() == General.CTGRY_INDIAINX)
					cboTRGExchange.Items.Remove(General.CTGRY_AFRINEX);
			}
			else
			{
				// An empty category restores the full exchange, market and segment lists.
				ComboBox objCombo = cboTRGExchange;
				mobjUtilityEMS.FillExchangeCombo(ref objCombo, true);
				objCombo = cboTRGMarket;
				mobjUtilityEMS.FillMarketCombo(ref objCombo, true);
				objCombo = cboTRGSegment;
				mobjUtilityEMS.FillSegmentCombo(ref objCombo, true, false);
			}
		}

		private void cboTRGMarket_SelectedIndexChanged(object sender, EventArgs e)
		{
			ComboBox objExchange = cboTRGExchange;
			ComboBox objMarket = cboTRGMarket;
			ComboBox objSegment = cboTRGSegment;
			mobjUtilityEMS.OnMarketChanged(ref objExchange, ref objMarket, ref objSegment, true, cboTRGCategory, false);
			ContractSelector.ContractSelector objContractSelector;
			// An equity market clears and disables contract selection and enables symbol and
			// series entry.
			if (mobjUtilityEMS.GetMarketId(cboTRGMarket.Text) == General.MKT_EQUITY_VALUE)
			{
				objContractSelector = ctlContractSelector;
				modGeneralUtility.ClearContract(ref objContractSelector);
				ctlContractSelector = objContractSelector;
				ctlContractSelector.Enabled = false;
				btnFindContract.Enabled = false;
				btnClearContract.Enabled = false;
				pnlSymbolSeries.Enabled = true;
				btnFindSymbol.Enabled = true;
			}
			else if (Conversions.ToDouble(mobjUtilityEMS.GetMarketId(cboTRGMarket.Text)) == 0d && Conversions.ToBoolean(mobjUtilityEMS.GetExchangeId(cboTRGExchange.Text)))
			{
				objContractSelector = ctlContractSelector;
				modGeneralUtility.ClearContract(ref objContractSelector);
				ctlContractSelector = objContractSelector;
				ctlContractSelector.Enabled = false;
				btnFindContract.Enabled = false;
				btnClearContract.Enabled = false;
				pnlSymbolSeries.Enabled = false;
				btnFindSymbol.Enabled = false;
			}
			else
			{
				// Otherwise the control switches to contract mode. The symbol is kept while
				// filling for edit, and the series is always cleared.
				if (!mblnFillingOnEdit)
					txtTRGSymbol.Text = "";
				txtTRGSeries.Text = "";
				btnFindContract.Enabled = true;
				btnClearContract.Enabled = true;
				ctlContractSelector.Enabled = true;
				pnlSymbolSeries.Enabled = false;
				btnFindSymbol.Enabled = false;
				ctlContractSelector.SetExchangeMarket(mobjUtilityEMS.GetExchangeId(cboTRGExchange.Text.Trim()), mobjUtilityEMS.GetMarketId(cboTRGMarket.Text.Trim()));
				ctlContractSelector.ExpiryDates = mobjUtilityScript.get_FetchScriptExpiryDates(mobjUtilityEMS.GetExchangeId(cboTRGExchange.Text.Trim()));
			}
		}

		public void Close()
		{
			// Unsubscribing stops the search forms from calling back into this control once it is
			// closed.
			if (mobjFrmUserSearch != null)
				mobjFrmUserSearch.SelectionFinished -= ReceiveSelectedUser;
			if (mobjFrmProfileSearch != null)
				mobjFrmProfileSearch.SelectionFinished -= ReceiveSelectedProfile;
		}
	}
}
