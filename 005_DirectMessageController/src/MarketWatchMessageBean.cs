/*
 * Turns one market-picture SubStructure into a pipe-separated text line headed by 61. FillMessage
 * copies the needed values into private fields, and GetMessage later reads only those fields, so
 * FillMessage must run first and one instance holds one instrument's state at a time. Prices stay
 * as raw integers until output: DecimalLocator 4 divides them by 10000, and any other value
 * divides them by 100. GetMessage also derives the net change and its percentage. Fields that
 * FillMessage does not set go out with their defaults, 0 for numbers and nothing for null strings.
 * Both methods catch every exception and write it to Global.WriteToLogFile.
 */
using System;
using System.Text;

namespace DirectMessageController
{
    public class MarketWatchMessageBean : IMessageSender
    {
        /// <summary>
        /// First value on every line; the rate and time beans use 69 and 74.
        /// </summary>
        private int MessageIdentifier = 61;
        private string LogTime;
        private Int32 Source;
        private Int32 Market;
        private Int64 Token;
        private Int64 NseToken;
        private Int64 BseToken;
        private Int32 VolumeTradedToday;
        private string LastTradePrice;
        private Char NetChangeIndicator;
        private Int32 NetChange;
        private Int32 NetChangePercentage;
        private Int32 LastTradeQuantity;
        private string LastTradeTime;
        private Int32 AverageTradePrice;
        private Int32 BuyQuantity;
        private Int32 BuyPrice;
        private Int32 TotalBuyQuantity;
        private Int32 SellQuantity;
        private Int32 SellPrice;
        private Int32 TotalSellQuantity;
        private Int32 ClosePrice;
        private Int32 OpenPrice;
        private Int32 HighPrice;
        private Int32 LowPrice;
        private Int32 YearlyLow;
        private Int32 YearlyHigh;
        private Int32 ValueTradedToday;
        private Int32 NumberOfTradesToday;
        private Int32 UpperCircuit;        
        private Int32 LowerCircuit;
        private Int32 BuyExchange;
        private Int32 SellExchange;
        private Int32 AbsoluteLTPDiff;
        private Int64 OpenInterest;
        private Int32 UnderlyingLTP;
        private string LastUpdatedTime;
        private string Symbol;
        private string Series;
        private string InstrumentType;
        private string ExpiryDate;
        private Int32 StrikePrice;
        private string OptionType;
        private string ISINNumber;
        private Char BSEGroup;
        private string BSESymbol;
        private Int32 BoardLot;
        private Int32 DaysToExpiry;
        private string ExchangeName;
        private string MarketName;
        private Int32 Multiplier;
        private Int32 PQFactor;
        /// <summary>
        /// Taken from the picture's TradeValueFlag. GetMessage uses it to choose the divisor for
        /// ValueTradedToday and also writes it as a field of its own.
        /// </summary>
        private Char TradingUnit;
        private string ExpiryDateDisplay;
        private Int32 OpenInterest2;
        private Int32 OpenInterestHigh;
        private Int32 OpenInterestLow;
        private Int32 SecurityKey_MW_EMT_Token;
        private Int32 SLBYeild;
        private Int32 FutureLTP;
        private Int32 VolLTP;
        private Int32 VolBid;
        private Int32 VolAsk;
        /// <summary>
        /// Only the value 4 switches pricing to the 10000 divisor and the 4-place formats. Every
        /// other value, including 0 when FillMessage never ran, uses 100.
        /// </summary>
        private Int32 DecimalLocator;

