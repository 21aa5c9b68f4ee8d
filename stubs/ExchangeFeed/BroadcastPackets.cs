// Stand-in for the exchange's side of the multicast broadcast: writes the packets that
// BSEINXDirectController decodes, in the byte layout written down in 018_BSEINXDirectController
// (BroadcastLayout: the header and message types; each decoder's comment: its record layout).
using System;
using System.IO;
using System.Text;
using BSEINXDirectController;
using DirectMessageController;

namespace ExchangeFeed
{
    /// <summary>
    /// Turns broadcast records into UDP packet bytes through one BinaryWriter, which writes
    /// multi-byte numbers little-endian. Pack writes the header first: the message type, two zero
    /// Int32s, a zero UInt16, and the time's hour, minute, second and millisecond as Int16s. Two
    /// zero Int16s and the record count, cast to Int16, follow. Pack then hands the writer to a
    /// callback that appends the records. The market picture always writes PRICE_POINTS levels per
    /// side, filling missing or null levels with a new PricePoint. An index id is ASCII, cut or
    /// zero-padded to INDEX_ID_LENGTH, and the time packet is the header alone.
    /// </summary>
    public static class BroadcastPackets
    {
        public static byte[] Pack(Int32 pintMessageType, DateTime pdtTime, int pintNoOfRecs, Action<BinaryWriter> pobjWriteRecords)
        {
            MemoryStream lobjStream = new MemoryStream();
            BinaryWriter lobjWriter = new BinaryWriter(lobjStream);
            lobjWriter.Write(pintMessageType);
            lobjWriter.Write(0);
            lobjWriter.Write(0);
            lobjWriter.Write((UInt16)0);
            lobjWriter.Write((Int16)pdtTime.Hour);
            lobjWriter.Write((Int16)pdtTime.Minute);
            lobjWriter.Write((Int16)pdtTime.Second);
            lobjWriter.Write((Int16)pdtTime.Millisecond);
            lobjWriter.Write((Int16)0);
            lobjWriter.Write((Int16)0);
            lobjWriter.Write((Int16)pintNoOfRecs);
            if (pobjWriteRecords != null)
            {
                pobjWriteRecords(lobjWriter);
            }
            lobjWriter.Flush();
            return lobjStream.ToArray();
        }

        /// <summary>
        /// A market picture packet (DirectMarketPictureBCast's layout); pintMessageType is
        /// MARKET_PICTURE_BCAST or MARKET_PICTURE_SPREAD_BCAST. Missing price points go out as zero levels.
        /// </summary>
        public static byte[] MarketPicture(Int32 pintMessageType, DateTime pdtTime, params DirectMarketPictureBCastBase.SubStructure[] pobjRecords)
        {
            return Pack(pintMessageType, pdtTime, pobjRecords.Length, delegate(BinaryWriter lobjWriter)
            {
                foreach (DirectMarketPictureBCastBase.SubStructure lobjRecord in pobjRecords)
                {
                    lobjWriter.Write(lobjRecord.InstrumentCode);
                    lobjWriter.Write(lobjRecord.NoofTrades);
                    lobjWriter.Write(lobjRecord.Volume);
                    lobjWriter.Write(lobjRecord.Value);
                    lobjWriter.Write((byte)lobjRecord.TradeValueFlag);
                    lobjWriter.Write((byte)lobjRecord.Trend);
                    lobjWriter.Write((byte)lobjRecord.LTP_Hour);
                    lobjWriter.Write((byte)lobjRecord.LTP_Miniute);
                    lobjWriter.Write((byte)lobjRecord.LTP_Second);
                    lobjWriter.Write(lobjRecord.LastTradeQty);
                    lobjWriter.Write(lobjRecord.LTP);
                    lobjWriter.Write(lobjRecord.OpenRate);
                    lobjWriter.Write(lobjRecord.PreviousCloseRate);
                    lobjWriter.Write(lobjRecord.HighRate);
                    lobjWriter.Write(lobjRecord.LowRate);
                    lobjWriter.Write(lobjRecord.Indicative_Equilbrium_Price);
                    lobjWriter.Write(lobjRecord.Indicative_Equilbrium_Qty);
                    lobjWriter.Write(lobjRecord.TotalBidQty);
                    lobjWriter.Write(lobjRecord.TotalOfferQty);
                    lobjWriter.Write(lobjRecord.LowerCircuitLimit);
                    lobjWriter.Write(lobjRecord.UpperCircuitLimit);
                    lobjWriter.Write(lobjRecord.WeightedAverage);
                    lobjWriter.Write(lobjRecord.OpenInterestQty);
                    lobjWriter.Write((Int16)lobjRecord.DecimalLocator);
                    WritePricePoints(lobjWriter, lobjRecord.BuyPricePoints);
                    WritePricePoints(lobjWriter, lobjRecord.SellPricePoints);
                }
            });
        }

