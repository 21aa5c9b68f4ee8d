// Stands in for the back office's contract search and contract details servlets (AFXContractsSearch and
// ListAFXContracts) that frmContractAFX posts to. Their contract list is the front end's contract master
// data file (ContractMaster.txt, which UtilityScript reads), read from that file: its BSE ITP contracts.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Constants;

namespace ServletServer
{
    public partial class Server
    {
        /// <summary>The contract master's columns (BINX) as the servlets answer them, from the file's columns.</summary>
        private static readonly string[][] mstrBINXColumns =
        {
            new[] { AFXContractBean.f_Id, "Id" }, new[] { AFXContractBean.f_Token, "Token" },
            new[] { AFXContractBean.f_InstrumentName, "InstrumentName" }, new[] { AFXContractBean.f_ContractCode, "Name" },
            new[] { AFXContractBean.f_ExpiryDate, "ExpiryDate" }, new[] { AFXContractBean.f_StrikePrice, "StrikePrice" },
            new[] { AFXContractBean.f_OptionType, "OptionType" }, new[] { "BINXAssetSymbol", "Symbol" },
            new[] { "BINXTradableLot", "BoardLotQuantity" }, new[] { "BINXTickSize", "TickSize" },
        };

        /// <summary>The contract master file beside the stand-in.</summary>
        private readonly string ContractMasterFile = Path.Combine(Path.GetDirectoryName(typeof(Server).Assembly.Location), "ContractMaster.txt");

        /// <summary>The BSE ITP contracts of the contract master, each as BINX column name to value.</summary>
        private List<Dictionary<string, string>> AFXContracts()
        {
            string[] lines = File.ReadAllLines(ContractMasterFile).Where(l => l.Trim().Length > 0).ToArray();
            string[] columns = lines[0].Split('\t');
            var contracts = new List<Dictionary<string, string>>();
            foreach (string line in lines.Skip(1))
            {
                string[] fields = line.Split('\t');
                Func<string, string> field = name => { int i = Array.IndexOf(columns, name); return i >= 0 && i < fields.Length ? fields[i] : ""; };
                if (field("ExchangeId") != General.EX_BSE_VALUE || field("MarketId") != General.MKT_ITP_VALUE) continue;
                contracts.Add(mstrBINXColumns.ToDictionary(c => c[0], c => field(c[1])));
            }
            return contracts;
        }

        private static bool Matches(string value, string wanted) =>
            string.IsNullOrWhiteSpace(wanted) || string.Equals(value.Trim(), wanted.Trim(), StringComparison.OrdinalIgnoreCase);

        /// <summary>
        /// The contracts of the posted symbol (required) and, where posted, instrument, expiry (long
        /// form), option type and contract id (token): the status record, then one row each of BINXID,
        /// BINXToken, BINXInstrumentName, BINXContractCode, BINXExpiryDate, BINXStrikePrice, BINXOptionType.
        /// </summary>
        private IEnumerable<string[]> AFXContractsSearch(ServletRequest request)
        {
            if (string.IsNullOrWhiteSpace(request[SearchConstants.PARAMSYMBOL]))
                return new[] { Failure("Symbol is required") };
            var rows = AFXContracts().Where(c => Matches(c["BINXAssetSymbol"], request[SearchConstants.PARAMSYMBOL])
                    && Matches(c[AFXContractBean.f_InstrumentName], request[SearchConstants.PARAMINSTRUMENTTYPE])
                    && Matches(c[AFXContractBean.f_ExpiryDate], request[SearchConstants.PARAMEXPIRYDATE])
                    && Matches(c[AFXContractBean.f_OptionType], request[SearchConstants.PARAMOPTIONTYPE])
                    && Matches(c[AFXContractBean.f_Token], request[SearchConstants.PARAMCONTRACTID]))
                .Select(c => mstrBINXColumns.Take(7).Select(col => c[col[0]]).ToArray()).ToList();
            if (rows.Count == 0) return new[] { Failure("No contract found") };
            return new[] { new[] { "0", "" } }.Concat(rows);
        }

        /// <summary>One contract's fields by its BINXID: status, field count, column names, values.</summary>
        private IEnumerable<string[]> ListAFXContracts(ServletRequest request)
        {
            var contract = AFXContracts().FirstOrDefault(c => c[AFXContractBean.f_Id] == request[AFXContractBean.f_Id]);
            if (contract == null) return new[] { Failure("No contract with " + AFXContractBean.f_Id + " " + request[AFXContractBean.f_Id]) };
            return new[] { new[] { "0", "" }, new[] { contract.Count.ToString() }, contract.Keys.ToArray(), contract.Values.ToArray() };
        }
    }
}