        /// <summary>
        /// pobjMessage must be a DirectMarketPictureBCastBase.SubStructure. Values are copied in
        /// order, so an exception midway leaves the earlier fields updated and the later ones
        /// holding whatever a previous call stored.
        /// </summary>
        public void FillMessage(object pobjMessage, System.Type pobjMessageType)
        {
            try
            {
                // A different object type throws InvalidCastException here, which is caught and
                // logged before any field changes.
                DirectMarketPictureBCastBase.SubStructure objSubStructure = (DirectMarketPictureBCastBase.SubStructure)pobjMessage;

                LogTime = objSubStructure.ReservedField8;
                Source = objSubStructure.Source;
                Market = objSubStructure.Market;
                // CommonCode becomes the main token and InstrumentCode the BSE token, while the
                // NSE token is always written as 0.
                Token = objSubStructure.CommonCode;
                NseToken = 0;
                BseToken = objSubStructure.InstrumentCode;
                VolumeTradedToday = objSubStructure.Volume;
                DecimalLocator = objSubStructure.DecimalLocator;
                // LTP is the only price scaled here, and it is stored as text because GetMessage
                // both prints it and parses it back for the net change. Decimal division is exact:
                // LTP 12345 gives "1.2345" with locator 4 and "123.45" otherwise. The conversion
                // by concatenation uses the current culture.
                if (DecimalLocator == 4)
                {
                    LastTradePrice = ((decimal)objSubStructure.LTP) / Global.CurrencyPriceDivisior + "";
                }
                else
                {
                    LastTradePrice = ((decimal)objSubStructure.LTP) / Global.PriceDivisior + "";
                }
                // The indicator is always a space; the sign of the change shows in the signed net
                // change value instead.
                NetChangeIndicator = ' ';
                LastTradeQuantity = objSubStructure.LastTradeQty;
                // Each char is written as its numeric code, without zero padding and without
                // milliseconds, so codes 9, 30 and 5 give "9:30:5".
                LastTradeTime = (int)objSubStructure.LTP_Hour + ":" + (int)objSubStructure.LTP_Miniute + ":" + (int)objSubStructure.LTP_Second;
                AverageTradePrice = objSubStructure.WeightedAverage;
                // Only the first price point on each side is used. Each array must hold at least
                // one non-null entry (see NoOfPricePoints). Otherwise the IndexOutOfRange or
                // NullReference exception is caught, and every field from here on keeps its
                // previous value.
                BuyQuantity = objSubStructure.BuyPricePoints[0].TotalBidQty;
                BuyPrice = objSubStructure.BuyPricePoints[0].BestBidRate;
                TotalBuyQuantity = objSubStructure.TotalBidQty;
                // Sell entries are read through the Bid-named fields because one PricePoint type
                // serves both arrays.
                SellQuantity = objSubStructure.SellPricePoints[0].TotalBidQty;
                SellPrice = objSubStructure.SellPricePoints[0].BestBidRate;
                TotalSellQuantity = objSubStructure.TotalOfferQty;
                // The close used for the net change and the percentage is the previous close, not
                // CloseRate.
                ClosePrice = objSubStructure.PreviousCloseRate;
                OpenPrice = objSubStructure.OpenRate;
                HighPrice = objSubStructure.HighRate;
                LowPrice = objSubStructure.LowRate;
                ValueTradedToday = objSubStructure.Value;
                NumberOfTradesToday = objSubStructure.NoofTrades;
                UpperCircuit = objSubStructure.UpperCircuitLimit;
                LowerCircuit = objSubStructure.LowerCircuitLimit;
                OpenInterest = objSubStructure.OpenInterestQty;
                // Written as a space, like the net change indicator.
                BSEGroup = ' ';
                TradingUnit = objSubStructure.TradeValueFlag;
            }
            catch (Exception objException)
            {                
                Global.WriteToLogFile("Error while FillMarketWatchMessage : " + objException.Message);
            }
        }

