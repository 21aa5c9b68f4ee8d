/*
 * Checks a running DirectController process end to end through the shared fixture. Each test
 * connects loopback FeedClients under its own names and sends pipe-delimited subscription
 * commands. It then feeds binary broadcast packets built by BroadcastPackets and checks the
 * pipe-delimited lines that WaitFor returns. The helpers build records with fixed depth and the
 * fixed Tick, so every decoded line is stamped 9:15:0.0. The last test uses no socket: it decodes
 * a spread packet in process through BSEINXDirectController and the two message beans. Because of
 * the xUnit collection, these tests share one fixture instance and do not run in parallel with
 * each other.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using BSEINXDirectController;
using DirectMessageController;
using ExchangeFeed;
using Xunit;

namespace DirectController.Tests
{
    /// <summary>
    /// Each job runs against one DirectController process: loopback clients send what the front
    /// end sends, and the test sends feed packets in BSEINXDirectController's layout.
    /// </summary>
    [Collection("DirectController")]
    public class DirectControllerTests
    {
        /// <summary>
        /// Every packet carries this time, so field 1 of the expected lines reads 9:15:0.0, and 74
        /// lines read 9:15:0.0 as well.
        /// </summary>
        private static readonly DateTime Tick = new DateTime(2026, 1, 2, 9, 15, 0);
        /// <summary>
        /// Shared by every test in the collection. Each test uses its own client names and
        /// instrument codes, so one test's subscriptions do not match another's lines.
        /// </summary>
        private readonly DirectControllerFixture mobjFeed;

        public DirectControllerTests(DirectControllerFixture pobjFixture)
        {
            mobjFeed = pobjFixture;
        }

        /// <summary>
        /// Builds one record whose prices are integers scaled by DecimalLocator. There are five
        /// depth levels: bids step down by 5 from the LTP and asks step up by 5. With LTP 10550,
        /// bids are 10545, 10540 and so on with quantities 10, 20 and so on, and asks start at
        /// 10555 with quantities 20, 40 and so on. The previous close of 10000 reads as 100.00 with
        /// two decimals, so LTP 30000 gives a change of 200.00.
        /// </summary>
        private static DirectMarketPictureBCastBase.SubStructure Picture(long plngCode, int pintLtp, int pintDecimalLocator = 2)
        {
            DirectMarketPictureBCastBase.SubStructure lobjRecord = new DirectMarketPictureBCastBase.SubStructure();
            lobjRecord.InstrumentCode = plngCode;
            lobjRecord.DecimalLocator = pintDecimalLocator;
            lobjRecord.LTP = pintLtp;
            lobjRecord.Volume = 1500;
            lobjRecord.PreviousCloseRate = 10000;
            lobjRecord.NoOfPricePoints = 5;
            for (int i = 0; i < 5; i++)
            {
                lobjRecord.BuyPricePoints[i] = new DirectMarketPictureBCastBase.PricePoint { BestBidRate = pintLtp - 5 * (i + 1), TotalBidQty = 10 * (i + 1), NoOfBid = i + 1 };
                lobjRecord.SellPricePoints[i] = new DirectMarketPictureBCastBase.PricePoint { BestBidRate = pintLtp + 5 * (i + 1), TotalBidQty = 20 * (i + 1), NoOfBid = i + 1 };
            }
            return lobjRecord;
        }

        /// <summary>
        /// One MARKET_PICTURE_BCAST packet with one record per code, all with the same LTP. A
        /// single packet can therefore carry a subscribed code and an unsubscribed one.
        /// </summary>
        private static byte[] Mbp(int pintLtp, params long[] plngCodes)
        {
            return BroadcastPackets.MarketPicture(BroadcastLayout.MARKET_PICTURE_BCAST, Tick, plngCodes.Select(c => Picture(c, pintLtp)).ToArray());
        }

        /// <summary>
        /// The same records under the spread message code.
        /// </summary>
        private static byte[] Spread(int pintLtp, params long[] plngCodes)
        {
            return BroadcastPackets.MarketPicture(BroadcastLayout.MARKET_PICTURE_SPREAD_BCAST, Tick, plngCodes.Select(c => Picture(c, pintLtp)).ToArray());
        }

        /// <summary>
        /// IndexValue 2050075 against close 2000000 shows as 20500.75 with a change of 500.75 in
        /// the asserted 69 and 72 lines.
        /// </summary>
        private static byte[] Index(params int[] pintCodes)
        {
            return BroadcastPackets.Index(Tick, pintCodes.Select(c => new SensexBCastBase.SubStructure { IndexCode = c, IndexId = "INDEX" + c, IndexValue = 2050075, IndexOpen = 2010000, IndexHigh = 2060000, IndexLow = 2005000, IndexClose = 2000000 }).ToArray());
        }

        /// <summary>A line with this id whose fields hold the given values (field number, value, ...).</summary>
        private static Predicate<string> Line(string pstrId, params object[] pobjFields)
        {
            // Splits on '|', requires field 0 to equal the id, and compares the listed fields as
            // exact strings. A line with too few fields fails the match instead of throwing. For
            // example, Line("61", 4, "101", 8, "300") matches a 61 line whose field 4 is 101 and
            // field 8 is 300.
            return l =>
            {
                string[] lstrFields = l.Split('|');
                if (lstrFields[0] != pstrId) return false;
                // The arguments alternate between an int field index and a string expected value,
                // hence the step of 2 and the two casts.
                for (int i = 0; i < pobjFields.Length; i += 2)
                    if (lstrFields.Length <= (int)pobjFields[i] || lstrFields[(int)pobjFields[i]] != (string)pobjFields[i + 1]) return false;
                return true;
            };
        }

        [Fact]
        public void MarketPicture_GoesToItsSubscribersUntilClosed()
        {
            using (FeedClient lobjOther = mobjFeed.Connect("MBP-B"))
            using (FeedClient lobjClient = mobjFeed.Connect("MBP-A"))
            {
                // MBP-B holds script 109 (feed code 1009) for the whole test, so the last step can
                // show that 101 never reached it. In "109^5^3^1009^0", the code 1009 is matched
                // against the feed and 109 comes back in field 4, with 5 and 3 echoed in fields 2
                // and 3.
                lobjOther.Send("OPENMBP|user|MBP-B|109^5^3^1009^0");
                lobjOther.WaitFor(Line("60", 4, "109"), () => mobjFeed.Feed(Mbp(10550, 1009)));

                // OPENMBP asks for 60 lines and OPEN asks for 61 lines for the same script, so one
                // packet yields both.
                lobjClient.Send("OPENMBP|user|MBP-A|101^5^3^1001^0");
                lobjClient.Send("OPEN|user|MBP-A|1|101^5^3^1001^0");
                lobjClient.WaitFor(Line("61", 4, "101"), () => mobjFeed.Feed(Mbp(10550, 1001)));
                // The 61 line shows 30000 as 300 with no trailing zeros, while the 60 line shows
                // 300.00 and a change of 200.00 from the close of 100.00.
                List<string> lobjLines = lobjClient.WaitFor(Line("61", 4, "101", 8, "300"), () => mobjFeed.Feed(Mbp(30000, 1001)));
                // Exactly one 60 line per packet, so neither subscription duplicates delivery.
                Assert.Single(lobjLines, Line("60", 4, "101", 8, "300.00"));
                Assert.StartsWith("60|9:15:0.0|5|3|101|||1500|300.00||200.00|200.00|", lobjLines.Find(Line("60", 8, "300.00")));
                Assert.StartsWith("61|9:15:0.0|5|3|101|0|1001|1500|300| |", lobjLines.Last());
                // 128.14 * 100 lies just below 12814 as a double: the change from 100.00 is still 28.14.
                lobjLines = lobjClient.WaitFor(Line("61", 4, "101", 8, "128.14"), () => mobjFeed.Feed(Mbp(12814, 1001)));
                Assert.Contains(lobjLines, Line("60", 4, "101", 10, "28.14"));
                Assert.StartsWith("61|9:15:0.0|5|3|101|0|1001|1500|128.14| |28.14|28.14|", lobjLines.Last());

                // Both subscriptions for 101 are ended, one with CLOSEMBP and one with Remove.
                // Opening 108 gives a line to wait for, so the next packet, which carries both
                // 1001 and 1008, is known to have been processed when 101's absence is checked.
                lobjClient.Send("CLOSEMBP|user|MBP-A|101^5^3^1001^0");
                lobjClient.Send("Remove|user|MBP-A|1|101^5^3^1001^0");
                lobjClient.Send("OPENMBP|user|MBP-A|108^5^3^1008^0");
                lobjClient.WaitFor(Line("60", 4, "108"), () => mobjFeed.Feed(Mbp(10550, 1008)));
                lobjLines = lobjClient.WaitFor(Line("60", 4, "108", 8, "400.00"), () => mobjFeed.Feed(Mbp(40000, 1001, 1008)));
                Assert.DoesNotContain(lobjLines, Line("60", 4, "101"));
                Assert.DoesNotContain(lobjLines, Line("61", 4, "101"));

                // The other client still gets its own script and never received 101 in any field-4
                // position.
                lobjLines = lobjOther.WaitFor(Line("60", 4, "109", 8, "500.00"), () => mobjFeed.Feed(Mbp(50000, 1009)));
                Assert.DoesNotContain(lobjLines, l => l.Split('|').Length > 4 && l.Split('|')[4] == "101");
            }
        }

        [Fact]
        public void SpreadMarketPicture_GoesToItsSubscribersUntilClosed()
        {
            using (FeedClient lobjClient = mobjFeed.Connect("SPREAD-A"))
            {
                lobjClient.Send("OPENMBP|user|SPREAD-A|501^5^3^5001^0");
                lobjClient.Send("OPEN|user|SPREAD-A|1|501^5^3^5001^0");
                // A spread price of 125 with two decimals reads 1.25.
                List<string> lobjLines = lobjClient.WaitFor(Line("61", 4, "501", 6, "5001"), () => mobjFeed.Feed(Spread(125, 5001)));
                Assert.Contains(lobjLines, Line("60", 4, "501", 8, "1.25"));

                // Here the watch subscription is ended with CLOSE rather than Remove.
                lobjClient.Send("CLOSEMBP|user|SPREAD-A|501^5^3^5001^0");
                lobjClient.Send("CLOSE|user|SPREAD-A|1|501^5^3^5001^0");
                lobjClient.Send("OPENMBP|user|SPREAD-A|508^5^3^5008^0");
                lobjClient.WaitFor(Line("60", 4, "508"), () => mobjFeed.Feed(Spread(125, 5008)));
                lobjLines = lobjClient.WaitFor(Line("60", 4, "508", 8, "2.50"), () => mobjFeed.Feed(Spread(250, 5001, 5008)));
                Assert.DoesNotContain(lobjLines, l => l.Split('|').Length > 4 && l.Split('|')[4] == "501");
            }
        }

        [Fact]
        public void OpenInterest_GoesToMarketPictureSubscribersOnly()
        {
            using (FeedClient lobjWatch = mobjFeed.Connect("OI-WATCH"))
            using (FeedClient lobjClient = mobjFeed.Connect("OI-MBP"))
            {
                // The same script is watched by one client with OPEN and by the other with OPENMBP
                // only.
                lobjWatch.Send("OPEN|user|OI-WATCH|1|111^5^3^1101^0");
                lobjClient.Send("OPENMBP|user|OI-MBP|111^5^3^1101^0");
                byte[] lobjOpenInterest = BroadcastPackets.OpenInterest(Tick, new OpenIntrestBCastBase.OpenInterestDetail { InstrumentId = 1101, OpenInterestQty = 1250 });
                // Open interest 1250 for feed code 1101 comes back under script 111 as a 70 line.
                Assert.Contains("70||5|3|111|1250|", lobjClient.WaitFor(Line("70", 4, "111"), () => mobjFeed.Feed(lobjOpenInterest)));

                // The open-interest packet is fed before a market picture. Waiting for the
                // watcher's 61 line at 600 therefore proves the open-interest packet was already
                // handled, and no 70 line reached the watch-only client.
                List<string> lobjLines = lobjWatch.WaitFor(Line("61", 6, "1101", 8, "600"), () => { mobjFeed.Feed(lobjOpenInterest); mobjFeed.Feed(Mbp(60000, 1101)); });
                Assert.DoesNotContain(lobjLines, Line("70"));
            }
        }

        [Fact]
        public void ReferenceRateAndExchangeTime_GoToEveryConnectedClient()
        {
            using (FeedClient lobjFirst = mobjFeed.Connect("ALL-1"))
            using (FeedClient lobjSecond = mobjFeed.Connect("ALL-2"))
            {
                // Neither client subscribes to anything, so these lines are broadcast to every
                // connection. An RBIRate of 835000 reads 83.5 for underlying 600.
                Action lobjFeedBoth = () =>
                {
                    mobjFeed.Feed(BroadcastPackets.RBIReferenceRate(Tick, new RBIReferenceRateBase.SubStructure { UnderlyingAssetID = 600, RBIRate = 835000 }));
                    mobjFeed.Feed(BroadcastPackets.Time(Tick));
                };
                foreach (FeedClient lobjClient in new[] { lobjFirst, lobjSecond })
                {
                    // The packets are fed again for each client's wait.
                    List<string> lobjLines = lobjClient.WaitFor(Line("74"), lobjFeedBoth);
                    Assert.Contains("74|9:15:0.0|99|3|", lobjLines);
                    // The 69 line may arrive before or after the 74 line that ends the first wait,
                    // so both batches are searched.
                    Assert.Contains("69|600|83.5|0|9:15:0.0|", lobjLines.Concat(lobjClient.WaitFor(Line("69", 1, "600"), lobjFeedBoth)));
                }
            }
        }

        [Fact]
        public void Index_ConciseToItsSubscribers_FullToEveryClientWhileOpen()
        {
            using (FeedClient lobjConcise = mobjFeed.Connect("INDEX-C"))
            using (FeedClient lobjClient = mobjFeed.Connect("INDEX-F"))
            {
                // A concise subscription to index code 1 gives 69 lines for that code only.
                lobjConcise.Send("OPENCONCISEINDEX|user|INDEX-C|1^5^3^1^0");
                Assert.Contains("69|1|20500.75|500.75|9:15:0.0|", lobjConcise.WaitFor(Line("69", 1, "1"), () => mobjFeed.Feed(Index(1))));

                lobjClient.Send("OPENINDEX|user|INDEX-F");
                // After OPENINDEX, full 72 lines for the index follow.
                Assert.Contains("72||||INDEX1|20500.75|20600|20050|20100|20000|500.75|0|0|0|", lobjClient.WaitFor(Line("72", 4, "INDEX1"), () => mobjFeed.Feed(Index(1))));
                // The concise client also receives 72 lines while INDEX-F's full subscription is
                // open.
                lobjConcise.WaitFor(Line("72", 4, "INDEX1"), () => mobjFeed.Feed(Index(1)));

                lobjClient.Send("CLOSEINDEX|user|INDEX-F");
                lobjClient.Send("OPENCONCISEINDEX|user|INDEX-F|2^5^3^2^0");
                // The first wait only confirms that CLOSEINDEX and the new concise subscription
                // took effect. Only the second batch is checked, for having no 72 lines and no
                // code-1 line, since this client never opened code 1.
                List<string> lobjLines = lobjClient.WaitFor(Line("69", 1, "2"), () => mobjFeed.Feed(Index(1, 2)));
                lobjLines = lobjClient.WaitFor(Line("69", 1, "2"), () => mobjFeed.Feed(Index(1, 2)));
                Assert.DoesNotContain(lobjLines, Line("72"));
                Assert.DoesNotContain(lobjLines, Line("69", 1, "1"));
            }
        }

        [Fact]
        public void Disconnect_StopsAllDeliveryToThatClient()
        {
            using (FeedClient lobjOther = mobjFeed.Connect("DISC-B"))
            using (FeedClient lobjClient = mobjFeed.Connect("DISC-A"))
            {
                lobjClient.Send("OPENMBP|user|DISC-A|121^5^3^1201^0");
                lobjOther.Send("OPENMBP|user|DISC-B|121^5^3^1201^0");
                lobjClient.WaitFor(Line("60", 4, "121"), () => mobjFeed.Feed(Mbp(10550, 1201)));
                lobjOther.WaitFor(Line("60", 4, "121"), () => mobjFeed.Feed(Mbp(10550, 1201)));

                lobjClient.Send("Disconnect|user|DISC-A");
                // Discards whatever reached the client before the disconnect took effect.
                lobjClient.Drain(300);
                Action lobjFeedBoth = () => { mobjFeed.Feed(Mbp(70000, 1201)); mobjFeed.Feed(BroadcastPackets.Time(Tick)); };
                // Time lines go to every connected client, so the other client's 74 line marks the
                // point where the disconnected one would also have received the picture and the
                // time.
                lobjOther.WaitFor(Line("74"), lobjFeedBoth);
                Assert.Empty(lobjClient.Drain(300));
            }
        }

        [Fact]
        public void ScriptOfAnotherExchangeOrMarket_IsIgnored()
        {
            using (FeedClient lobjClient = mobjFeed.Connect("OTHER-A"))
            {
                // Two scripts joined by '~' for feed code 1301, differing from the accepted 5^3
                // pair in the second or third field. Neither produces output.
                lobjClient.Send("OPENMBP|user|OTHER-A|131^1^3^1301^0~131^5^1^1301^0");
                lobjClient.Send("OPENMBP|user|OTHER-A|138^5^3^1308^0");
                List<string> lobjLines = lobjClient.WaitFor(Line("60", 4, "138"), () => mobjFeed.Feed(Mbp(10550, 1301, 1308)));
                // Only the second batch is checked, and every line in it must belong to 138.
                lobjLines = lobjClient.WaitFor(Line("60", 4, "138", 8, "800.00"), () => mobjFeed.Feed(Mbp(80000, 1301, 1308)));
                Assert.All(lobjLines, l => Assert.Equal("138", l.Split('|')[4]));
            }
        }

        [Fact]
        public void DecodedCurrencyPicture_GivesTheBeanLinesWithFourDecimalsAndStampedFields()
        {
            // Built in process from loopback addresses, with no feed connection involved.
            BSEINXDirectController.BSEINXDirectController lobjController = BSEINXDirectController.BSEINXDirectController.GetInstance(IPAddress.Loopback, IPAddress.Loopback, 0, 3);
            // Registers feed code 1002 as script 102 so the decoded record has a subscription to
            // resolve against.
            lobjController.GetDataCollection.AddMarketWatchScriptCodeOpenMessage("K", 1002, "102^5^3^1002^0");
            List<MyEventArgs> lobjDecoded = new List<MyEventArgs>();
            lobjController.onMessageReceive += a => lobjDecoded.Add(a);
            // With four decimals, LTP 835250 reads 83.5250 and the close of 834500 reads 83.4500.
            // That gives a change of 0.0750 and 0.075 / 83.45 × 100 ≈ 0.09 percent, as asserted.
            // The bids 835245 and 835240 read 83.5245 and 83.5240.
            DirectMarketPictureBCastBase.SubStructure lobjRecord = Picture(1002, 835250, 4);
            lobjRecord.PreviousCloseRate = 834500;
            lobjRecord.TradeValueFlag = 'l';
            lobjRecord.Value = 6682;
            // The LTP time is carried as chars holding numbers, and shows as 9:30:6.
            lobjRecord.LTP_Hour = (char)9;
            lobjRecord.LTP_Miniute = (char)30;
            lobjRecord.LTP_Second = (char)6;

            // MessageProcess is called directly and raises exactly one onMessageReceive with the
            // decoded message and its type.
            new DirectMarketPictureSpreadBCast(lobjController).MessageProcess(BroadcastPackets.MarketPicture(BroadcastLayout.MARKET_PICTURE_SPREAD_BCAST, Tick, lobjRecord));

            MyEventArgs lobjArgs = Assert.Single(lobjDecoded);
            Assert.Equal("DirectMarketPictureSpreadBCast", lobjArgs.objMessageType.Name);
            MarketPictureMessageBean lobjPicture = new MarketPictureMessageBean();
            lobjPicture.FillMessage(lobjArgs.objMessage, lobjArgs.objMessageType);
            Assert.Equal(1002, lobjPicture.TOKEN);
            Assert.StartsWith("60|9:15:0.0|5|3|102|||1500|83.5250||0.0750|0.09|0|9:30:6|0.0000|10|83.5245|1|20|83.5240|2|", lobjPicture.GetMessage());
            MarketWatchMessageBean lobjWatch = new MarketWatchMessageBean();
            lobjWatch.FillMessage(lobjArgs.objMessage, lobjArgs.objMessageType);
            // The 61 line trims the LTP to 83.525 while the 60 line keeps four decimals.
            Assert.StartsWith("61|9:15:0.0|5|3|102|0|1002|1500|83.525| |", lobjWatch.GetMessage());
        }
    }
}
