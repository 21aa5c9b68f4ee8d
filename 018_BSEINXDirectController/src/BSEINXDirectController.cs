/*
 * Receives the exchange's UDP multicast feed on a background thread and passes each datagram to a
 * processor chosen by its first four bytes. The constructor registers six processors keyed by
 * BroadcastLayout message codes. Each processor gets this controller and can hand decoded records
 * back through RaiseMessage, which raises onMessageReceive. GetInstance creates the single
 * instance under a lock. StartProcess starts the receive thread only once. The thread binds the
 * port, joins the group and then loops on Receive without end.
 */
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using DirectMessageController;

namespace BSEINXDirectController
{
    /// <summary>
    /// Joins the exchange's UDP multicast group, hands each datagram to the decoder of its message
    /// type and raises onMessageReceive for every decoded record. One instance per process.
    /// </summary>
    public class BSEINXDirectController
    {
        /// <summary>
        /// RaiseMessage calls handlers synchronously on whichever thread calls it.
        /// </summary>
        public delegate void MyEventDelegate(MyEventArgs args);
        public event MyEventDelegate onMessageReceive;

        /// <summary>Exchange id stamped into the records; clients' scripts name it as "5".</summary>
        internal const Int32 SOURCE = 5;

        /// <summary>
        /// Assigned only inside the lock in GetInstance and never replaced once set.
        /// </summary>
        private static BSEINXDirectController mobjInstance;
        private static readonly object mobjInstanceLock = new object();

        private IPAddress mobjMultiCastIP;
        private IPAddress mobjInterfaceIP;
        private int mintPort;
        private int mintMarket;
        private SubscriptionCollection mobjDataCollection = new SubscriptionCollection();
        /// <summary>
        /// Keyed by the message code read from the first four bytes of a datagram. Each code maps
        /// to one processor built for this controller.
        /// </summary>
        private Dictionary<Int32, IMessageProcessor> mobjProcessors;
        private Thread mobjReceiveThread;

        private BSEINXDirectController(IPAddress pobjMultiCastIP, IPAddress pobjInterfaceIP, int pintPort, int pintMarket)
        {
            mobjMultiCastIP = pobjMultiCastIP;
            mobjInterfaceIP = pobjInterfaceIP;
            mintPort = pintPort;
            mintMarket = pintMarket;

            mobjProcessors = new Dictionary<Int32, IMessageProcessor>();
            mobjProcessors.Add(BroadcastLayout.TIME_BCAST, new TimeBCast(this));
            mobjProcessors.Add(BroadcastLayout.MARKET_PICTURE_BCAST, new DirectMarketPictureBCast(this));
            mobjProcessors.Add(BroadcastLayout.MARKET_PICTURE_SPREAD_BCAST, new DirectMarketPictureSpreadBCast(this));
            mobjProcessors.Add(BroadcastLayout.OPEN_INTEREST_BCAST, new OpenIntrestBCast(this));
            mobjProcessors.Add(BroadcastLayout.RBI_REFERENCE_RATE_BCAST, new RBIReferenceRateBCast(this));
            mobjProcessors.Add(BroadcastLayout.INDEX_BCAST, new SensexBCast(this));
        }

        /// <summary>
        /// The first call fixes the group, interface, port and market id; later calls return the
        /// same instance.
        /// </summary>
        public static BSEINXDirectController GetInstance(IPAddress pobjMultiCastIP, IPAddress pobjInterfaceIP, int pintPort, int pintMarket)
        {
            lock (mobjInstanceLock)
            {
                // Arguments of later calls are ignored. For example, a second call with another
                // port still returns the controller bound to the first call's port.
                if (mobjInstance == null)
                {
                    mobjInstance = new BSEINXDirectController(pobjMultiCastIP, pobjInterfaceIP, pintPort, pintMarket);
                }
                return mobjInstance;
            }
        }

        public SubscriptionCollection GetDataCollection
        {
            get { return mobjDataCollection; }
        }