        /// <summary>
        /// Reads only the fields set by FillMessage and returns the line; if building it throws,
        /// the error is logged and the result is null. Every value, the last one included, is
        /// followed by the separator, so the line ends with "|". A value's position is its only
        /// label, so adding, removing or reordering an append shifts every field after it.
        /// </summary>
        public string GetMessage()
        {
            try
            {
                StringBuilder objStringBuilder = new StringBuilder();

                objStringBuilder.Append(MessageIdentifier);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                // LogTime comes from the picture's ReservedField8; a null string appends nothing
                // and leaves an empty field between separators.
                objStringBuilder.Append(LogTime);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(Source);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(Market);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(Token);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(NseToken);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(BseToken);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(VolumeTradedToday);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(LastTradePrice);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(NetChangeIndicator);
                objStringBuilder.Append(Global.gstrMessageSeprator);

                //Calculate Net Change
                Int32 iNetChange = 0;
                if (DecimalLocator == 4)
                {
                    // The rate is rebuilt by multiplying the scaled LTP back up and taking away
                    // the scaled close. For example LTP "1.2345" gives 12345; with a close of
                    // 12000 the change is 345. The value goes through double and is rounded to the
                    // nearest unit before the int cast. Parsing uses the current culture while the text was written by
                    // decimal.ToString, so both sides use the same culture.
                    iNetChange = (Int32)(Math.Round(Convert.ToDouble(LastTradePrice) * Global.CurrencyPriceDivisior) - ClosePrice);
                    // With no volume traded today the change is forced to 0, so an instrument
                    // without trades reports no change even when its LTP differs from the previous
                    // close.
                    if (VolumeTradedToday <= 0)
                    {
                        iNetChange = 0;
                    }
                }
                else
                {
                    // Same rebuild with the 100 divisor: "123.45" gives 12345, and with a close of
                    // 12000 the change is 345.
                    iNetChange = (Int32)(Math.Round(Convert.ToDouble(LastTradePrice) * Global.PriceDivisior) - ClosePrice);
                    if (VolumeTradedToday <= 0)
                    {
                        iNetChange = 0;
                    }
                }

                // The change itself is printed scaled back down, followed by the percentage
                // against the previous close in a fixed format.
                if (DecimalLocator == 4)
                {
                    // A change of 345 with locator 4 prints 0.0345; decimal division keeps it
                    // exact.
                    objStringBuilder.Append(((decimal)iNetChange) / Global.CurrencyPriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    if (ClosePrice != 0)
                    {
                        // The percentage is the change times 100 over the raw close. Both are at
                        // the same scale, so the divisor cancels: 345 * 100 / 12000 = 2.875,
                        // printed "2.8750".
                        objStringBuilder.Append(((decimal)(iNetChange * 100) / ClosePrice).ToString(Global.CurrencyFormettor));
                    }
                    else
                    {
                        // A zero close would divide by zero, so the percentage is written as a
                        // plain "0".
                        objStringBuilder.Append("0");
                    }
                }
                else
                {
                    // With divisor 100, a change of 345 prints 3.45.
                    objStringBuilder.Append(((decimal)iNetChange) / Global.PriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    if (ClosePrice != 0)
                    {
                        // Two places here, so 300 * 100 / 12000 = 2.5 prints "2.50".
                        objStringBuilder.Append(((decimal)(iNetChange * 100) / ClosePrice).ToString(Global.PriceFormettor));
                    }
                    else
                    {
                        objStringBuilder.Append("0");
                    }
                }

                
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(LastTradeQuantity);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(LastTradeTime);
                objStringBuilder.Append(Global.gstrMessageSeprator);

                // The remaining prices are divided by the same factor as the LTP. Quantities,
                // counts, the exchange fields, AbsoluteLTPDiff and OpenInterest are written
                // unscaled. The two branches differ only in the divisor and in how the traded
                // value is formatted.
                if (DecimalLocator == 4)
                {
                    objStringBuilder.Append(((decimal)AverageTradePrice) / Global.CurrencyPriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(BuyQuantity);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append((decimal)BuyPrice / Global.CurrencyPriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(TotalBuyQuantity);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(SellQuantity);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)SellPrice) / Global.CurrencyPriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(TotalSellQuantity);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)ClosePrice) / Global.CurrencyPriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)OpenPrice) / Global.CurrencyPriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)HighPrice) / Global.CurrencyPriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)LowPrice) / Global.CurrencyPriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)YearlyLow) / Global.CurrencyPriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)YearlyHigh) / Global.CurrencyPriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);

                    // The traded value is rescaled by TradingUnit: 'c' or 'C' keeps it, 'l' or 'L'
                    // divides it by 100, and any other flag, a space or the null char included,
                    // divides it by 10000000. A value of 250000000 therefore gives 250000000,
                    // 2500000 or 25.
                    decimal NewValueTradedtoday = 0;
                    if (TradingUnit == 'c' || TradingUnit == 'C')
                    {
                        NewValueTradedtoday = ValueTradedToday;
                    }
                    else if (TradingUnit == 'l' || TradingUnit == 'L')
                    {
                        NewValueTradedtoday = (decimal)ValueTradedToday / 100;
                    }
                    else
                    {
                        NewValueTradedtoday = (decimal)ValueTradedToday / 10000000;
                    }
                    // Formatted to four places here, so 25 prints "25.0000", while the other
                    // branch prints the bare decimal.
                    objStringBuilder.Append((NewValueTradedtoday).ToString(Global.CurrencyFormettor));
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(NumberOfTradesToday);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)UpperCircuit) / Global.CurrencyPriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)LowerCircuit) / Global.CurrencyPriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(BuyExchange);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(SellExchange);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(AbsoluteLTPDiff);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(OpenInterest);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)UnderlyingLTP) / Global.CurrencyPriceDivisior);
                }
                else
                {
                    objStringBuilder.Append(((decimal)AverageTradePrice) / Global.PriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(BuyQuantity);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append((decimal)BuyPrice / Global.PriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(TotalBuyQuantity);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(SellQuantity);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)SellPrice) / Global.PriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(TotalSellQuantity);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)ClosePrice) / Global.PriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)OpenPrice) / Global.PriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)HighPrice) / Global.PriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)LowPrice) / Global.PriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)YearlyLow) / Global.PriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)YearlyHigh) / Global.PriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);

                    decimal NewValueTradedtoday = 0;
                    if (TradingUnit == 'c' || TradingUnit == 'C')
                    {
                        NewValueTradedtoday = ValueTradedToday;
                    }
                    else if (TradingUnit == 'l' || TradingUnit == 'L')
                    {
                        NewValueTradedtoday = (decimal)ValueTradedToday / 100;
                    }
                    else
                    {
                        NewValueTradedtoday = (decimal)ValueTradedToday / 10000000;
                    }
                    // Unlike the locator-4 branch, no format is applied, so the decimal prints
                    // with whatever scale the division left, such as 25 or 2.5.
                    objStringBuilder.Append(NewValueTradedtoday);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(NumberOfTradesToday);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)UpperCircuit) / Global.PriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)LowerCircuit) / Global.PriceDivisior);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(BuyExchange);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(SellExchange);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(AbsoluteLTPDiff);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(OpenInterest);
                    objStringBuilder.Append(Global.gstrMessageSeprator);
                    objStringBuilder.Append(((decimal)UnderlyingLTP) / Global.PriceDivisior);
                }
                // The rest of the line does not depend on the locator and is written unscaled,
                // ending with a separator after VolAsk.
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(LastUpdatedTime);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(Symbol);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(Series);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(InstrumentType);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(ExpiryDate);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(StrikePrice);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(OptionType);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(ISINNumber);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(BSEGroup);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(BSESymbol);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(BoardLot);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(DaysToExpiry);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(ExchangeName);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(MarketName);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(Multiplier);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(PQFactor);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                // TradingUnit is echoed here as the raw flag char, apart from its use in scaling
                // the traded value.
                objStringBuilder.Append(TradingUnit);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(ExpiryDateDisplay);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(OpenInterest2);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(OpenInterestHigh);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(OpenInterestLow);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(SecurityKey_MW_EMT_Token);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(SLBYeild);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(FutureLTP);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(VolLTP);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(VolBid);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(VolAsk);
                objStringBuilder.Append(Global.gstrMessageSeprator);

                return objStringBuilder.ToString();
            }
            catch (Exception objException)
            {
                Global.WriteToLogFile("Error while GetMarketWatchMessage : " + objException.Message);
            }
            // Reached only after an exception was logged, so callers get null rather than a
            // partial line.
            return null;
        }
    }
}
