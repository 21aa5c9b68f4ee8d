/*
 * Names the three servlets that read the arbitrage market watch and add or delete its tokens; each
 * value is a plain string constant.
 */
using System;

namespace Constants
{
	/// <summary>Market watch servlet names.</summary>
	public class MarketwatchConstants
	{
		public const string URL_DELETE_ARBITRAGE_MARKET_WATCH_TOKENS = "DeleteArbitrageMarketWatchTokens";
		public const string URL_GET_ARBITRAGE_MARKET_WATCH = "GetArbitrageMarketWatch";
		public const string URL_ADD_ARBITRAGE_MARKET_WATCH_TOKENS = "AddArbitrageMarketWatchTokens";
	}
}
