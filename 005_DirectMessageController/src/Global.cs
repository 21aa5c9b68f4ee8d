/*
 * Shared price scale factors, number formats, the field separator and a static log event.
 */
using System;

namespace DirectMessageController
{
    public static class Global
    {
        /// <summary>
        /// Prices are carried as integers: dividing by 100 turns 12345 into 123.45, and the
        /// currency divisor 10000 turns it into 1.2345.
        /// </summary>
        public const Int32 PriceDivisior = 100;
        public const Int32 CurrencyPriceDivisior = 10000;
        public const string CurrencyFormettor = "0.0000";
        public const string PriceFormettor = "0.00";

        public const string gstrMessageSeprator = "|";

        public delegate void LogWriting(string pstrMessage);
        public static event LogWriting LogWriter;
        /// <summary>
        /// Passes the message to every handler subscribed to LogWriter; with no subscriber the
        /// message is dropped.
        /// </summary>
        public static void WriteToLogFile(String pstrMessage)
        {
            if (LogWriter != null)
            {
                LogWriter(pstrMessage);
            }
        }
    }
}
