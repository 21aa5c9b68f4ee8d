/*
 * Abstract base for a market-picture broadcast. Protected fields hold the message header, and
 * objSubStructure holds one instrument's prices, volumes, open interest and two arrays of price
 * points. Derived classes supply MessageProcess, which takes the raw bytes.
 * MarketWatchMessageBean.FillMessage reads a SubStructure, including the first entry of each
 * price-point array, to build its output line.
 */
using System;

namespace DirectMessageController
{
    public abstract class DirectMarketPictureBCastBase : IMessageProcessor
    {
        protected Int32 MessageType, ReservedField1, ReservedField2;
        protected UInt16 ReservedField3;
        protected Int16 Hour, Minute, Second, Millisecond,
            ReservedField4, ReservedField5, NoOfRecs;

        #region PROPERTIES

        /// <summary>
        /// Joins the header time parts without zero padding, so hour 9, minute 5, second 3 and
        /// millisecond 7 give "9:5:3.7".
        /// </summary>
        protected string TimeofBroadTick
        {
            get
            {
                return Hour + ":" + Minute + ":" + Second + "." + Millisecond;
            }
        }

        #endregion
        
        public SubStructure objSubStructure;
        public abstract void MessageProcess(byte[] pobjBytes);

        public class SubStructure
        {
            private Int16 mshtNoOfPricePoints;


            public Int32 CommonCode;
            public Int32 Source;
            public Int32 Market;
            public string Time;
            public Int64 InstrumentCode;
            public Int32 NoofTrades;
            public Int32 Volume;
            public Int32 Value;
            public Char TradeValueFlag;
            public Char Trend;
            public Char SixLakhFlag;
            public Char ReservedField7;
            public Int16 MarketType;
            public Int16 SessionNo;
            public Char LTP_Hour;
            public Char LTP_Miniute;
            public Char LTP_Second;
            public String LTP_MiliSecond;
            public String ReservedField8;
            public Int16 ReservedField9;
            public Int64 TimeStamp;
            public Int32 CloseRate;
            public Int32 LastTradeQty;
            public Int32 LTP;
            public Int32 OpenRate;
            public Int32 PreviousCloseRate;
            public Int32 HighRate;
            public Int32 LowRate;
            public Int32 ReservedField6;
            public Int32 Indicative_Equilbrium_Price;
            public Int32 Indicative_Equilbrium_Qty;
            public Int32 TotalBidQty;
            public Int32 TotalOfferQty;
            public Int32 LowerCircuitLimit;
            public Int32 UpperCircuitLimit;
            public Int32 WeightedAverage;
            public PricePoint[] BuyPricePoints;
            public PricePoint[] SellPricePoints;
            public Int32 Filler;
            public Int32 OpenInterestQty;
            public Int64 OpenInterestValue;
            public Int32 OpenInterestChange;
            public Int32 DecimalLocator;

            public Int16 NoOfPricePoints
            {
                get { return mshtNoOfPricePoints; }
                // Setting the count resizes both price-point arrays to that length. Growing keeps
                // existing entries and adds null slots, since PricePoint is a class; shrinking
                // drops entries at the end; a negative count makes Array.Resize throw.
                // Array.Resize replaces the array, so a reference to the old array taken earlier
                // no longer follows the field.
                set
                {
                    mshtNoOfPricePoints = value;
                    Array.Resize(ref BuyPricePoints, value);
                    Array.Resize(ref SellPricePoints, value);
                }
            }
        }

        /// <summary>
        /// One depth level; the same type serves both the buy and the sell arrays, so sell entries
        /// also use the Bid-named fields.
        /// </summary>
        public class PricePoint
        {
            public Int32 BestBidRate;
            public Int32 TotalBidQty;
            public Int32 NoOfBid;
            public Int32 Filler1;
        }
    }
}
