/*
 * Turns one market-picture broadcast structure into a pipe-delimited text record. FillMessage
 * casts the incoming object to DirectMarketPictureBCastBase.SubStructure and copies its fields
 * into this instance, formatting a few prices as strings right away. GetMessage later reads only
 * those stored fields, so FillMessage must run first on the same instance. Prices arrive as scaled
 * integers: they are divided by 10000 when DecimalLocator is 4 and by 100 otherwise, and that
 * choice also picks the four- or two-decimal layout of the output. Both methods catch every
 * exception and log it through Global.WriteToLogFile, and GetMessage then returns null.
 */
using System;
namespace DirectMessageController
{
  public class MarketPictureMessageBean : IMessageSender
  {
    /// <summary>
    /// Copied as received, and reused unchanged as LastUpdateTime.
    /// </summary>
    string Time;
    int Exchange;
    int Segment;
    int CommonToken;
    string InstrumentType;
    string Symbol;
    string Series;
    string ExpiryDate;
    int StrikePrice;
    string OptionType;
    int VolumeTradedToday;
    /// <summary>
    /// Held as already formatted text. GetMessage parses it back to work out the net change, so its
    /// format must stay readable by Convert.ToDecimal.
    /// </summary>
    string LastTradePrice;
    char NetChangeIndicator;
    int NetChange;
    int NetChangePercentage;
    int LastTradeQty;
    string LastTradeTime;
    int AvgTradePrice;
    char TrdValueFlg;
    char Trend;
    /// <summary>
    /// Slots 1 to 5 hold the five buy price points and slots 6 to 10 the five sell price points,
    /// each as quantity, raw scaled price and order count.
    /// </summary>
    int Quantity1;
    int Price1;
    int NumberOfOrders1;
    int Quantity2;
    int Price2;
    int NumberOfOrders2;
    int Quantity3;
    int Price3;
    int NumberOfOrders3;
    int Quantity4;
    int Price4;
    int NumberOfOrders4;
    int Quantity5;
    int Price5;
    int NumberOfOrders5;
    int Quantity6;
    int Price6;
    int NumberOfOrders6;
    int Quantity7;
    int Price7;
    int NumberOfOrders7;
    int Quantity8;
    int Price8;
    int NumberOfOrders8;
    int Quantity9;
    int Price9;
    int NumberOfOrders9;
    int Quantity10;
    int Price10;
    int NumberOfOrders10;
    int TotalBuyQty;
    int TotalSellQty;
    int ClosePrice;
    int OpenPrice;
    int HighPrice;
    int LowPrice;
    int Low52;
    int High52;
    int VALUETRADEDTODAY;
    int NUMBEROFTRADESTODAY;
    int UPPERCIRCUIT;
    int LOWERCIRCUIT;
    int BuyAvgPrice;
    int SellAvgPrice;
    string LastUpdateTime;
    int TotalTradedValue;
    string DailyPriceRange;
    long OpenInterest;
    int CA;
    int Indicative_Equilbrium_Qty;
    string Indicative_Equilbrium_Price;
    /// <summary>
    /// Written as the first field of every record.
    /// </summary>
    int MessageIdentifier = 60;
    /// <summary>
    /// Sets the scaling: 4 means division by 10000 with four decimals, and any other value means
    /// division by 100 with two decimals.
    /// </summary>
    int DecimalLocator;
    /// <summary>
    /// Backing field for TOKEN, set from the instrument code; GetMessage does not write it into the
    /// record.
    /// </summary>
    long token;
    public long TOKEN
    {
      get
      {
        return (token);
      }
      set
      {
        this.token = (value);
      }
    }
    public MarketPictureMessageBean() { }
    /// <summary>
    /// Copies a SubStructure into the fields. The cast throws for any other object type, and so
    /// does an index error on the price-point arrays; both are caught and logged. Fields assigned
    /// before the failure keep their new values and the rest keep their old ones.
    /// </summary>
    public void FillMessage(object pobjMessage, Type pobjMessageType)
    {
      try
      {
        DirectMarketPictureBCastBase.SubStructure stObj = (DirectMarketPictureBCastBase.SubStructure)pobjMessage;

        this.Time = stObj.Time;
        this.Exchange = stObj.Source;
        this.Segment = stObj.Market;
        this.CommonToken = stObj.CommonCode;
        this.TOKEN = stObj.InstrumentCode;
        this.DecimalLocator = stObj.DecimalLocator;
        this.VolumeTradedToday = stObj.Volume;

        // Dividing by a decimal literal promotes the integer to decimal, so no digits are cut off.
        // LTP 123450 gives "1234.50" with locator 2 and "12.3450" with locator 4.
        if (stObj.DecimalLocator == 4)
          this.LastTradePrice = Convert.ToDecimal(stObj.LTP / 10000M).ToString("0.0000");
        else
          this.LastTradePrice = Convert.ToDecimal(stObj.LTP / 100M).ToString("0.00");


        this.LastTradeQty = stObj.LastTradeQty;
        this.TrdValueFlg = stObj.TradeValueFlag;
        this.Trend = (stObj.Trend);
        // The parts are joined without zero padding, so 9, 5 and 3 become "9:5:3".
        this.LastTradeTime = (int)stObj.LTP_Hour + ":" + (int)stObj.LTP_Miniute + ":" + (int)stObj.LTP_Second;
        this.AvgTradePrice = stObj.WeightedAverage;
        // Needs at least five entries in each price-point array; buy indexes 0 to 4 fill slots 1
        // to 5.
        this.Quantity1 = stObj.BuyPricePoints[0].TotalBidQty;
        this.Price1 = stObj.BuyPricePoints[0].BestBidRate;
        this.NumberOfOrders1 = stObj.BuyPricePoints[0].NoOfBid;
        this.Quantity2 = stObj.BuyPricePoints[1].TotalBidQty;
        this.Price2 = stObj.BuyPricePoints[1].BestBidRate;
        this.NumberOfOrders2 = stObj.BuyPricePoints[1].NoOfBid;
        this.Quantity3 = stObj.BuyPricePoints[2].TotalBidQty;
        this.Price3 = stObj.BuyPricePoints[2].BestBidRate;
        this.NumberOfOrders3 = stObj.BuyPricePoints[2].NoOfBid;
        this.Quantity4 = stObj.BuyPricePoints[3].TotalBidQty;
        this.Price4 = stObj.BuyPricePoints[3].BestBidRate;
        this.NumberOfOrders4 = stObj.BuyPricePoints[3].NoOfBid;
        this.Quantity5 = stObj.BuyPricePoints[4].TotalBidQty;
        this.Price5 = stObj.BuyPricePoints[4].BestBidRate;
        this.NumberOfOrders5 = stObj.BuyPricePoints[4].NoOfBid;
        // The sell side reads the same TotalBidQty, BestBidRate and NoOfBid members as the buy
        // side and fills slots 6 to 10.
        this.Quantity6 = stObj.SellPricePoints[0].TotalBidQty;
        this.Price6 = stObj.SellPricePoints[0].BestBidRate;
        this.NumberOfOrders6 = stObj.SellPricePoints[0].NoOfBid;
        this.Quantity7 = stObj.SellPricePoints[1].TotalBidQty;
        this.Price7 = stObj.SellPricePoints[1].BestBidRate;
        this.NumberOfOrders7 = stObj.SellPricePoints[1].NoOfBid;
        this.Quantity8 = stObj.SellPricePoints[2].TotalBidQty;
        this.Price8 = stObj.SellPricePoints[2].BestBidRate;
        this.NumberOfOrders8 = stObj.SellPricePoints[2].NoOfBid;
        this.Quantity9 = stObj.SellPricePoints[3].TotalBidQty;
        this.Price9 = stObj.SellPricePoints[3].BestBidRate;
        this.NumberOfOrders9 = stObj.SellPricePoints[3].NoOfBid;
        this.Quantity10 = stObj.SellPricePoints[4].TotalBidQty;
        this.Price10 = stObj.SellPricePoints[4].BestBidRate;
        this.NumberOfOrders10 = stObj.SellPricePoints[4].NoOfBid;
        this.TotalBuyQty = stObj.TotalBidQty;
        this.TotalSellQty = stObj.TotalOfferQty;
        this.ClosePrice = stObj.PreviousCloseRate;

        // In segment 1, an open rate of zero or less is replaced by the raw indicative equilibrium
        // price, so the open field then shows that price.
        if (this.Segment == 1 && stObj.OpenRate <= 0)
          this.OpenPrice = stObj.Indicative_Equilbrium_Price;
        else
          this.OpenPrice = stObj.OpenRate;
        this.HighPrice = stObj.HighRate;
        this.LowPrice = stObj.LowRate;
        // Both VALUETRADEDTODAY and TotalTradedValue come from stObj.Value, but GetMessage scales
        // the two differently in the four-decimal layout.
        this.VALUETRADEDTODAY = stObj.Value;
        this.NUMBEROFTRADESTODAY = stObj.NoofTrades;
        this.UPPERCIRCUIT = stObj.UpperCircuitLimit;
        this.LOWERCIRCUIT = stObj.LowerCircuitLimit;
        this.LastUpdateTime = this.Time;
        this.TotalTradedValue = stObj.Value;
        // The lower limit comes first: limits 110000 and 130000 at locator 2 give
        // "1100.00-1300.00".
        if (stObj.DecimalLocator == 4)
          this.DailyPriceRange = Convert.ToDecimal(stObj.LowerCircuitLimit / 10000M).ToString("0.0000") + "-" + Convert.ToDecimal(stObj.UpperCircuitLimit / 10000M).ToString("0.0000");
        else
          this.DailyPriceRange = Convert.ToDecimal(stObj.LowerCircuitLimit / 100M).ToString("0.00") + "-" + Convert.ToDecimal(stObj.UpperCircuitLimit / 100M).ToString("0.00");
        this.OpenInterest = stObj.OpenInterestQty;
        this.Indicative_Equilbrium_Qty = stObj.Indicative_Equilbrium_Qty;
        // Stored as formatted text for the segment 1 tail of the two-decimal record; the raw
        // integer may already have been used as OpenPrice above.
        if (stObj.DecimalLocator == 4)
          this.Indicative_Equilbrium_Price = Convert.ToDecimal(stObj.Indicative_Equilbrium_Price / 10000M).ToString("0.0000");
        else
          this.Indicative_Equilbrium_Price = Convert.ToDecimal(stObj.Indicative_Equilbrium_Price / 100M).ToString("0.00");
      }
      catch (Exception ex)
      {
        Global.WriteToLogFile("Error while FillMarketPictureMessage : " + ex.Message);
      }
    }
    /// <summary>
    /// Builds the record from the fields set by FillMessage, joined by "|" with no trailing
    /// separator. Both layouts share the prefix up to the last trade price, and then one of two
    /// branches writes the rest with four or two decimals. Any exception is logged and null is
    /// returned.
    /// </summary>
    public string GetMessage()
    {
      try
      {
        System.Text.StringBuilder objSB = new System.Text.StringBuilder();
        // The record starts with the identifier, then time, exchange, segment and common token.
        objSB.Append(this.MessageIdentifier);
        objSB.Append("|");
        objSB.Append(this.Time);
        objSB.Append("|");
        objSB.Append(this.Exchange);
        objSB.Append("|");
        objSB.Append(this.Segment);
        objSB.Append("|");
        objSB.Append(this.CommonToken);
        objSB.Append("|");
        // These two extra separators leave two empty fields between the common token and the
        // volume.
        objSB.Append("|");
        objSB.Append("|");
        objSB.Append(this.VolumeTradedToday);
        objSB.Append("|");
        objSB.Append(this.LastTradePrice);
        objSB.Append("|");

        // Turns the formatted last trade price back into scaled units and subtracts the raw close
        // price. At locator 2, "1234.50" gives 123450; with ClosePrice 120000 the change is 3450,
        // printed as "34.50". The cast to int drops any fraction.
        int NetChange = 0;
        if (this.DecimalLocator == 4)
          NetChange = (int)(Convert.ToDecimal(this.LastTradePrice) * 10000M - ClosePrice);
        else
          NetChange = (int)(Convert.ToDecimal(this.LastTradePrice) * 100M - ClosePrice);

        // With no positive volume today the change is forced to zero, so the percentage below is
        // zero too.
        if (this.VolumeTradedToday <= 0)
          NetChange = 0;

        double NetChangePercentage = 0;
        // Skipped when the close price is not positive, so the percentage stays 0 and no division
        // by zero occurs. Example: NetChange 2500 and ClosePrice 100000 give (25 / 100000) * 10000
        // = 2.5, printed as "2.50".
        if (ClosePrice > 0)
        {
          NetChangePercentage = ((NetChange / 100.0) / ClosePrice) * 100 * 100;
        }

        // Together with the separator after the last trade price, this leaves one empty field
        // before the net change.
        objSB.Append("|");

        // Both branches write the same fields in the same order and differ in scale and decimal
        // places. Only the two-decimal branch adds the segment 1 tail.
        if (this.DecimalLocator == 4)
        {
          objSB.Append(Convert.ToDecimal(NetChange / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(NetChangePercentage.ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.LastTradeQty);
          objSB.Append("|");
          objSB.Append(this.LastTradeTime);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.AvgTradePrice / 10000M).ToString("0.0000"));
          objSB.Append("|");
          // Ten depth levels follow, each written as quantity, price and order count.
          objSB.Append(this.Quantity1);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price1 / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders1);
          objSB.Append("|");
          objSB.Append(this.Quantity2);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price2 / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders2);
          objSB.Append("|");
          objSB.Append(this.Quantity3);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price3 / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders3);
          objSB.Append("|");
          objSB.Append(this.Quantity4);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price4 / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders4);
          objSB.Append("|");
          objSB.Append(this.Quantity5);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price5 / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders5);
          objSB.Append("|");
          objSB.Append(this.Quantity6);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price6 / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders6);
          objSB.Append("|");
          objSB.Append(this.Quantity7);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price7 / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders7);
          objSB.Append("|");
          objSB.Append(this.Quantity8);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price8 / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders8);
          objSB.Append("|");
          objSB.Append(this.Quantity9);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price9 / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders9);
          objSB.Append("|");
          objSB.Append(this.Quantity10);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price10 / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders10);
          objSB.Append("|");
          objSB.Append(this.TotalBuyQty);
          objSB.Append("|");
          objSB.Append(this.TotalSellQty);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.ClosePrice / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.OpenPrice / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.HighPrice / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.LowPrice / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Low52 / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.High52 / 10000M).ToString("0.0000"));

          objSB.Append("|");
          decimal decValue = 0;
          // The flag check ignores case. 'c' keeps the value, 'l' divides it by 100, and any other
          // flag divides it by 10,000,000. For example, VALUETRADEDTODAY 5000000 with 'l' gives
          // 50000.
          if ((Convert.ToString(this.TrdValueFlg).ToLower() == "c"))
            decValue = this.VALUETRADEDTODAY;
          else if ((Convert.ToString(this.TrdValueFlg).ToLower() == "l"))
            decValue = (this.VALUETRADEDTODAY) / 100M;
          else
            decValue = (this.VALUETRADEDTODAY) / 10000000M;

          // In the four-decimal layout the scaled value is then multiplied by 10000 before
          // printing, so the 'l' example above prints "500000000.0000".
          decValue = decValue * 10000;
          objSB.Append(decValue.ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(this.NUMBEROFTRADESTODAY);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.UPPERCIRCUIT / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.LOWERCIRCUIT / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.BuyAvgPrice / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.SellAvgPrice / 10000M).ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(this.LastUpdateTime);
          objSB.Append("|");

          // The traded value has its own scaling in this branch: 'c' multiplies by 100, 'l' keeps
          // the value, and any other flag divides by 100000. No extra multiply follows.
          decValue = 0;
          if ((Convert.ToString(this.TrdValueFlg).ToLower() == "c"))
            decValue = (this.TotalTradedValue) * 100M;
          else if ((Convert.ToString(this.TrdValueFlg).ToLower() == "l"))
            decValue = this.TotalTradedValue;
          else
            decValue = (this.TotalTradedValue) / 100000M;

          objSB.Append(decValue.ToString("0.0000"));
          objSB.Append("|");
          objSB.Append(this.DailyPriceRange);
          objSB.Append("|");
          objSB.Append(this.OpenInterest);
          objSB.Append("|");
          objSB.Append(this.CA);
        }
        else
        {
          // Prices here are divided by 100 and printed with two decimals.
          objSB.Append(Convert.ToDecimal(NetChange / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(NetChangePercentage.ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.LastTradeQty);
          objSB.Append("|");
          objSB.Append(this.LastTradeTime);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.AvgTradePrice / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.Quantity1);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price1 / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders1);
          objSB.Append("|");
          objSB.Append(this.Quantity2);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price2 / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders2);
          objSB.Append("|");
          objSB.Append(this.Quantity3);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price3 / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders3);
          objSB.Append("|");
          objSB.Append(this.Quantity4);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price4 / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders4);
          objSB.Append("|");
          objSB.Append(this.Quantity5);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price5 / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders5);
          objSB.Append("|");
          objSB.Append(this.Quantity6);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price6 / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders6);
          objSB.Append("|");
          objSB.Append(this.Quantity7);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price7 / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders7);
          objSB.Append("|");
          objSB.Append(this.Quantity8);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price8 / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders8);
          objSB.Append("|");
          objSB.Append(this.Quantity9);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price9 / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders9);
          objSB.Append("|");
          objSB.Append(this.Quantity10);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Price10 / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.NumberOfOrders10);
          objSB.Append("|");
          objSB.Append(this.TotalBuyQty);
          objSB.Append("|");
          objSB.Append(this.TotalSellQty);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.ClosePrice / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.OpenPrice / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.HighPrice / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.LowPrice / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.Low52 / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.High52 / 100M).ToString("0.00"));

          objSB.Append("|");
          // Same flag rule as in the four-decimal branch, but the result is printed as it is,
          // without the extra multiply.
          decimal decValue = 0;
          if ((Convert.ToString(this.TrdValueFlg).ToLower() == "c"))
            decValue = this.VALUETRADEDTODAY;
          else if ((Convert.ToString(this.TrdValueFlg).ToLower() == "l"))
            decValue = (this.VALUETRADEDTODAY) / 100M;
          else
            decValue = (this.VALUETRADEDTODAY) / 10000000M;
          objSB.Append(decValue.ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.NUMBEROFTRADESTODAY);
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.UPPERCIRCUIT / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.LOWERCIRCUIT / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.BuyAvgPrice / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(Convert.ToDecimal(this.SellAvgPrice / 100M).ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.LastUpdateTime);
          objSB.Append("|");

          // Here the traded value follows the same flag rule as the value traded today. Both come
          // from stObj.Value, so both fields print the same number.
          decValue = 0;
          if ((Convert.ToString(this.TrdValueFlg).ToLower() == "c"))
            decValue = (this.TotalTradedValue);
          else if ((Convert.ToString(this.TrdValueFlg).ToLower() == "l"))
            decValue = (this.TotalTradedValue) / 100M;
          else
            decValue = (this.TotalTradedValue) / 10000000M;
          objSB.Append(decValue.ToString("0.00"));
          objSB.Append("|");
          objSB.Append(this.DailyPriceRange);
          objSB.Append("|");
          objSB.Append(this.OpenInterest);
          objSB.Append("|");
          objSB.Append(this.CA);
          if (this.Segment == 1)
          {
            objSB.Append("|");
            objSB.Append("|");
            objSB.Append("|");
            objSB.Append(Indicative_Equilbrium_Qty + "@" + Indicative_Equilbrium_Price);
          }
        }
        return objSB.ToString();
      }
      catch (Exception ex)
      {
        Global.WriteToLogFile("Error while GetMarketPictureMessage : " + ex.Message);
      }
      // Reached only after an exception has been logged, so callers receive null instead of a
      // partial record.
      return null;
    }
  }
}
