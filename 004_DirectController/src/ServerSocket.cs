/*
 * Runs a TCP listening server with asynchronous accept, receive and send callbacks, reporting
 * activity through events instead of return values. Each accepted client gets a clsgState holding
 * its socket, receive buffer and unfinished text. These are stored in gobjList under a numeric
 * index made from the client's address and port. Incoming bytes are split into newline-terminated
 * messages, and each complete one is raised through SocketMessageDataReceive. Sends look a client
 * up by index, by sTag, or go to all clients. Failures disconnect the client and raise
 * SocketError.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using System.Net;
using System.Net.Sockets;

public class ServerSocket
{

    #region Events

    /// <summary>
    /// Raised once per complete newline-terminated message; blank lines and the literal "HeartBeat"
    /// are not raised.
    /// </summary>
    public delegate void socketDataArrivalHandler(string data, clsgState state);
    public event socketDataArrivalHandler SocketMessageDataReceive;

    public delegate void socketSendCompleteHandler(int bytesSent);
    public event socketSendCompleteHandler MessageSentComplete;

    public delegate void socketErrorHandler(string error);
    public event socketErrorHandler SocketError;

    public delegate void socketAcceptHandler(clsgState state);
    public event socketAcceptHandler SocketListen;

    /// <summary>
    /// SocketDisconnecting is raised before a client's entry is removed and its socket closed.
    /// SocketDisconnect is raised afterwards, or when an accepted socket is null or not connected.
    /// </summary>
    public delegate void socketConnectHandler(clsgState state);
    public event socketConnectHandler SocketDisconnect;

    public event socketConnectHandler SocketDisconnecting;

    public delegate void ServerStarted();
    public event ServerStarted SocketStarted;

    #endregion

    #region Properties
    /// <summary>
    /// Connections from this address are closed right after accept and never added to gobjList.
    /// When it is null, no address matches, so every connection is kept.
    /// </summary>
    public string LoadBalancerIP { get; set; }
    /// <summary>
    /// Gets the local hostname (for listening servers)
    /// </summary>
    public string LocalHostname
    {
        get
        {
            return Dns.GetHostName();
        }
    }

    /// <summary>
    /// Gets the hostname that is connected.
    /// </summary>
    public string RemoteHostname
    {
        // Returns the address last passed to the constructor or Listen, not a peer's address.
        get
        {
            return gstrIPAddress;
        }
    }

    /// <summary>
    /// Gets the remote port that is connected)
    /// </summary>
    public int RemotePort
    {
        get
        {
            return gintPort;
        }
    }

    /// <summary>
    /// Returns false both for an unknown index and for a known client whose socket reports not
    /// connected.
    /// </summary>
    public bool Connected(long lintIndex)
    {
         clsgState state;
         lock (gobjList) gobjList.TryGetValue(lintIndex, out state);
         if (state != null)
         {
             return state.ServerSideClientSocket.Connected;
         }
         else
         {
             return false;
         }
    }

    #endregion

    #region Class Global Variables

    private Socket gobjSocket;

    private string gstrIPAddress;
    private int gintPort;
    /// <summary>
    /// Appended to outgoing text by the string Send and BroadCast overloads, and used to split
    /// incoming text. Byte-array overloads send bytes unchanged.
    /// </summary>
    private string mstrMessageDelimitter = "\n";

    /// <summary>
    /// Code in this class takes lock(gobjList) around most lookups, additions and removals, because
    /// accept, receive and send callbacks run on different threads.
    /// </summary>
    public Dictionary<long, clsgState> gobjList = new Dictionary<long, clsgState>();

    #endregion

    #region  Client State Class

    /// <summary>
    /// Per-client state passed as the AsyncState of every receive and send on that client's socket.
    /// </summary>
    public class clsgState
    {
        /// <summary>
        /// Each BeginReceive reads at most bBufferSize bytes into this reused buffer.
        /// </summary>
        public byte[] bBuffer = new byte[8192];
        public readonly int bBufferSize = 8192;

        private Socket mobjClientSocket;
        public Socket ServerSideClientSocket
        {
            get
            {
                return mobjClientSocket;
            }
            set
            {
                mobjClientSocket = value;
                string strkey = ((IPEndPoint)mobjClientSocket.RemoteEndPoint).Address.ToString() + ((IPEndPoint)mobjClientSocket.RemoteEndPoint).Port.ToString();
                strkey = strkey.Replace(".", "");
                mlngUniqueIndex = long.Parse(strkey);
            }
        }

        /// <summary>
        /// Never written in this class; SendData(byte[], string) matches it against the key a
        /// caller supplies.
        /// </summary>
        public string sTag;

        /// <summary>
        /// Holds text received after the last newline, which is kept until a later read completes
        /// the line.
        /// </summary>
        public string sCompleteMessage = "";

        private long mlngUniqueIndex;
        public long Unique_Index
        {
            get
            {
                return mlngUniqueIndex;
            }
        }
    }
    #endregion

    #region Core Listening Socket

    public ServerSocket()
    {
      
    }
    public ServerSocket(string lstrLocalIPAddress, int lintPort)
    {
        gstrIPAddress = lstrLocalIPAddress;
        gintPort = lintPort;
    }
    /// <summary>
    /// Binds to the given IPv4 address and port, listens with a backlog of 50, and starts the
    /// accept loop. Socket creation sits outside the try, so a failure there reaches the caller.
    /// Bind or parse failures raise SocketError, and SocketStarted is not raised.
    /// </summary>
    public void Listen(string lstrLocalIPAddress, int lintPort)
    {
        gstrIPAddress = lstrLocalIPAddress;
        gintPort = lintPort;
        //Create a TCP socket
        gobjSocket = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
        try
        {
            modMain.WriteToLogFile("Starting Listning ");

            IPAddress objIP = IPAddress.Parse(gstrIPAddress);
            IPEndPoint objIPendpoint = new IPEndPoint(objIP, gintPort);

            //Bind the socket
            gobjSocket.Bind(objIPendpoint);
            //Listen to incoming connections
            gobjSocket.Listen(50);
            gobjSocket.NoDelay = true;
            // Only the first accept is started here; Accept starts each following one.
            gobjSocket.BeginAccept(new AsyncCallback(Accept), this);
           
            modMain.WriteToLogFile("Listning for Client Connection " + DateTime.Now.ToString("HH:mm:ss.fffff"));
            if (SocketStarted != null)
            {
                SocketStarted();
            }

        }
        catch (System.Exception ex)
        {
            if (SocketError != null)
            {
                SocketError("Error in Listen. Exception = " + ex.Message);
            }
        }
    }

    /// <summary>
    /// Completes one accept, registers and starts reading the new client, then re-arms BeginAccept.
    /// When DisconnectSocket() has already set gobjSocket to null, neither happens, and the accept
    /// loop ends.
    /// </summary>
    private void Accept(IAsyncResult lobjAsyncResult)
    {
        Socket objClientSocket = null;
       
        clsgState state = new clsgState();
        try
        {
            if (gobjSocket != null)
            {
                try
                {
                    objClientSocket = gobjSocket.EndAccept(lobjAsyncResult);
                    if (objClientSocket != null)
                    {
                        // The peer address is compared as text with LoadBalancerIP.
                        if (((IPEndPoint)objClientSocket.RemoteEndPoint).Address.ToString() != LoadBalancerIP)
                        {
                            // Setting the socket also computes Unique_Index, which is needed
                            // before the Add below.
                            state.ServerSideClientSocket = objClientSocket;
                            // If another client already holds the same index, Add throws. The
                            // inner catch reports it, and accepting continues.
                            lock (gobjList) gobjList.Add(state.Unique_Index, state);
                            // Reading starts only after the entry is in gobjList, so receive
                            // callbacks can find and remove it.
                            if (objClientSocket.Connected)
                            {
                                //Start recieving at the client
                                objClientSocket.BeginReceive(state.bBuffer, 0, state.bBufferSize, SocketFlags.None, new AsyncCallback(MessageReceive), state);
                                if (SocketListen != null)
                                {
                                    SocketListen(state);
                                }
                            }
                            else
                            {
                                if (SocketDisconnect != null)
                                {
                                    SocketDisconnect(state);
                                }
                            }
                        }
                        else
                        {
                            objClientSocket.Close();
                        }

                    }
                    else
                    {
                        if (SocketDisconnect != null)
                        {
                            SocketDisconnect(state);
                        }
                    }



                   
                }
                catch (System.Exception exp)
                {
                    if (SocketError != null)
                    {
                        SocketError("Error in Accept, but still Accepting New Connections. Exception = " + exp.Message);
                    }
                }
                // Sits outside the inner try, so a failed accept for one client does not stop the
                // server accepting others.
                gobjSocket.BeginAccept(new AsyncCallback(Accept), this);
            }

        }
        catch (System.Exception ex)
        {
            if (SocketError != null)
            {
                SocketError("Error in Accept, most likely the BeginAccept has gone for a toss which could be the cause of server getting stopped. Exception = " + ex.Message);
            }
        }

    }

    #endregion

    #region Socket Interaction

    public void Send(string lstrData)
    {
        // Encodes with Encoding.Default, unlike the other string overloads, which use UTF-8. It
        // sends to the entry keyed 0, and nothing is sent if no client has that index.
        byte[] bData = System.Text.Encoding.Default.GetBytes(lstrData + mstrMessageDelimitter);
        SendData(bData, 0);
    }
    public void Send(string lstrData, long lintIndex)
    {
        byte[] bData = System.Text.Encoding.UTF8.GetBytes(lstrData + mstrMessageDelimitter);
        SendData(bData, lintIndex);
    }

    public void Send(string lstrData, string pstrKey)
    {
        byte[] bData = System.Text.Encoding.UTF8.GetBytes(lstrData + mstrMessageDelimitter);
        SendData(bData, pstrKey);
    }

    public void Send(byte[] lbData)
    {
        SendData(lbData, 0);
    }



    public void BroadCast(string lstrData)
    {
        byte[] bData = System.Text.Encoding.UTF8.GetBytes(lstrData + mstrMessageDelimitter);
        SendBroadCast(bData);
        
    }
    public void BroadCast(byte[] lbData)
    {
        SendBroadCast(lbData);
    }
    /// <summary>
    /// Copies the client list under the lock and then sends without holding it. A failing client is
    /// disconnected and removed during the loop without disturbing the enumeration. One client's
    /// failure does not stop sends to the rest.
    /// </summary>
    public void SendBroadCast(byte[] bData)
    {
        clsgState objClientSocket = null;
        try
        {
            IEnumerator objClientEnumerator;
            lock (gobjList) objClientEnumerator = new List<clsgState>(gobjList.Values).GetEnumerator();
            while (objClientEnumerator.MoveNext())
            {
                objClientSocket = (clsgState)objClientEnumerator.Current;
                if (objClientSocket != null)
                {
                    try
                    {
                        objClientSocket.ServerSideClientSocket.BeginSend(bData, 0, bData.Length, SocketFlags.None, new AsyncCallback(SocketMessageSendComplete), objClientSocket);
                    }
                    catch (System.Exception exp)
                    {
                        DisconnectSocket(objClientSocket.Unique_Index);
                        if (SocketError != null)
                        {
                            SocketError("Error while sending broadcast asynchronouslly for " + objClientSocket.Unique_Index + " .Exception = " + exp.Message);
                        }
                    }
                }
            }
        }
        catch (System.Exception ex)
        {
            if (SocketError != null)
            {
                SocketError("Error in SendBroadcast .Exception = " + ex.Message);
            }
        }
    }
    /// <summary>
    /// Sends only when the index is known and its socket reports connected; otherwise the data is
    /// silently dropped. If BeginSend throws, the client is disconnected and SocketError is raised.
    /// </summary>
    public void SendData(byte[] bData, long lintIndex)
    {
        clsgState objClientSocket;
        lock (gobjList) gobjList.TryGetValue(lintIndex, out objClientSocket);
        if (objClientSocket != null)
        {
            try
            {
                if (objClientSocket.ServerSideClientSocket != null && objClientSocket.ServerSideClientSocket.Connected)
                {
                    objClientSocket.ServerSideClientSocket.BeginSend(bData, 0, bData.Length, SocketFlags.None, new AsyncCallback(SocketMessageSendComplete), objClientSocket);
                }
            }
            catch (System.Exception exp)
            {
                if (objClientSocket != null)
                {
                    DisconnectSocket(objClientSocket.Unique_Index);
                }
                if (SocketError != null)
                {
                    SocketError("Error while sending data asynchronouslly for " + objClientSocket.Unique_Index + " .Exception = " + exp.Message);
                }
            }
        }
    }
    /// <summary>
    /// Finds the first entry whose sTag equals the key, then re-reads that entry under a new lock.
    /// A client removed in between is skipped silently, as is an unmatched key.
    /// </summary>
    public void SendData(byte[] bData, string pstrKey)
    {
        long lngIndex = -1;
        lock (gobjList)
        foreach (KeyValuePair<long, clsgState> pair in gobjList)
        {
            if (pair.Value.sTag == pstrKey)
            {
                lngIndex = pair.Key;
                break;
            }
        }
        
        if (lngIndex < 0)
        {
            return;
        }
        
        clsgState objClientSocket;
        lock (gobjList) gobjList.TryGetValue(lngIndex, out objClientSocket);
        if (objClientSocket != null)
        {
            try
            {
                if (objClientSocket.ServerSideClientSocket != null && objClientSocket.ServerSideClientSocket.Connected)
                {
                    objClientSocket.ServerSideClientSocket.BeginSend(bData, 0, bData.Length, SocketFlags.None, new AsyncCallback(SocketMessageSendComplete), objClientSocket);
                }
            }
            catch (System.Exception exp)
            {
                if (objClientSocket != null)
                {
                    DisconnectSocket(objClientSocket.Unique_Index);
                }
                
                if (SocketError != null)
                {
                    SocketError("Error while sending data asynchronouslly for " + objClientSocket.Unique_Index + " .Exception = " + exp.Message);
                }
            }
        }
    }
    
    /// <summary>
    /// Completes a send and reports its byte count through MessageSentComplete. If the socket is no
    /// longer connected, EndSend is not called and no event is raised. An EndSend failure raises
    /// SocketError instead of the event.
    /// </summary>
    private void SocketMessageSendComplete(IAsyncResult objAsyncResult)
    {
        clsgState state = (clsgState)objAsyncResult.AsyncState;
        int bytesSent = 0;
       
        try
        {
            if (state != null && state.ServerSideClientSocket.Connected)
            {
                try
                {
                    bytesSent = state.ServerSideClientSocket.EndSend(objAsyncResult);

                }
                catch (System.Exception exp)
                {
                    if (SocketError != null)
                    {
                        SocketError("Error in SocketMessageSendComplete .Exception = " + exp.Message);
                    }
                    return;
                }
                if (MessageSentComplete != null)
                {
                    MessageSentComplete(bytesSent);
                }
            }
           
        }
        catch (System.Exception ex)
        {
            if (SocketError != null)
            {
                SocketError("Error in SocketMessageSendComplete .Exception = " + ex.Message);
            }
        }
    }

    /// <summary>
    /// Completes one read, splits the text into messages, and re-arms the read for the same client.
    /// Each client has a single outstanding receive, so its buffer and sCompleteMessage are not
    /// touched by two callbacks at once.
    /// </summary>
    private void MessageReceive(IAsyncResult objAsyncResult)
    {
        clsgState state = (clsgState)objAsyncResult.AsyncState;
        // Starts true and is cleared only when the read step throws. The message-splitting block
        // runs only while it is still true.
        bool isError = true;
        byte[] bbBuffer = null;
        int intReceive = 0;
        try
        {

             // Returning here skips the re-arm at the end, so this client's read loop stops.
             if (!state.ServerSideClientSocket.Connected)
             {
                 return;
             }
             
                
            //Close connection if nothing to read
            intReceive = state.ServerSideClientSocket.EndReceive(objAsyncResult);
            // Zero bytes from EndReceive means the peer closed its side. The connection is shut
            // down, its entry removed, and the method returns without re-arming.
            if (intReceive == 0 && state.ServerSideClientSocket.Connected)
            {
                //close connection
                try
                {
                    if (SocketDisconnecting != null)
                    {
                        SocketDisconnecting(state);
                    }
                    // A zero linger timeout makes Close drop unsent data and reset the connection
                    // instead of waiting.
                    LingerOption lo = new LingerOption(true, 0);
                    state.ServerSideClientSocket.LingerState = lo;
                    state.ServerSideClientSocket.Shutdown(SocketShutdown.Both);
                    state.ServerSideClientSocket.Close();
                }
                catch
                {

                }
                // Removal happens even if the shutdown above threw, because that catch swallows
                // the error.
                lock (gobjList) gobjList.Remove(state.Unique_Index);
                if (SocketDisconnect != null)
                {
                    SocketDisconnect(state);
                }
                return;
            }
            bbBuffer = state.bBuffer;
        }
        catch (System.Exception exc)
        {
            isError = false;
            DisconnectSocket(state.Unique_Index);
            if (SocketError != null)
            {
                SocketError("Error in MessageRecive .Exception = " + exc.Message);
            }
        }
        // Only the intReceive bytes just read are copied, so data left in the buffer from earlier,
        // longer reads is ignored. With no SocketMessageDataReceive subscriber, the text is
        // neither raised nor kept in sCompleteMessage.
        if (isError)
        {
            byte[] abBuffer = new byte[intReceive];

            Array.Copy(bbBuffer, abBuffer, intReceive);
            if (SocketMessageDataReceive != null)
            {
              
           
                string[] strTokens = new[] {"\n"};
                string[] list;
                string str = System.Text.Encoding.Default.GetString(abBuffer);
                if (str.Contains("\n"))
                {
                    
                    if (state.sCompleteMessage.Length == 0)
                    {
                        state.sCompleteMessage = str;
                    }
                    else
                    {
                        state.sCompleteMessage += str;
                    }

                    // Every piece except the last ended with a newline and is complete. The last
                    // piece is an unfinished tail, or empty when the text ended in a newline.
                    // Example: a kept "B" plus "C\nD" splits into "BC" and "D"; "BC" is raised and
                    // "D" is kept.
                    list = state.sCompleteMessage.Split(strTokens, StringSplitOptions.None);
                    for (int i = 0; i < list.Length - 1; i++)
                    {
                        if (!string.IsNullOrWhiteSpace(list[i]) && list[i] != "HeartBeat")
                        {
                            Console.WriteLine("In Socket Receive : " + list[i]);
                            SocketMessageDataReceive(list[i], state);
                        }
                    }
                    state.sCompleteMessage = list[list.Length - 1];
                }
                else
                {
                    // Text without a newline is only accumulated; nothing is raised until a
                    // newline arrives.
                    state.sCompleteMessage += str;
                    
                }

            }
        }
        try
        {
            // Re-arming after a failed read throws on the closed socket. DisconnectSocket then
            // finds the entry already gone and does nothing.
            state.ServerSideClientSocket.BeginReceive(state.bBuffer, 0, state.bBufferSize, SocketFlags.None, new AsyncCallback(MessageReceive), state);
        }
        catch (System.Exception exp)
        {
            if (SocketError != null)
            {
                SocketError("Error while Receiving Message Asynchronouslly this may prohibit the user to Receive New Messages, hence has been disconnected for auto reconnection .Exception = " + exp.Message);
            }
            if (state != null)
            {
                DisconnectSocket(state.Unique_Index);
            }
           
        }

    }
    #endregion

    #region Disconnect Sockets

    /// <summary>
    /// Removes one client by index. SocketDisconnecting is raised while the entry still exists. The
    /// socket is closed only if it reports connected, and SocketDisconnect is raised last. An
    /// unknown index, or an empty list, does nothing.
    /// </summary>
    public void DisconnectSocket(long lintItemindex)
    {
        if (gobjList.Count > 0)
        {
            clsgState state;
            lock (gobjList) gobjList.TryGetValue(lintItemindex, out state);
            if (state != null)
            {
                if (SocketDisconnecting != null)
                {
                    SocketDisconnecting(state);
                }
                
                lock (gobjList) gobjList.Remove(state.Unique_Index);
                if (state.ServerSideClientSocket != null)
                {
                    if (state.ServerSideClientSocket.Connected)
                    {
                        LingerOption lo = new LingerOption(true, 0);
                        state.ServerSideClientSocket.LingerState = lo;
                        state.ServerSideClientSocket.Shutdown(SocketShutdown.Both);
                        state.ServerSideClientSocket.Close();
                    }
                }
                if (SocketDisconnect != null)
                {
                    SocketDisconnect(state);
                }
            }
        }
    }

    /// <summary>
    /// Shuts down the whole server: it closes every client socket from a snapshot, empties
    /// gobjList, then closes and clears the listening socket. Unlike the single-client overload, it
    /// raises no disconnect events.
    /// </summary>
    public  void DisconnectSocket()
    {
        try
        {
          
          
            IEnumerator objClientEnumerator;
            lock (gobjList) objClientEnumerator = new List<clsgState>(gobjList.Values).GetEnumerator();
            clsgState objClient;
            try
            {
                // The try wraps the whole loop, so the first socket that throws ends it. The list
                // is still cleared below.
                while (objClientEnumerator.MoveNext())
                {
                    objClient = (clsgState)objClientEnumerator.Current;
                    if (objClient != null)
                    {
                        if (objClient.ServerSideClientSocket != null)
                        {
                            LingerOption lo = new LingerOption(true, 0);
                            objClient.ServerSideClientSocket.LingerState = lo;
                            objClient.ServerSideClientSocket.Shutdown(SocketShutdown.Both);
                            objClient.ServerSideClientSocket.Close();
                        }
                    }
                }
            }
            catch (Exception exp)
            {
                modMain.WriteToLogFile("Error while Disconnecting Server Side Client Sockets" + exp.Message);
            }
            
            lock (gobjList) gobjList.Clear();

            // Setting gobjSocket to null makes a pending Accept callback skip re-arming, so no new
            // connections are accepted.
            if (gobjSocket != null)
            {
                gobjSocket.LingerState = new LingerOption(true, 0);
                gobjSocket.Close();
                gobjSocket = null;
            }
          
        }
        catch (Exception exc)
        {
            modMain.WriteToLogFile("Error while Disconnecting Server Socket" + exc.Message);
        }
    }



    #endregion
}
