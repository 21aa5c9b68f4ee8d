// Stand-in for the exchange's UDP multicast broadcast that BSEINXDirectController decodes.
// It reads a text file of ticks and multicasts each tick as one packet in the byte layout that
// 018_BSEINXDirectController defines (written by BroadcastPackets beside this file), stamped with
// the current time. A tick line is a kind followed by Field=Value pairs named as the record's
// fields in 005 (DirectMarketPictureBCastBase.SubStructure, ...); a char field given a number
// holds that number (LTP_Hour=9), otherwise the letter (TradeValueFlag=c):
//   TIME
//   MBP|SPREAD InstrumentCode=.. LTP=.. ... Buy=rate x qty x orders,... Sell=...
//   OI InstrumentId=.. OpenInterestQty=..
//   RBI UnderlyingAssetID=.. RBIRate=..
//   INDEX IndexCode=.. IndexId=.. IndexValue=.. ...
// Blank lines and lines starting with # are skipped. The file is played in a loop, one tick
// every interval (milliseconds), until the program is stopped.
// Usage: ExchangeFeed <ticks file> <multicast group> <port> <interface ip> [interval ms]
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Reflection;
using System.Threading;
using BSEINXDirectController;
using DirectMessageController;

namespace ExchangeFeed
{
    class Program
    {
        static int Main(string[] args)
        {
            if (args.Length < 4)
            {
                Console.Error.WriteLine("Usage: ExchangeFeed <ticks file> <multicast group> <port> <interface ip> [interval ms]");
                return 1;
            }
            string[] lstrTicks = File.ReadAllLines(args[0]);
            IPEndPoint lobjGroup = new IPEndPoint(IPAddress.Parse(args[1]), int.Parse(args[2]));
            int lintInterval = args.Length > 4 ? int.Parse(args[4]) : 1000;

            UdpClient lobjSender = new UdpClient();
            lobjSender.Client.SetSocketOption(SocketOptionLevel.IP, SocketOptionName.MulticastInterface, IPAddress.Parse(args[3]).GetAddressBytes());
            lobjSender.MulticastLoopback = true;

            while (true)
            {
                foreach (string lstrTick in lstrTicks)
                {
                    if (lstrTick.Trim().Length == 0 || lstrTick.TrimStart().StartsWith("#"))
                        continue;
                    byte[] lobjPacket = GetPacket(lstrTick.Trim().Split(new char[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries));
                    lobjSender.Send(lobjPacket, lobjPacket.Length, lobjGroup);
                    Console.WriteLine("Sent " + lstrTick.Trim());
                    Thread.Sleep(lintInterval);
                }
            }
        }

        static byte[] GetPacket(string[] pstrTick)
        {
            DateTime ldtNow = DateTime.Now;
            switch (pstrTick[0].ToUpper())
            {
                case "TIME":
                    return BroadcastPackets.Time(ldtNow);
                case "MBP":
                    return BroadcastPackets.MarketPicture(BroadcastLayout.MARKET_PICTURE_BCAST, ldtNow, Fill(new DirectMarketPictureBCastBase.SubStructure(), pstrTick));
                case "SPREAD":
                    return BroadcastPackets.MarketPicture(BroadcastLayout.MARKET_PICTURE_SPREAD_BCAST, ldtNow, Fill(new DirectMarketPictureBCastBase.SubStructure(), pstrTick));
                case "OI":
                    return BroadcastPackets.OpenInterest(ldtNow, Fill(new OpenIntrestBCastBase.OpenInterestDetail(), pstrTick));
                case "RBI":
                    return BroadcastPackets.RBIReferenceRate(ldtNow, Fill(new RBIReferenceRateBase.SubStructure(), pstrTick));
                case "INDEX":
                    return BroadcastPackets.Index(ldtNow, Fill(new SensexBCastBase.SubStructure(), pstrTick));
            }
            throw new FormatException("Unknown tick kind: " + pstrTick[0]);
        }

        /// <summary>Sets each named public field of the record; Buy and Sell take depth levels.</summary>
        static T Fill<T>(T pobjRecord, string[] pstrTick)
        {
            for (int i = 1; i < pstrTick.Length; i++)
            {
                string[] lstrPair = pstrTick[i].Split(new char[] { '=' }, 2);
                if (lstrPair[0] == "Buy" || lstrPair[0] == "Sell")
                {
                    List<DirectMarketPictureBCastBase.PricePoint> lobjLevels = new List<DirectMarketPictureBCastBase.PricePoint>();
                    foreach (string lstrLevel in lstrPair[1].Split(','))
                    {
                        string[] lstrParts = lstrLevel.Split('x');
                        DirectMarketPictureBCastBase.PricePoint lobjLevel = new DirectMarketPictureBCastBase.PricePoint();
                        lobjLevel.BestBidRate = int.Parse(lstrParts[0]);
                        lobjLevel.TotalBidQty = int.Parse(lstrParts[1]);
                        lobjLevel.NoOfBid = int.Parse(lstrParts[2]);
                        lobjLevels.Add(lobjLevel);
                    }
                    typeof(T).GetField(lstrPair[0] + "PricePoints").SetValue(pobjRecord, lobjLevels.ToArray());
                    continue;
                }
                FieldInfo lobjField = typeof(T).GetField(lstrPair[0]);
                if (lobjField == null)
                    throw new FormatException("Unknown field " + lstrPair[0] + " in " + string.Join(" ", pstrTick));
                int lintNumber;
                if (lobjField.FieldType == typeof(char) && int.TryParse(lstrPair[1], out lintNumber))
                    lobjField.SetValue(pobjRecord, (char)lintNumber);
                else if (lobjField.FieldType == typeof(char))
                    lobjField.SetValue(pobjRecord, lstrPair[1].Length > 0 ? lstrPair[1][0] : '\0');
                else
                    lobjField.SetValue(pobjRecord, Convert.ChangeType(lstrPair[1], lobjField.FieldType, CultureInfo.InvariantCulture));
            }
            return pobjRecord;
        }
    }
}
