/*
 * Runs the real DirectController.exe as a separate process so tests can send it exchange feed
 * packets over UDP and read what it sends its TCP clients. The constructor picks free ports,
 * copies the executable and its two libraries into a new temporary folder, and writes a config
 * there that points the client listener and the BSEINX feed at loopback. Feed sends a packet to
 * the UDP port. Connect opens a FeedClient, whose background thread queues each line it receives
 * so WaitFor and Drain can take them. The xUnit collection fixture lets every test in the
 * "DirectController" collection share one process, and Dispose stops that process and deletes the
 * folder.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using Xunit;

namespace DirectController.Tests
{
    /// <summary>
    /// Starts DirectController.exe from a folder of its own, with a DirectController.exe.config
    /// on free loopback ports, and sends it feed packets straight to its UDP port.
    /// </summary>
    public class DirectControllerFixture : IDisposable
    {
        /// <summary>
        /// A new GUID per fixture keeps the folders of separate runs apart.
        /// </summary>
        private readonly string mstrFolder = Path.Combine(Path.GetTempPath(), "DirectController.Tests." + Guid.NewGuid().ToString("N"));
        private readonly Process mobjProcess;
        private readonly UdpClient mobjFeed = new UdpClient();
        public readonly int TcpPort, UdpPort;

        public DirectControllerFixture()
        {
            // Binding to port 0 lets the OS choose a free port, and disposing the socket releases
            // it for the process to bind.
            TcpPort = FreePort(SocketType.Stream, ProtocolType.Tcp);
            UdpPort = FreePort(SocketType.Dgram, ProtocolType.Udp);
            string lstrBin = Path.GetDirectoryName(typeof(DirectControllerFixture).Assembly.Location);
            Directory.CreateDirectory(mstrFolder);
            foreach (string lstrFile in new[] { "DirectController.exe", "BSEINXDirectController.dll", "DirectMessageController.dll" })
                File.Copy(Path.Combine(lstrBin, lstrFile), Path.Combine(mstrFolder, lstrFile));
            // The file takes the name DirectController.exe.config so the copied executable reads
            // it as its application settings.
            File.WriteAllText(Path.Combine(mstrFolder, "DirectController.exe.config"),
                "<configuration><appSettings>" +
                "<add key=\"ClientListenIP\" value=\"127.0.0.1\"/><add key=\"ClientListenPort\" value=\"" + TcpPort + "\"/>" +
                "<add key=\"IsBSEINX\" value=\"true\"/><add key=\"BSEINXMultiCastIP\" value=\"239.255.0.1\"/>" +
                "<add key=\"BSEINXMultiCastInterfaceIP\" value=\"127.0.0.1\"/><add key=\"BSEINXMultiCastPort\" value=\"" + UdpPort + "\"/>" +
                "</appSettings></configuration>");
            string lstrExe = Path.Combine(mstrFolder, "DirectController.exe");
            // Under Mono the executable is started through the mono command with its path quoted;
            // otherwise it is started directly.
            bool lblnMono = Type.GetType("Mono.Runtime") != null;
            ProcessStartInfo lobjStart = new ProcessStartInfo(lblnMono ? "mono" : lstrExe, lblnMono ? "\"" + lstrExe + "\"" : "");
            lobjStart.WorkingDirectory = mstrFolder;
            lobjStart.UseShellExecute = false;
            mobjProcess = Process.Start(lobjStart);
        }

        private static int FreePort(SocketType pobjType, ProtocolType pobjProtocol)
        {
            using (Socket lobjSocket = new Socket(AddressFamily.InterNetwork, pobjType, pobjProtocol))
            {
                lobjSocket.Bind(new IPEndPoint(IPAddress.Loopback, 0));
                return ((IPEndPoint)lobjSocket.LocalEndPoint).Port;
            }
        }

        public void Feed(byte[] pobjPacket)
        {
            mobjFeed.Send(pobjPacket, pobjPacket.Length, new IPEndPoint(IPAddress.Loopback, UdpPort));
        }

        /// <summary>A client on loopback that has sent CONNECT|user|loginKey.</summary>
        public FeedClient Connect(string pstrLoginKey)
        {
            // The process may not be listening yet, so a refused connection is retried every 100
            // ms, and only a failure after 15 seconds is rethrown.
            DateTime ldtEnd = DateTime.Now.AddSeconds(15);
            while (true)
            {
                try
                {
                    FeedClient lobjClient = new FeedClient(TcpPort);
                    lobjClient.Send("CONNECT|user|" + pstrLoginKey);
                    return lobjClient;
                }
                catch (SocketException)
                {
                    if (DateTime.Now > ldtEnd) throw;
                    Thread.Sleep(100);
                }
            }
        }

        public void Dispose()
        {
            mobjFeed.Close();
            // The process is killed only if it is still running, then given up to 5 seconds to
            // exit before its folder is deleted.
            if (!mobjProcess.HasExited) mobjProcess.Kill();
            mobjProcess.WaitForExit(5000);
            // An IOException from files still in use is ignored, which leaves the folder behind.
            try { Directory.Delete(mstrFolder, true); } catch (IOException) { }
        }
    }

    /// <summary>
    /// The fixture is created once for all test classes marked with this collection name.
    /// </summary>
    [CollectionDefinition("DirectController")]
    public class DirectControllerCollection : ICollectionFixture<DirectControllerFixture> { }

    public class FeedClient : IDisposable
    {
        private readonly TcpClient mobjClient;
        private readonly BlockingCollection<string> mobjLines = new BlockingCollection<string>();

        public FeedClient(int pintPort)
        {
            mobjClient = new TcpClient("127.0.0.1", pintPort);
            StreamReader lobjReader = new StreamReader(mobjClient.GetStream());
            // The thread queues lines until the stream ends; the exception that closing the client
            // causes just ends the loop.
            Thread lobjThread = new Thread(() =>
            {
                try
                {
                    string lstrLine;
                    while ((lstrLine = lobjReader.ReadLine()) != null) mobjLines.Add(lstrLine);
                }
                catch (Exception) { }
            });
            // As a background thread it does not keep the test host alive.
            lobjThread.IsBackground = true;
            lobjThread.Start();
        }

        public void Send(string pstrLine)
        {
            // The controller reads newline-terminated lines, so "\n" ends each message.
            byte[] lobjBytes = System.Text.Encoding.UTF8.GetBytes(pstrLine + "\n");
            mobjClient.GetStream().Write(lobjBytes, 0, lobjBytes.Length);
        }

        /// <summary>
        /// Runs pobjFeed every 100 ms until a line that pobjMatch accepts arrives (10 s at most);
        /// returns every line received up to and including it.
        /// </summary>
        public List<string> WaitFor(Predicate<string> pobjMatch, Action pobjFeed)
        {
            List<string> lobjLines = new List<string>();
            DateTime ldtEnd = DateTime.Now.AddSeconds(10);
            while (DateTime.Now < ldtEnd)
            {
                // The feed action runs before each drain, so packets keep being sent until the
                // awaited reply arrives. Each TryTake waits up to 100 ms, and lines after the
                // match stay queued for the next call.
                pobjFeed();
                string lstrLine;
                while (mobjLines.TryTake(out lstrLine, 100))
                {
                    lobjLines.Add(lstrLine);
                    if (pobjMatch(lstrLine)) return lobjLines;
                }
            }
            throw new TimeoutException("No matching line; got: " + string.Join(" / ", lobjLines));
        }

        /// <summary>The lines that arrive within pintMilliseconds.</summary>
        public List<string> Drain(int pintMilliseconds)
        {
            List<string> lobjLines = new List<string>();
            string lstrLine;
            while (mobjLines.TryTake(out lstrLine, pintMilliseconds)) lobjLines.Add(lstrLine);
            return lobjLines;
        }

        public void Dispose()
        {
            mobjClient.Close();
        }
    }
}
