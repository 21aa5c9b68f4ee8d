using System;
using System.Linq;
using System.Windows.Forms;
using Utilities.UtilitiesHelper;
using Xunit;

namespace UserConfiguration.Tests
{
    public class UserConfigurationTests
    {
        // The combinations the front end's settings give: BSE and NSE equity and derivatives,
        // INDIAINX commodities (ids are positions in UtilityEMS's tables).
        static UserConfigurationTests()
        {
            int[] exchanges = new int[8];
            int[,] markets = new int[8, 11];
            int[,,] segments = new int[8, 11, 7];
            foreach (string c in "1:1:1,1:2:2,1:2:3,2:1:1,2:2:2,2:2:3,5:3:5".Split(','))
            {
                int[] i = c.Split(':').Select(int.Parse).ToArray();
                exchanges[i[0]] = i[0]; markets[i[0], i[1]] = i[1]; segments[i[0], i[1], i[2]] = i[2];
            }
            UtilityEMS.GetInstance.InitializeEMS(exchanges, markets, segments, 10, 6);
        }

        private static string[] Items(ComboBox c) { return c.Items.Cast<object>().Select(o => o.ToString()).ToArray(); }

        [Fact]
        public void TradingRightsCascadeFromExchangeAndPermissionsFollowUserLevel()
        {
            using (Form form = new Form())
            {
                TradingRights rights = new TradingRights();
                rights.CallingForm = form;
                form.Controls.Add(rights);
                form.Show();
                Application.DoEvents();
                Assert.False(rights.grpTRGPermissions.Enabled);

                rights.cboUserLevel.SelectedItem = "PROFILE";
                Assert.True(rights.grpTRGPermissions.Enabled);
                Assert.True(rights.txtUSProfileId.Enabled);
                Assert.False(rights.txtUSLOGINID.Enabled);

                rights.cboTRGExchange.SelectedItem = "NSE";
                Assert.Equal(new[] { "EQUITY", "DERIVATIVE" }, Items(rights.cboTRGMarket));
                Assert.Equal("Series", rights.lblTRGSeries.Text);
                rights.cboTRGMarket.SelectedItem = "DERIVATIVE";
                Assert.Equal(new[] { "All", "FUTURES", "OPTIONS" }, Items(rights.cboTRGSegment));
                Assert.True(rights.ctlContractSelector.Enabled);
                Assert.False(rights.pnlSymbolSeries.Enabled);
                Assert.Equal("2", rights.ctlContractSelector.MarketId);
                rights.cboTRGMarket.SelectedItem = "EQUITY";
                Assert.False(rights.ctlContractSelector.Enabled);
                Assert.True(rights.pnlSymbolSeries.Enabled);
            }
        }

        [Fact]
        public void SelectAllChecksEveryPermissionButBroadcastAndFollowsThem()
        {
            using (Form form = new Form())
            {
                TradingRights rights = new TradingRights();
                form.Controls.Add(rights);
                form.Show();
                Application.DoEvents();
                // A click sets the check state (Mono raises CheckStateChanged only then).
                rights.chkSelectALL.CheckState = CheckState.Checked;
                Assert.True(rights.chkTRGBuyAllowed.Checked && rights.chkTRGCancelAllowed.Checked);
                Assert.False(rights.chkBroadcastAllowed.Checked);
                rights.chkTRGSellAllowed.Checked = false;
                Assert.False(rights.chkSelectALL.Checked);
                Assert.True(rights.chkTRGBuyAllowed.Checked);
                rights.chkTRGSellAllowed.Checked = true;
                Assert.True(rights.chkSelectALL.Checked);
            }
        }

        [Fact]
        public void ContractMarginCascadesToContractOrSymbolAndSeries()
        {
            using (Form form = new Form())
            {
                ContractMargin margin = new ContractMargin();
                form.Controls.Add(margin);
                form.Show();
                Application.DoEvents();
                Assert.Equal("USER", margin.cboUserProfilelevel.Text);
                margin.cboCMEXID.SelectedItem = "NSE";
                Assert.Equal(new[] { "EQUITY", "DERIVATIVE" }, Items(margin.cboCMMarketId));
                margin.cboCMMarketId.SelectedItem = "EQUITY";
                Assert.Equal(new[] { "All", "EQUITY" }, Items(margin.cboCMSegmentId));
                Assert.Equal("Series", margin.lblCMSeries.Text);
                Assert.NotEmpty(margin.txtCMSeries.Items);
                Assert.False(margin.ctlContractSelector.Enabled);
                Assert.True(margin.pnlSymbolSeries.Enabled);
                margin.cboCMMarketId.SelectedItem = "DERIVATIVE";
                Assert.Equal(new[] { "All", "FUTURES", "OPTIONS" }, Items(margin.cboCMSegmentId));
                Assert.Equal("Group/Series", margin.lblCMSeries.Text);
                Assert.True(margin.ctlContractSelector.Enabled);
                Assert.False(margin.pnlSymbolSeries.Enabled);
            }
        }

        [Fact]
        public void DetailsOpenForUserWithBothControlsAndCloseWithTheirList()
        {
            ListUserConfiguration list = new ListUserConfiguration();
            Form details = new Form();
            UserConfigurationDetails control = new UserConfigurationDetails();
            control.LoginId = "trader1";
            control.BackofficeId = "BO1";
            details.Controls.Add(control);
            control.GetParentForm = details;
            control.ListUserConfiguration = list;
            list.Show();
            details.Show();
            Application.DoEvents();
            Assert.Equal("USER", control.ctlTradingRights.cboUserLevel.Text);
            Assert.Equal("trader1", control.ctlTradingRights.txtUSLOGINID.Text);
            Assert.True(control.ctlTradingRights.grpTRGPermissions.Enabled);
            Assert.NotNull(control.ctlContractMargin.Parent);
            list.Close();
            Assert.True(details.IsDisposed);
        }
    }
}
