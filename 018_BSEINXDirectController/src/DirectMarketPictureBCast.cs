using System;
using System.IO;
using DirectMessageController;

namespace BSEINXDirectController
{
    /// <summary>
    /// Decodes the market picture broadcast (MARKET_PICTURE_BCAST). Record layout, NoOfRecs times:
    ///   Int64 InstrumentCode, Int32 NoofTrades, Int32 Volume, Int32 Value,
    ///   Byte TradeValueFlag, Byte Trend, Byte LTP_Hour, Byte LTP_Miniute, Byte LTP_Second,
    ///   Int32 LastTradeQty, LTP, OpenRate, PreviousCloseRate, HighRate, LowRate,
    ///   Indicative_Equilbrium_Price, Indicative_Equilbrium_Qty, TotalBidQty, TotalOfferQty,
    ///   LowerCircuitLimit, UpperCircuitLimit, WeightedAverage, OpenInterestQty,
    ///   Int16 DecimalLocator (4 = four implied decimals),
    ///   PRICE_POINTS buy levels then PRICE_POINTS sell levels, each Int32 BestBidRate,
    ///   Int32 TotalBidQty, Int32 NoOfBid.
    /// Time, Source, Market and CommonCode are not on the wire: the header time, the exchange id,
    /// the market id and the common token a client subscribed with are stamped in.
    /// </summary>
    public class DirectMarketPictureBCast : DirectMarketPictureBCastBase
    {
        private BSEINXDirectController mobjController;

        public DirectMarketPictureBCast(BSEINXDirectController pobjController)
        {
            mobjController = pobjController;
        }

        public override void MessageProcess(byte[] pobjBytes)
        {
            try
            {
                BinaryReader lobjReader = new BinaryReader(new MemoryStream(pobjBytes));
                BroadcastHeader lobjHeader = BroadcastLayout.ReadHeader(lobjReader);
                MessageType = lobjHeader.MessageType;
                Hour = lobjHeader.Hour;
                Minute = lobjHeader.Minute;
                Second = lobjHeader.Second;
                Millisecond = lobjHeader.Millisecond;
                NoOfRecs = lobjHeader.NoOfRecs;

                for (int i = 0; i < NoOfRecs; i++)
                {
                    SubStructure lobjRecord = new SubStructure();
                    lobjRecord.InstrumentCode = lobjReader.ReadInt64();
                    lobjRecord.NoofTrades = lobjReader.ReadInt32();
                    lobjRecord.Volume = lobjReader.ReadInt32();
                    lobjRecord.Value = lobjReader.ReadInt32();
                    lobjRecord.TradeValueFlag = (char)lobjReader.ReadByte();
                    lobjRecord.Trend = (char)lobjReader.ReadByte();
                    lobjRecord.LTP_Hour = (char)lobjReader.ReadByte();
                    lobjRecord.LTP_Miniute = (char)lobjReader.ReadByte();
                    lobjRecord.LTP_Second = (char)lobjReader.ReadByte();
                    lobjRecord.LastTradeQty = lobjReader.ReadInt32();
                    lobjRecord.LTP = lobjReader.ReadInt32();
                    lobjRecord.OpenRate = lobjReader.ReadInt32();
                    lobjRecord.PreviousCloseRate = lobjReader.ReadInt32();
                    lobjRecord.HighRate = lobjReader.ReadInt32();
                    lobjRecord.LowRate = lobjReader.ReadInt32();
                    lobjRecord.Indicative_Equilbrium_Price = lobjReader.ReadInt32();
                    lobjRecord.Indicative_Equilbrium_Qty = lobjReader.ReadInt32();
                    lobjRecord.TotalBidQty = lobjReader.ReadInt32();
                    lobjRecord.TotalOfferQty = lobjReader.ReadInt32();
                    lobjRecord.LowerCircuitLimit = lobjReader.ReadInt32();
                    lobjRecord.UpperCircuitLimit = lobjReader.ReadInt32();
                    lobjRecord.WeightedAverage = lobjReader.ReadInt32();
                    lobjRecord.OpenInterestQty = lobjReader.ReadInt32();
                    lobjRecord.DecimalLocator = lobjReader.ReadInt16();
                    lobjRecord.NoOfPricePoints = BroadcastLayout.PRICE_POINTS;
                    for (int j = 0; j < 2 * BroadcastLayout.PRICE_POINTS; j++)
                    {
                        PricePoint lobjPricePoint = new PricePoint();
                        lobjPricePoint.BestBidRate = lobjReader.ReadInt32();
                        lobjPricePoint.TotalBidQty = lobjReader.ReadInt32();
                        lobjPricePoint.NoOfBid = lobjReader.ReadInt32();
                        if (j < BroadcastLayout.PRICE_POINTS)
                            lobjRecord.BuyPricePoints[j] = lobjPricePoint;
                        else
                            lobjRecord.SellPricePoints[j - BroadcastLayout.PRICE_POINTS] = lobjPricePoint;
                    }

                    lobjRecord.Time = TimeofBroadTick;
                    lobjRecord.ReservedField8 = TimeofBroadTick;
                    lobjRecord.Source = BSEINXDirectController.SOURCE;
                    lobjRecord.Market = mobjController.Market;
                    lobjRecord.CommonCode = mobjController.GetDataCollection.GetCommonToken(lobjRecord.InstrumentCode);
                    objSubStructure = lobjRecord;
                    mobjController.RaiseMessage(lobjRecord, GetType());
                }
            }
            catch (Exception ex)
            {
                Global.WriteToLogFile("Error In " + GetType().Name + " MessageProcess : " + ex.Message);
            }
        }
    }

    /// <summary>
    /// Decodes the spread contract market picture (MARKET_PICTURE_SPREAD_BCAST): the same record
    /// layout as DirectMarketPictureBCast, InstrumentCode being the spread contract's code.
    /// </summary>
    public class DirectMarketPictureSpreadBCast : DirectMarketPictureBCast
    {
        public DirectMarketPictureSpreadBCast(BSEINXDirectController pobjController)
            : base(pobjController)
        {
        }
    }
}