        /// <summary>Market id stamped into the records (the last argument of GetInstance).</summary>
        internal int Market
        {
            get { return mintMarket; }
        }

        public void StartProcess()
        {
            try
            {
                // A second call returns at once, so each instance runs at most one receive thread.
                if (mobjReceiveThread != null)
                {
                    return;
                }
                mobjReceiveThread = new Thread(new ThreadStart(ReceiveMultiCast));
                mobjReceiveThread.Name = "BSEINXMultiCastReceiving";
                mobjReceiveThread.Priority = ThreadPriority.AboveNormal;
                mobjReceiveThread.Start();
            }
            catch (Exception ex)
            {
                Global.WriteToLogFile("Error In Start BSEINX MultiCast Thread : " + ex.Message);
            }
        }

        private void ReceiveMultiCast()
        {
            UdpClient lobjUdpClient = null;
            try
            {
                lobjUdpClient = new UdpClient();
                // ReuseAddress allows another socket on the machine to bind the same port, so
                // another listener of the feed need not make this bind fail.
                lobjUdpClient.Client.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReuseAddress, true);
                // Binding to IPAddress.Any on the port accepts datagrams arriving on any
                // interface. The interface used for the group is chosen by the join below.
                lobjUdpClient.Client.Bind(new IPEndPoint(IPAddress.Any, mintPort));
            }
            catch (Exception ex)
            {
                Global.WriteToLogFile("Error In Binding BSEINX MultiCast Port : " + ex.Message);
                // The thread ends here without receiving anything. A later StartProcess does not
                // retry, because the thread field is already set.
                return;
            }

            try
            {
                lobjUdpClient.JoinMulticastGroup(mobjMultiCastIP, mobjInterfaceIP);
                Global.WriteToLogFile("Joined BSEINX MultiCast " + mobjMultiCastIP + ":" + mintPort + " on " + mobjInterfaceIP);
            }
            catch (Exception ex)
            {
                // Datagrams sent straight to the port still arrive.
                Global.WriteToLogFile("Error In Joining BSEINX MultiCast Group : " + ex.Message);
            }

            IPEndPoint lobjRemote = new IPEndPoint(IPAddress.Any, 0);
            // The loop never exits. An error in one receive or decode is logged, and the next
            // datagram is read.
            while (true)
            {
                try
                {
                    ProcessBytes(lobjUdpClient.Receive(ref lobjRemote));
                }
                catch (Exception ex)
                {
                    Global.WriteToLogFile("Error In Receiving BSEINX MultiCast : " + ex.Message);
                }
            }
        }

        private void ProcessBytes(byte[] pobjBytes)
        {
            // Shorter datagrams cannot hold the four-byte type code and are dropped without
            // logging.
            if (pobjBytes.Length < 4)
            {
                return;
            }
            IMessageProcessor lobjProcessor;
            // BitConverter reads the code in the machine's byte order. For example, the bytes 01
            // 00 00 00 give 1 on a little-endian machine.
            if (mobjProcessors.TryGetValue(BitConverter.ToInt32(pobjBytes, 0), out lobjProcessor))
            {
                lobjProcessor.MessageProcess(pobjBytes);
            }
            else
            {
                // Unregistered codes are logged with their value, and the datagram is dropped.
                Global.WriteToLogFile("BSEINXDirectController - Unknown Message Type :: " + BitConverter.ToInt32(pobjBytes, 0));
            }
        }

        internal void RaiseMessage(object pobjMessage, Type pobjMessageType)
        {
            // Copying the delegate first means a handler removed on another thread between the
            // null check and the call cannot cause a NullReferenceException.
            MyEventDelegate lobjHandler = onMessageReceive;
            if (lobjHandler != null)
            {
                MyEventArgs lobjArgs = new MyEventArgs();
                lobjArgs.objMessage = pobjMessage;
                lobjArgs.objMessageType = pobjMessageType;
                lobjHandler(lobjArgs);
            }
        }
    }
}
