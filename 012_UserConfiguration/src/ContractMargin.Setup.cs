/*
 * Holds the state and setup of the contract margin control. The constructor builds the controls,
 * and three flags are exposed as plain properties. InitializeEMS fills the profile level,
 * exchange, market and segment lists, so mobjUtilityEMS must be set before it is called.
 */
using System.Windows.Forms;
using Utilities.UtilitiesHelper;

namespace UserConfiguration
{
    public partial class ContractMargin
    {
        private UtilityScript mobjUtilityScript;
        private UtilityEMS mobjUtilityEMS;
        private DataForStocks.GetDataForStocks mobjGetDataFromServer;
        private bool mblnProfileVisible = true, mblnUseAcceptButton, mblnUseCancelButton, mblnFillingOnEdit;

        public ContractMargin()
        {
            InitializeComponent();
        }

        public bool ProfileVisible
        {
            get { return mblnProfileVisible; }
            set { mblnProfileVisible = value; }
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

        /// <summary>Fills the profile level, exchange, market and segment lists.</summary>
        public void InitializeEMS()
        {
            // The list is cleared before it is filled, so a repeated call still leaves exactly
            // USER and PROFILE.
            cboUserProfilelevel.Items.Clear();
            cboUserProfilelevel.Items.AddRange(new object[] { "USER", "PROFILE" });
            // The fill helpers take their list by ref, so each combo is passed through this
            // ComboBox local, which is reused for all three lists.
            ComboBox lcboList = cboCMEXID;
            mobjUtilityEMS.FillExchangeCombo(ref lcboList, true);
            lcboList = cboCMMarketId;
            mobjUtilityEMS.FillMarketCombo(ref lcboList, true);
            lcboList = cboCMSegmentId;
            mobjUtilityEMS.FillSegmentCombo(ref lcboList, true, false);
        }
    }
}
