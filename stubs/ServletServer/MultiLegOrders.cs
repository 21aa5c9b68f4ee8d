// Stands in for the back office's multi-leg order servlet (AddMultiLegOrder), which keeps each
// order it is sent with all its legs, and its market-by-price servlet (GetMarketByPrice), which
// answers a contract's market picture: this stand-in is not fed by the exchange, so the picture
// carries the contract's ids and no prices.
using System.Collections.Generic;
using System.Linq;
using Constants;

namespace ServletServer
{
    public partial class Server
    {
        /// <summary>The multi-leg orders it holds, in order of arrival: the names and values of each.</summary>
        public readonly List<Dictionary<string, string>> MultiLegOrders = new List<Dictionary<string, string>>();

        private IEnumerable<string[]> AddMultiLegOrder(ServletRequest request)
        {
            var order = Fields(request);
            int legs = int.TryParse(request["TotalMultiLegOrders"], out int count) ? count : 0;
            if (legs < 2) return new[] { Failure("Minimum Two Leg Required.") };
            // The first leg's fields carry the plain names, leg n (from 2) the names followed by n.
            var missing = Enumerable.Range(1, legs).Where(n => string.IsNullOrEmpty(request[OrderBean.f_Token + (n == 1 ? "" : n.ToString())])).ToList();
            if (missing.Count > 0) return new[] { Failure("Leg " + missing[0] + " has no contract") };
            lock (MultiLegOrders)
            {
                MultiLegOrders.Add(order);
                return new[] { new[] { General.SUCCESS_FLAG, "Multi-leg order " + MultiLegOrders.Count + " added" } };
            }
        }

        /// <summary>Records 0-4 status and headers, record 5 the picture (37: best sell price, 22: best buy price).</summary>
        private IEnumerable<string[]> GetMarketByPrice(ServletRequest request)
        {
            var picture = Enumerable.Repeat("0", 40).ToArray();
            picture[0] = request["marketbypricetoken"];
            picture[1] = request["marketbypricesource"];
            picture[2] = request["marketbypricesegment"];
            return new[] { new[] { General.SUCCESS_FLAG, "ok" }, new[] { "" }, new[] { "" }, new[] { "" }, new[] { "" }, picture };
        }
    }
}
