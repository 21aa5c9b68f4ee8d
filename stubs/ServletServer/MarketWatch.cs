// Stands in for the back-office servlets of the multi-leg market watch: the watch the front end
// loads (header, columns, security data, rows), the rows its scrip add screen adds and deletes,
// and the formulas of its formula builder (add, edit, pre-edit), which become formula columns of
// every watch. It keeps what it is sent; the security data it answers is the line 61 layout with
// the token, exchange and market and no prices (it is not fed by the exchange).
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Linq;
using System.Net;

namespace ServletServer
{
    public partial class Server
    {
        public class MarketWatchLeg { public int Id; public int RowState; public string Key; }

        public class MarketWatch
        {
            public int Id;
            public string Name;
            /// <summary>"name^exchange^market" of each leg, joined by ",".</summary>
            public string Legs;
            public List<List<MarketWatchLeg>> Rows = new List<List<MarketWatchLeg>>();
        }

        public class SavedFormula { public int Id; public string Name, Formula, RawFormula, BackOfficeId; public int NoOfLegs, RowState; }

        /// <summary>The watches by id; a watch asked for that isn't here is made with the legs of MarketWatchLegs in the settings file.</summary>
        public readonly Dictionary<int, MarketWatch> MarketWatches = new Dictionary<int, MarketWatch>();
        public readonly List<SavedFormula> Formulas = new List<SavedFormula>();
        private int mintNextId = 1;

        /// <summary>Columns of each leg: name and field of line 61.</summary>
        private static readonly (string Name, int Field)[] LegColumns =
            { ("Token", 4), ("LTP", 8), ("Buy", 16), ("Sell", 19) };
        private const int LineFields = 58;

        private MarketWatch Watch(string id)
        {
            int intId = int.Parse(id ?? "1");
            lock (MarketWatches)
            {
                if (!MarketWatches.TryGetValue(intId, out var watch))
                    MarketWatches[intId] = watch = new MarketWatch { Id = intId, Name = "Arbitrage " + intId, Legs = ConfigurationManager.AppSettings["MarketWatchLegs"] ?? "Near^5^3,Far^5^3" };
                return watch;
            }
        }

        private IEnumerable<string[]> GetMarketWatch(ServletRequest r)
        {
            var watch = Watch(r["MWTMWID"]);
            int legs = watch.Legs.Split(',').Length;
            var records = new List<string[]> { new[] { "0", "ok" } };
            lock (watch)
            {
                // ID USID Name SegmentId Format CreatedBy CreatedAt LastUpdatedBy LastUpdatedAt FIELD1-4 ROWSTATE Type Admin NoOfLegs SortType SortFrequency
                records.Add(new[] { watch.Id.ToString(), "1", watch.Name, "0", "", "", "", "", "", "", "", "", watch.Legs, "0", "1", "0", legs.ToString(), "0", "-1" });
                var columns = new List<string[]>();
                for (int leg = 0; leg < legs; leg++)
                    foreach (var column in LegColumns)
                        columns.Add(new[] { columns.Count.ToString(), column.Name, leg.ToString(), columns.Count.ToString(), column.Field.ToString(), "", "0" });
                lock (Formulas)
                    foreach (var formula in Formulas)
                        columns.Add(new[] { formula.Id.ToString(), formula.Name, "0", columns.Count.ToString(), "-1", formula.Formula, "0" });
                records.Add(new[] { "C", "Columns", columns.Count.ToString() });
                records.AddRange(columns);
                AddDataAndRows(records, watch.Rows, 0, watch.Rows.Count);
            }
            return records;
        }

        /// <summary>The data section (one line 61 record per security) and the row section of rows from..from+count-1.</summary>
        private static void AddDataAndRows(List<string[]> records, List<List<MarketWatchLeg>> rows, int from, int count, bool dataCountInStatus = false)
        {
            var keys = rows.Skip(from).Take(count).SelectMany(row => row.Select(leg => leg.Key)).Distinct().ToList();
            if (dataCountInStatus) records[0] = new[] { "0", "Scrip Successfully Added", keys.Count.ToString() };
            else records.Add(new[] { "D", "Data", keys.Count.ToString() });
            foreach (string key in keys)
            {
                string[] parts = key.Split('^'), line = Enumerable.Repeat("0", LineFields).ToArray();
                line[0] = "61"; line[4] = parts[0]; line[2] = parts[1]; line[3] = parts[2];
                records.Add(line);
            }
            records.Add(new[] { "R", "Rows", count.ToString() });
            for (int index = from; index < from + count; index++)
            {
                var row = new List<string> { index.ToString(), rows[index].Count.ToString() };
                foreach (var leg in rows[index]) row.AddRange(new[] { leg.Id.ToString(), leg.RowState.ToString(), leg.Key });
                records.Add(row.ToArray());
            }
        }

