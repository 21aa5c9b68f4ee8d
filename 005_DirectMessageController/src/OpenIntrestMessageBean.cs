/*
 * Carries an open-interest update for one instrument from a broadcast record into a pipe-delimited
 * text line. FillMessage takes only the source, market, common code, instrument id and
 * open-interest quantity from the record. GetMessage then writes the source, market, common code
 * and quantity after the identifier and an empty column. FillMessage and GetMessage neither fill
 * nor write the remaining fields, including the ten numbered price, quantity and order-count
 * slots. Only the handful of values named above passes through an instance.
 */
namespace DirectMessageController
{
    using System;
    using System.Text;

    public class OpenIntrestMessageBean : IMessageSender
    {
        private int AvgTradePrice;
        private int BuyAvgPrice;
        private int CA;
        private int ClosePrice;
        private int CommonToken;
        private int DecimalLocator;
        private string DailyPriceRange;
        private string ExpiryDate;
        private int Exchange;
        private int High52;
        private int HighPrice;
        private string InstrumentType;
        private string LastTradePrice;
        private string LastTradeTime;
        private int LastTradeQty;
        private int LOWERCIRCUIT;
        private int Low52;
        private int LowPrice;
        /// <summary>
        /// The char literal is widened to its numeric code, so the identifier appears in the output
        /// as digits.
        /// </summary>
        private int MessageIdentifier = '\x0046';
        private int NetChange;
        private int NetChangePercentage;
        private char NetChangeIndicator;
        private int NUMBEROFTRADESTODAY;
        private int NumberOfOrders1;
        private int NumberOfOrders10;
        private int NumberOfOrders2;
        private int NumberOfOrders3;
        private int NumberOfOrders4;
        private int NumberOfOrders5;
        private int NumberOfOrders6;
        private int NumberOfOrders7;
        private int NumberOfOrders8;
        private int NumberOfOrders9;
        private int OpenPrice;
        private long OpenInterest;
        private string OptionType;
        private int Price1;
        private int Price10;
        private int Price2;
        private int Price3;
        private int Price4;
        private int Price5;
        private int Price6;
        private int Price7;
        private int Price8;
        private int Price9;
        private int Quantity1;
        private int Quantity10;
        private int Quantity2;
        private int Quantity3;
        private int Quantity4;
        private int Quantity5;
        private int Quantity6;
        private int Quantity7;
        private int Quantity8;
        private int Quantity9;
        private int SellAvgPrice;
        private int Segment;
        private string Series;
        private int StrikePrice;
        private string Symbol;
        private string Time;
        private long token;
        private int TotalBuyQty;
        private int TotalSellQty;
        private int TotalTradedValue;
        private char Trend;
        private char TrdValueFlg;
        private int UPPERCIRCUIT;
        private int VALUETRADEDTODAY;
        private string LastUpdateTime;
        private int VolumeTradedToday;

        public void FillMessage(object pobjMessage, Type pobjMessageType)
        {
            try
            {
                // A failed cast throws before any field changes; the catch logs the error and the
                // instance keeps the values from its previous fill.
                OpenIntrestBCastBase.OpenInterestDetail detail = (OpenIntrestBCastBase.OpenInterestDetail)pobjMessage;
                // Source and market become the exchange and segment columns of the output line.
                this.Exchange = detail.Source;
                this.Segment = detail.Market;
                this.CommonToken = detail.CommonCode;
                // The instrument id is kept through TOKEN, but GetMessage identifies the
                // instrument by CommonToken instead, so this id never reaches the text line.
                this.TOKEN = detail.InstrumentId;
                // The open-interest quantity is held as a long and written unscaled, unlike the
                // index messages, which divide their values by 100.
                this.OpenInterest = detail.OpenInterestQty;
            }
            catch (Exception exception)
            {
                Global.WriteToLogFile("Error while FillMarketPictureMessage : " + exception.Message);
            }
        }

        public string GetMessage()
        {
            try
            {
                StringBuilder builder = new StringBuilder();
                // The output has six pipe-terminated fields. For source 1, market 2, common code
                // 500 and quantity 75000, the identifier digits are followed by ||1|2|500|75000|.
                builder.Append(this.MessageIdentifier);
                builder.Append("|");
                // This empty append keeps the second column present, so exchange always lands in
                // the third position.
                builder.Append("");
                builder.Append("|");
                builder.Append(this.Exchange);
                builder.Append("|");
                builder.Append(this.Segment);
                builder.Append("|");
                builder.Append(this.CommonToken);
                builder.Append("|");
                builder.Append(this.OpenInterest);
                builder.Append("|");
                return builder.ToString();
            }
            catch (Exception exception)
            {
                Global.WriteToLogFile("Error while GetMarketPictureMessage : " + exception.Message);
            }
            // Returned only after an exception has been logged, so callers must handle null
            // instead of a partial line.
            return null;
        }

        /// <summary>
        /// Public accessor over the token field, which lets callers read the instrument id that
        /// FillMessage captured.
        /// </summary>
        public long TOKEN
        {
            get
            {
                return this.token;
            }
            set
            {
                this.token = value;
            }
        }
    }
}
