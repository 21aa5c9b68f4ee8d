/*
 * Sets up and drives a user control for entering contract margins. On load it fetches shared
 * utility singletons, calls InitializeEMS, picks default combo entries and locks the profile level
 * to "USER" when the profile panel is hidden. When the control gets a parent, it takes or releases
 * the parent form's accept and cancel buttons according to two flags. Exchange and market changes
 * point the contract selector at the chosen exchange and market. They also switch between equity
 * entry through the symbol/series panel and derivative, commodity or currency entry through the
 * contract selector.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Infrastructure;
using System.Windows.Forms;
using Utilities.UtilitiesHelper;


namespace UserConfiguration
{
    public partial class ContractMargin : GUI.cmpUserControl
    {
        #region Private Method
        /// <summary>
        /// Load handler. The utility fields it assigns first are used by the combo change handlers
        /// below, so those handlers need this to have run.
        /// </summary>
        private void ContractMargin_Load(System.Object eventSender, System.EventArgs eventArgs)
        {
            int intCounter;

            try
            {
                // These are shared singletons fetched through GetInstance, not new objects per
                // control.
                mobjUtilityScript = UtilityScript.GetInstance;
                mobjUtilityEMS = Utilities.UtilitiesHelper.UtilityEMS.GetInstance;
                mobjGetDataFromServer = DataForStocks.GetDataForStocks.GetInstance;

                InitializeEMS();
                
                this.pnlProfile.Visible = mblnProfileVisible;

                if (!mblnProfileVisible)
                {
                    // Looks for the "USER" item with a case-sensitive object comparison. If no
                    // item matches, the selection stays as it was but the combo is still disabled.
                    for (intCounter = 0; intCounter <= cboUserProfilelevel.Items.Count - 1; intCounter++)
                    {
                        if (Operators.ConditionalCompareObjectEqual(cboUserProfilelevel.Items[intCounter], "USER", false))
                        {
                            cboUserProfilelevel.SelectedIndex = intCounter;
                            break;
                        }
                    }
                    cboUserProfilelevel.Enabled = false;
                }
                else
                    cboUserProfilelevel.Enabled = true;

                // The first profile level is selected on load only when the panel is shown; a
                // hidden panel keeps the "USER" entry picked in the loop above.
                if (mblnProfileVisible)
                    cboUserProfilelevel.SelectedIndex = 0;
                // Setting SelectedIndex to 0 throws if the combo is empty. The catch below then
                // logs it and the remaining steps of the load are skipped.
                this.cboCMMarginType.SelectedIndex = 0;
                this.cboCMFIELD3.SelectedIndex = 0;

                // The symbol/series panel starts hidden. The market handler only enables or
                // disables it and never makes it visible.
                this.pnlSymbolSeries.Visible = false;
                this.btnSelectSecurity.Visible = false;

            }
            catch (Exception ex)
            {
                // Errors are only logged, not rethrown, so the control still appears even if setup
                // stopped partway.
                Logger.WriteLog("Error in ContractMargin_load " + ex.Message);

            }
        }
        #endregion
        /// <summary>
        /// The save button is installed as the form's accept button only when the form has none and
        /// mblnUseAcceptButton is set. btnCancel is handled the same way with mblnUseCancelButton.
        /// </summary>
        protected override void OnParentChanged(System.EventArgs e)
        {
            // Window handles are compared to tell whether the form's current button is this
            // control's own. A button installed by anything else is never cleared.
            if (this.ParentForm != null)
                if ((this.ParentForm.AcceptButton == null))
                {
                    if (mblnUseAcceptButton)
                        this.ParentForm.AcceptButton = this.btnSave;
                }
                else if ((((Button)this.ParentForm.AcceptButton).Handle.ToInt32() == this.btnSave.Handle.ToInt32()))
                {
                    if ((!mblnUseAcceptButton))
                        this.ParentForm.AcceptButton = null;
                }

            if (this.ParentForm != null)
                if ((this.ParentForm.CancelButton == null))
                {
                    if (mblnUseCancelButton)
                        this.ParentForm.CancelButton = this.btnCancel;
                }
                else if ((((Button)this.ParentForm.CancelButton).Handle.ToInt32() == this.btnCancel.Handle.ToInt32()))
                {
                    if ((!mblnUseCancelButton))
                        this.ParentForm.CancelButton = null;
                }
            // The base call comes last, so ParentChanged subscribers see the buttons already
            // updated.
            base.OnParentChanged(e);
        }

        #region "Control Event"

        /// <summary>
        /// The selector is re-targeted before the dependent combos are refreshed.
        /// </summary>
        private void cboCMEXID_SelectedIndexChanged(System.Object sender, System.EventArgs e)
        {
            ctlContractSelector.SetExchangeMarket(mobjUtilityEMS.GetExchangeId(cboCMEXID.Text.Trim()),
                mobjUtilityEMS.GetMarketId(cboCMMarketId.Text.Trim(), ""));

            // Expiry dates are fetched only when an exchange is actually shown. An empty exchange
            // text leaves the previous dates in place.
            if (Operators.CompareString(cboCMEXID.Text, "", false) != 0)
                ctlContractSelector.ExpiryDates = mobjUtilityScript.get_FetchScriptExpiryDates(mobjUtilityEMS.GetExchangeId(cboCMEXID.Text.Trim()), "");

            ComboBox cboExchange = cboCMEXID;
            ComboBox cboMarket = cboCMMarketId;
            ComboBox cboSegment = cboCMSegmentId;
            ComboBox cboNone = null;
            // The combos are passed as ref locals, so any combo the callee reassigns is not
            // written back to the control's fields. No fourth combo is passed.
            mobjUtilityEMS.OnExchangesChanged(ref cboExchange, ref cboMarket, ref cboSegment, false, ref cboNone, false);

        }

        /// <summary>
        /// Chooses one of three modes from the market id: equity, derivative-like markets, or an
        /// empty market.
        /// </summary>
        private void cboCMMarketId_SelectedIndexChanged(System.Object sender, System.EventArgs e)
        {
            ComboBox cboExchange = cboCMEXID;
            ComboBox cboMarket = cboCMMarketId;
            ComboBox cboSegment = cboCMSegmentId;
            ContractSelector.ContractSelector objContractSelector;

            if ((Operators.CompareString(mobjUtilityEMS.GetMarketId(cboCMMarketId.Text, ""), Constants.General.MKT_EQUITY_VALUE, false) == 0))
            {
                mobjUtilityEMS.OnMarketChanged(ref cboExchange, ref cboMarket, ref cboSegment, true, null, false);
                objContractSelector = this.ctlContractSelector;
                // ClearContract takes its argument by ref, so the selector is copied to a local
                // and written back afterwards.
                modGeneralUtility.ClearContract(ref objContractSelector);
                this.ctlContractSelector = objContractSelector;

                if ((Operators.CompareString(mobjUtilityEMS.GetExchangeId(cboCMEXID.Text.Trim()), Constants.General.EX_BSE_VALUE, false) == 0))
                {
                    // BSE equity lists groups and NSE equity lists series. For any other exchange
                    // the list and its label are left unchanged.
                    txtCMSeries.DataSource = ContractSelector.ContractSelector.mobjUtilityScip.GetDistinctGroup(Conversions.ToInteger(Constants.General.EX_BSE_VALUE), Conversions.ToInteger(Constants.General.MKT_EQUITY_VALUE), true);
                    lblCMSeries.Text = "Group";
                }
                else if ((Operators.CompareString(mobjUtilityEMS.GetExchangeId(cboCMEXID.Text.Trim()), Constants.General.EX_NSE_VALUE, false) == 0))
                {
                    txtCMSeries.DataSource = ContractSelector.ContractSelector.mobjUtilityScip.GetDistinctSeries(true);
                    lblCMSeries.Text = "Series";
                }

                ShowHideDeliveryOption(true);

                // For equity the security is chosen through the symbol/series panel, so the
                // contract selector and its buttons are disabled.
                this.ctlContractSelector.Enabled = false;
                this.btnSelectContract.Enabled = false;
                this.btnClearContract.Enabled = false;
                this.pnlSymbolSeries.Enabled = true;
                this.btnSelectSecurity.Enabled = true;
            }
            else if ((Operators.CompareString(mobjUtilityEMS.GetMarketId(cboCMMarketId.Text, ""), Constants.General.MKT_DERIVATIVE_VALUE, false) == 0 ||
             Operators.CompareString(mobjUtilityEMS.GetMarketId(cboCMMarketId.Text, ""), Constants.General.MKT_COMMODITIES_VALUE, false) == 0 ||
              Operators.CompareString(mobjUtilityEMS.GetMarketId(cboCMMarketId.Text, ""), Constants.General.MKT_CURRENCY_VALUE, false) == 0))
            {
                // Derivative, commodity and currency markets clear the group/series list and
                // switch to the contract selector.
                mobjUtilityEMS.OnMarketChanged(ref cboExchange, ref cboMarket, ref cboSegment, true, null, false);
                ShowHideDeliveryOption(true);
                txtCMSeries.DataSource = null;
                lblCMSeries.Text = "Group/Series";
                txtCMSeries.Text = "";
                // While an existing record is being filled in for editing, the symbol already
                // loaded is kept.
                if (!mblnFillingOnEdit)
                    txtCMSymbol.Text = "";

                this.btnSelectContract.Enabled = true;
                this.btnClearContract.Enabled = true;
                this.ctlContractSelector.Enabled = true;
                this.pnlSymbolSeries.Enabled = false;
                this.btnSelectSecurity.Enabled = false;

                // Points the selector at the new exchange and market and reloads the expiry dates.
                ctlContractSelector.SetExchangeMarket(mobjUtilityEMS.GetExchangeId(cboCMEXID.Text.Trim()), mobjUtilityEMS.GetMarketId(cboCMMarketId.Text.Trim(), ""));
                ctlContractSelector.ExpiryDates = mobjUtilityScript.get_FetchScriptExpiryDates(mobjUtilityEMS.GetExchangeId(cboCMEXID.Text.Trim()), "");
            }
            else if ((Conversions.ToDouble(mobjUtilityEMS.GetMarketId(cboCMMarketId.Text, "")) == 0 && Conversions.ToBoolean(mobjUtilityEMS.GetExchangeId(cboCMEXID.Text))))
            {
                // Reached when the market id is numerically zero and the exchange id converts to
                // true. For example, "1" gives true because a nonzero numeric string converts to
                // true. In that case everything contract-related is cleared and disabled.
                objContractSelector = this.ctlContractSelector;
                modGeneralUtility.ClearContract(ref objContractSelector);
                this.ctlContractSelector = objContractSelector;
                this.ctlContractSelector.Enabled = false;
                this.btnSelectContract.Enabled = false;
                this.btnClearContract.Enabled = false;
                this.pnlSymbolSeries.Enabled = false;
                this.btnSelectSecurity.Enabled = false;
            }
        }

        /// <summary>
        /// Shows or hides the field1 and field3 label and input pairs together. The handlers here
        /// only ever pass true.
        /// </summary>
        private void ShowHideDeliveryOption(bool pblnShowDeliveryOption)
        {
            lblCMField3.Visible = pblnShowDeliveryOption;
            cboCMFIELD3.Visible = pblnShowDeliveryOption;

            lblCMField1.Visible = pblnShowDeliveryOption;
            txtCMFIELD1.Visible = pblnShowDeliveryOption;
        }

        #endregion
    }
}
