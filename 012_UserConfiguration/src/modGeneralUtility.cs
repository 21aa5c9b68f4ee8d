/*
 * Shared helpers for the configuration screens: one resets a contract selector, and one fills a
 * list box with the order types a right can be given for.
 */
using System.Windows.Forms;
using Constants;
using GUI;

namespace UserConfiguration
{
    public static class modGeneralUtility
    {
        /// <summary>Empties every field of the contract selector.</summary>
        public static void ClearContract(ref ContractSelector.ContractSelector pobjContractSelector)
        {
            // Every text field is set to an empty string rather than null, and the token is set to
            // 0.
            pobjContractSelector.InstrumentName = "";
            pobjContractSelector.Symbol = "";
            pobjContractSelector.ExpiryDate = "";
            pobjContractSelector.DisplayStrikePrice = "";
            pobjContractSelector.OptionType = "";
            pobjContractSelector.CurrentToken = 0;
        }

        /// <summary>Lists the order types a right can be given for.</summary>
        public static void FillOrderType(ref cmpCombobox pcboExchange, ref cmpCombobox pcboMarket, ref cmpCombobox pcboSegment, ref ListBox plbxOrderType)
        {
            // The list is cleared first, so a repeated call still leaves exactly the four order
            // types and never adds them twice.
            plbxOrderType.Items.Clear();
            plbxOrderType.Items.AddRange(new object[] { General.ORDER_TYPE_RL, General.ORDER_TYPE_LIMIT, General.ORDER_TYPE_SL, General.ORDER_TYPE_OCO });
        }
    }
}