        private static void WritePricePoints(BinaryWriter pobjWriter, DirectMarketPictureBCastBase.PricePoint[] pobjPricePoints)
        {
            for (int i = 0; i < BroadcastLayout.PRICE_POINTS; i++)
            {
                DirectMarketPictureBCastBase.PricePoint lobjPricePoint = (pobjPricePoints != null && i < pobjPricePoints.Length && pobjPricePoints[i] != null) ? pobjPricePoints[i] : new DirectMarketPictureBCastBase.PricePoint();
                pobjWriter.Write(lobjPricePoint.BestBidRate);
                pobjWriter.Write(lobjPricePoint.TotalBidQty);
                pobjWriter.Write(lobjPricePoint.NoOfBid);
            }
        }

        public static byte[] OpenInterest(DateTime pdtTime, params OpenIntrestBCastBase.OpenInterestDetail[] pobjRecords)
        {
            return Pack(BroadcastLayout.OPEN_INTEREST_BCAST, pdtTime, pobjRecords.Length, delegate(BinaryWriter lobjWriter)
            {
                foreach (OpenIntrestBCastBase.OpenInterestDetail lobjDetail in pobjRecords)
                {
                    lobjWriter.Write(lobjDetail.InstrumentId);
                    lobjWriter.Write(lobjDetail.OpenInterestQty);
                }
            });
        }

        public static byte[] RBIReferenceRate(DateTime pdtTime, params RBIReferenceRateBase.SubStructure[] pobjRecords)
        {
            return Pack(BroadcastLayout.RBI_REFERENCE_RATE_BCAST, pdtTime, pobjRecords.Length, delegate(BinaryWriter lobjWriter)
            {
                foreach (RBIReferenceRateBase.SubStructure lobjRecord in pobjRecords)
                {
                    lobjWriter.Write(lobjRecord.UnderlyingAssetID);
                    lobjWriter.Write(lobjRecord.RBIRate);
                }
            });
        }

        public static byte[] Index(DateTime pdtTime, params SensexBCastBase.SubStructure[] pobjRecords)
        {
            return Pack(BroadcastLayout.INDEX_BCAST, pdtTime, pobjRecords.Length, delegate(BinaryWriter lobjWriter)
            {
                foreach (SensexBCastBase.SubStructure lobjRecord in pobjRecords)
                {
                    lobjWriter.Write(lobjRecord.IndexCode);
                    lobjWriter.Write(lobjRecord.IndexHigh);
                    lobjWriter.Write(lobjRecord.IndexLow);
                    lobjWriter.Write(lobjRecord.IndexOpen);
                    lobjWriter.Write(lobjRecord.IndexClose);
                    lobjWriter.Write(lobjRecord.IndexValue);
                    byte[] lobjIndexId = new byte[BroadcastLayout.INDEX_ID_LENGTH];
                    Encoding.ASCII.GetBytes(lobjRecord.IndexId ?? "", 0, Math.Min((lobjRecord.IndexId ?? "").Length, BroadcastLayout.INDEX_ID_LENGTH), lobjIndexId, 0);
                    lobjWriter.Write(lobjIndexId);
                }
            });
        }

        /// <summary>The exchange time packet (TIME_BCAST): the header alone.</summary>
        public static byte[] Time(DateTime pdtTime)
        {
            return Pack(BroadcastLayout.TIME_BCAST, pdtTime, 0, null);
        }
    }
}
