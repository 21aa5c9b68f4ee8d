// Stands in for the back-office HTTP server (the servlet server) that
// DataForStocks.GetDataForStocks.GetDataFromServer posts servlet requests to. It listens on
// loopback, reads the posted name/value pairs, keeps every request it is sent, hands each to the
// servlet of that name and answers in the record format of RecordSplitter.RecordHelper.
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using RecordSplitter;

namespace ServletServer
{
    /// <summary>One request as it arrived: the servlet name and the pairs in the order posted.</summary>
    public class ServletRequest
    {
        public string Servlet;
        public List<KeyValuePair<string, string>> Pairs = new List<KeyValuePair<string, string>>();

        /// <summary>The value posted under a name (the first one), or null.</summary>
        public string this[string name] => Pairs.FirstOrDefault(p => p.Key == name).Value;
    }

    public partial class Server
    {
        /// <summary>
        /// The servlets by the name the front end posts to; each answers with the records of its
        /// reply, record 0 being the status record. A later issue adds its servlet here (one line)
        /// and writes the handler in its own file of this partial class.
        /// </summary>
        public readonly Dictionary<string, Func<ServletRequest, IEnumerable<string[]>>> Servlets;

        /// <summary>Every request it was sent, in order of arrival.</summary>
        public readonly List<ServletRequest> Received = new List<ServletRequest>();

        private readonly HttpListener mobjListener = new HttpListener();

        public Server(string url)
        {
            Servlets = new Dictionary<string, Func<ServletRequest, IEnumerable<string[]>>>
            {
                { Constants.OrderConstants.URL_ADD_ORDER, AddOrder },
                { Constants.OrderConstants.URL_EDIT_ORDER, EditOrder },
                { Constants.AFXContractBean.SERVLET_NAME_AFX_CONTRACTS_SEARCH, AFXContractsSearch },
                { Constants.AFXContractBean.SERVLET_NAME_GET_AFX_CONTRACT_DETAILS, ListAFXContracts },
            };
            mobjListener.Prefixes.Add(url);
        }

        public void Start()
        {
            mobjListener.Start();
            new Thread(Listen) { IsBackground = true }.Start();
        }

        public void Stop() => mobjListener.Close();

        private void Listen()
        {
            while (true)
            {
                HttpListenerContext context;
                try { context = mobjListener.GetContext(); }
                catch (Exception) { return; }   // stopped
                ThreadPool.QueueUserWorkItem(_ => Answer(context));
            }
        }

        private void Answer(HttpListenerContext context)
        {
            var request = new ServletRequest { Servlet = context.Request.Url.AbsolutePath.Trim('/') };
            string body;
            using (var reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                body = reader.ReadToEnd();
            foreach (string pair in body.Split(new[] { '&' }, StringSplitOptions.RemoveEmptyEntries))
            {
                int equals = pair.IndexOf('=');
                request.Pairs.Add(new KeyValuePair<string, string>(
                    Unescape(equals < 0 ? pair : pair.Substring(0, equals)),
                    equals < 0 ? "" : Unescape(pair.Substring(equals + 1))));
            }
            lock (Received) Received.Add(request);

            IEnumerable<string[]> records;
            try
            {
                records = Servlets.TryGetValue(request.Servlet, out var servlet)
                    ? servlet(request).ToList()
                    : new[] { Failure("No servlet named " + request.Servlet) }.ToList();
            }
            catch (Exception exp)
            {
                records = new[] { Failure(exp.Message) };
            }
            byte[] reply = Encoding.UTF8.GetBytes(string.Join(RecordHelper.RECORD_SEPARATOR,
                records.Select(r => string.Join(RecordHelper.FIELD_SEPARATOR, r))));
            context.Response.ContentType = "text/plain; charset=utf-8";
            context.Response.OutputStream.Write(reply, 0, reply.Length);
            context.Response.Close();
        }

        private static string Unescape(string text) => Uri.UnescapeDataString(text.Replace('+', ' '));

        private static string[] Failure(string message) => new[] { RecordHelper.STATUS_FAILURE, message };

        /// <summary>Listens on the URL given as the first argument, else on ServletServerURL of its settings.</summary>
        public static void Main(string[] args)
        {
            string url = args.Length > 0 ? args[0] : ConfigurationManager.AppSettings["ServletServerURL"];
            new Server(url).Start();
            Console.WriteLine("Servlet server stand-in listening on " + url);
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
