using System;
using System.IO;

namespace BSEINXDirectController
{
    /// <summary>
    /// The byte layout of the exchange broadcast, shared by the decoders and the feed stand-in.
    /// One UDP datagram is one packet: a 28-byte header, then NoOfRecs records of the packet's
    /// message type. All integers are little-endian.
    ///   Header: Int32 MessageType, Int32 Reserved, Int32 Reserved, UInt16 Reserved,
    ///           Int16 Hour, Int16 Minute, Int16 Second, Int16 Millisecond,
    ///           Int16 Reserved, Int16 Reserved, Int16 NoOfRecs.
    /// Each decoder class writes down its record layout beside its MessageProcess; the feed
    /// stand-in's encoders (stubs/ExchangeFeed/BroadcastPackets.cs) write the same layout.
    /// </summary>
    public static class BroadcastLayout
    {
        public const Int32 TIME_BCAST = 1;
        public const Int32 MARKET_PICTURE_BCAST = 2;
        public const Int32 MARKET_PICTURE_SPREAD_BCAST = 3;
        public const Int32 OPEN_INTEREST_BCAST = 4;
        public const Int32 RBI_REFERENCE_RATE_BCAST = 5;
        public const Int32 INDEX_BCAST = 6;

        /// <summary>Depth levels a market picture record carries per side.</summary>
        public const Int16 PRICE_POINTS = 5;
        /// <summary>Width of the index name field (ASCII, padded with NULs).</summary>
        public const int INDEX_ID_LENGTH = 12;

        internal static BroadcastHeader ReadHeader(BinaryReader pobjReader)
        {
            BroadcastHeader lobjHeader = new BroadcastHeader();
            lobjHeader.MessageType = pobjReader.ReadInt32();
            pobjReader.ReadInt32();
            pobjReader.ReadInt32();
            pobjReader.ReadUInt16();
            lobjHeader.Hour = pobjReader.ReadInt16();
            lobjHeader.Minute = pobjReader.ReadInt16();
            lobjHeader.Second = pobjReader.ReadInt16();
            lobjHeader.Millisecond = pobjReader.ReadInt16();
            pobjReader.ReadInt16();
            pobjReader.ReadInt16();
            lobjHeader.NoOfRecs = pobjReader.ReadInt16();
            return lobjHeader;
        }
    }

    internal class BroadcastHeader
    {
        public Int32 MessageType;
        public Int16 Hour, Minute, Second, Millisecond, NoOfRecs;

        /// <summary>Not zero-padded, like DirectMarketPictureBCastBase.TimeofBroadTick: "9:5:3.7".</summary>
        public string Time
        {
            get { return Hour + ":" + Minute + ":" + Second + "." + Millisecond; }
        }
    }
}