        /// <summary>One row: MWTMWID and rowcount, then per leg n MWTToken n, MWTEXID n and MWTSegmentId n (the market).</summary>
        private IEnumerable<string[]> AddMarketWatchTokens(ServletRequest r)
        {
            var watch = Watch(r["MWTMWID"]);
            int legs = int.Parse(r["rowcount"]), watchLegs = watch.Legs.Split(',').Length;
            if (legs != watchLegs) return new[] { Failure("The market watch has " + watchLegs + " legs, not " + legs) };
            var row = new List<MarketWatchLeg>();
            for (int n = 0; n < legs; n++)
            {
                if (!long.TryParse(r["MWTToken" + n], out long token)) return new[] { Failure("Leg " + n + " has no token") };
                row.Add(new MarketWatchLeg { Id = mintNextId++, RowState = 1, Key = token + "^" + r["MWTEXID" + n] + "^" + r["MWTSegmentId" + n] });
            }
            var records = new List<string[]> { null };
            lock (watch)
            {
                watch.Rows.Add(row);
                AddDataAndRows(records, watch.Rows, watch.Rows.Count - 1, 1, true);
            }
            return records;
        }

        /// <summary>rowcount, then MWTID n and MWTROWSTATE n of each leg: the row holding those legs is dropped.</summary>
        private IEnumerable<string[]> DeleteMarketWatchTokens(ServletRequest r)
        {
            var ids = Enumerable.Range(0, int.Parse(r["rowcount"])).Select(n => int.Parse(r["MWTID" + n])).ToList();
            lock (MarketWatches)
                foreach (var watch in MarketWatches.Values)
                    lock (watch)
                        if (watch.Rows.RemoveAll(row => row.Any(leg => ids.Contains(leg.Id))) > 0)
                            return new[] { new[] { "0", "Scrip Successfully Deleted" } };
            return new[] { Failure("No row holds the tokens " + string.Join(",", ids)) };
        }

        private IEnumerable<string[]> SaveFormula(ServletRequest r, bool edit)
        {
            string name = r["FormulaName"];
            lock (Formulas)
            {
                SavedFormula formula = edit ? Formulas.FirstOrDefault(f => f.Id.ToString() == r["FormulaId"]) : null;
                if (edit && formula == null) return new[] { Failure("No formula " + r["FormulaId"]) };
                if (Formulas.Any(f => f != formula && string.Equals(f.Name.Trim(), name.Trim(), StringComparison.OrdinalIgnoreCase)))
                    return new[] { Failure("Formula Name Already Exists.") };
                if (formula == null) Formulas.Add(formula = new SavedFormula { Id = mintNextId++, RowState = 1 });
                formula.Name = name;
                formula.BackOfficeId = r["UserBackOfficeId"];
                // The builder URL-encodes the formula texts before they are posted.
                formula.Formula = WebUtility.UrlDecode(r["Formula"]);
                formula.RawFormula = WebUtility.UrlDecode(r["FormulaField3"]);
                formula.NoOfLegs = int.Parse(r["FormulaNoOfLegs"]);
                return new[] { new[] { "0", "Formula saved", formula.Id.ToString() } };
            }
        }

        /// <summary>Record 1: 0 id, 2 name, 3 formula as typed, 4 highest leg index, 13 row state, 14 back office id.</summary>
        private IEnumerable<string[]> PreEditFormula(ServletRequest r)
        {
            SavedFormula formula;
            lock (Formulas) formula = Formulas.FirstOrDefault(f => f.Id.ToString() == r["FormulaId"]);
            if (formula == null) return new[] { Failure("No formula " + r["FormulaId"]) };
            var record = Enumerable.Repeat("", 15).ToArray();
            record[0] = formula.Id.ToString(); record[2] = formula.Name; record[3] = formula.RawFormula;
            record[4] = (formula.NoOfLegs - 1).ToString(); record[13] = formula.RowState.ToString(); record[14] = formula.BackOfficeId;
            return new[] { new[] { "0", "ok" }, record };
        }
    }
}
