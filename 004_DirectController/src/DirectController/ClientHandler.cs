/*
 * Accepts client socket connections through the shared modMain.gobjServerSocket and splits inbound
 * and outbound traffic between two background workers. Received text is split on '|'. CONNECT and
 * Disconnect messages register or drop a login key in the BSEINX controller's data collection
 * straight away. Every other message of at least three fields is queued to a MessageHandler for
 * parsing on its own thread. Outbound ClientData items come in through Enqueue and are sent by a
 * dedicated thread that polls its queue every 30 ms, while socket events other than data arrival
 * are only logged.
 */
using System;
using System.Collections.Concurrent;
using System.Threading;
using DirectMessageController;

namespace DirectController
{
    public class ClientHandler
    {
        /// <summary>
        /// Runs StartSendingMessage until mblnStopServer is set.
        /// </summary>
        private Thread mobjClientMessageProcessingThread;
        /// <summary>
        /// Filled by Enqueue from any thread and drained only by the sending thread, so this
        /// producer/consumer split needs no lock.
        /// </summary>
        private ConcurrentQueue<ClientData> mobjClientMessageProcessingQueue;
        /// <summary>
        /// Setting this true ends the sending loop after the current drain and its 30 ms sleep;
        /// nothing in this class sets it.
        /// </summary>
        public bool mblnStopServer;

        /// <summary>
        /// Receives each message that is neither CONNECT nor Disconnect and has three or more
        /// fields; it is null until the constructor's last step.
        /// </summary>
        private MessageHandler mobjMessageHandler;

        /// <summary>
        /// Handlers are attached before Listen so no socket event is missed, then the send queue
        /// and the MessageHandler are created. Any exception is logged and swallowed, which can
        /// leave the object partly built; Enqueue and the data handler check their fields for null,
        /// so such an object drops messages instead of throwing.
        /// </summary>
        public ClientHandler()
        {
            try
            {
                modMain.gobjServerSocket = new ServerSocket();
                modMain.gobjServerSocket.SocketListen += new ServerSocket.socketAcceptHandler(gobjServerSocket_SocketListen);
                modMain.gobjServerSocket.SocketMessageDataReceive += new ServerSocket.socketDataArrivalHandler(gobjServerSocket_SocketMessageDataReceive);
                modMain.gobjServerSocket.SocketError += new ServerSocket.socketErrorHandler(gobjServerSocket_SocketError);
                modMain.gobjServerSocket.SocketDisconnect += new ServerSocket.socketConnectHandler(gobjServerSocket_SocketDisconnect);
                modMain.gobjServerSocket.SocketStarted += new ServerSocket.ServerStarted(gobjServerSocket_SocketStarted);
                // Once listening starts, messages arriving before mobjMessageHandler is assigned
                // below are skipped by the null check in the data handler.
                modMain.gobjServerSocket.Listen(modMain.gobjClientListenIP.ToString(), modMain.gintClientListenPort);

                InitializeClientMessageSendQueue();

                mobjMessageHandler = new MessageHandler();
            }
            catch (Exception ex)
            {
                modMain.WriteToLogFile("Error In ServerSocket Initialize : " + ex.Message);
            }
        }

        /// <summary>
        /// The queue is created before the thread starts, so the loop never reads a null queue.
        /// </summary>
        private void InitializeClientMessageSendQueue()
        {
            try
            {
                mobjClientMessageProcessingQueue = new ConcurrentQueue<ClientData>();
                mobjClientMessageProcessingThread = new Thread(new ThreadStart(StartSendingMessage));
                mobjClientMessageProcessingThread.Name = "ClientMessageSendingProcesing";
                mobjClientMessageProcessingThread.Priority = ThreadPriority.AboveNormal;
                mobjClientMessageProcessingThread.Start();
            }
            catch (Exception ex)
            {
                modMain.WriteToLogFile("Error In Start ClientSending ProcessingThread : " + ex.Message);
            }
        }

        /// <summary>
        /// Polls instead of blocking: it drains everything queued, sleeps 30 ms and repeats until
        /// mblnStopServer is true. Each item gets its own try, so a failing item is logged and the
        /// rest of the queue still drains.
        /// </summary>
        private void StartSendingMessage()
        {
            Console.WriteLine(" Process Byte Data Thread Entered!!!! ");
            ClientData lobjReceivedMessage = null;
            while (mblnStopServer == false)
            {
                try
                {
                    while (mobjClientMessageProcessingQueue.Count > 0)
                    {
                        try
                        {
                            // With a single consumer, Count > 0 followed by TryDequeue succeeds.
                            // The null check covers the out value being null after a failed
                            // dequeue.
                            mobjClientMessageProcessingQueue.TryDequeue(out lobjReceivedMessage);
                            if (lobjReceivedMessage != null)
                            {
                                ProcessMessage(lobjReceivedMessage);
                            }
                        }
                        catch (Exception ex)
                        {
                            modMain.WriteToLogFile("Error while iterating through a record in StartProcessingBytesData!!! " + ex.Message);
                        }
                    }
                }
                catch (Exception ex)
                {
                    modMain.WriteToLogFile("Error while iterating through a record in StartProcessingBytesData!!! " + ex.Message);
                }
                Thread.Sleep(30);
            }
            modMain.WriteToLogFile(" Process Byte Data Thread Exiting!!!! ");
        }

        /// <summary>
        /// Sends the same strData to each client id in objClientList, one Send per entry in list
        /// order. An exception from one Send ends the loop, so later ids in that list get nothing
        /// for this message, and the error is logged.
        /// </summary>
        private void ProcessMessage(ClientData pobjReceivedMessage)
        {
            try
            {
                foreach (string lobjClientData in pobjReceivedMessage.objClientList)
                {
                    modMain.gobjServerSocket.Send(pobjReceivedMessage.strData, lobjClientData);
                }
            }
            catch (Exception ex)
            {
                modMain.WriteToLogFile("Error While ClientSending ProcessMessage : " + ex.Message);
            }
        }

        /// <summary>
        /// Null messages are ignored, and so are all messages if the constructor failed before the
        /// queue was created.
        /// </summary>
        public void Enqueue(ClientData pobjReceivedMessage)
        {
            if (pobjReceivedMessage != null)
            {
                if (mobjClientMessageProcessingQueue != null)
                    mobjClientMessageProcessingQueue.Enqueue(pobjReceivedMessage);
            }
        }

        private void gobjServerSocket_SocketStarted()
        {
            try
            {
                modMain.WriteToLogFile("ServerSocket Started : ");
            }
            catch (Exception ex)
            {
                modMain.WriteToLogFile("Error in SocketStarted : " + ex.Message);
            }
        }

        /// <summary>
        /// Logs sTag, which holds the login key set by a CONNECT or Disconnect message, while the
        /// socket still reports Connected, and the Unique_Index otherwise.
        /// </summary>
        private void gobjServerSocket_SocketDisconnect(ServerSocket.clsgState state)
        {
            try
            {
                if (state.ServerSideClientSocket.Connected)
                    modMain.WriteToLogFile("Error in ServerSocket Disconnect : " + state.sTag.ToString());
                else
                    modMain.WriteToLogFile("Error in ServerSocket Disconnect : " + state.Unique_Index.ToString());
            }
            catch (Exception ex)
            {
                modMain.WriteToLogFile("Error in ServerSocket Disconnect : " + ex.Message);
            }
        }

        private void gobjServerSocket_SocketError(string error)
        {
            try
            {
                modMain.WriteToLogFile("Error in ServerSocket Error : " + error);
            }
            catch (Exception ex)
            {
                modMain.WriteToLogFile("Error in ServerSocket Error : " + ex.Message);
            }
        }

        /// <summary>
        /// Only the field count is validated here. For example, "CONNECT|u1|k1" splits into
        /// [CONNECT, u1, k1], giving login key k1 at index 2. The command is matched by a
        /// case-sensitive prefix test on the raw text, unlike MessageHandler's case-insensitive
        /// match on field 0.
        /// </summary>
        private void gobjServerSocket_SocketMessageDataReceive(string data, ServerSocket.clsgState state)
        {
            try
            {
                string ReceivedBinaryData = data;
                string[] strMsgDataArray = ReceivedBinaryData.Split(modMain.MessageSeprator);

                if (strMsgDataArray.Length >= 3)
                {
                    if (data.StartsWith(ClientMessageCode.CONNECT.ToString()))
                    {
                        string strLoginKey = strMsgDataArray[(int)MarketMBPMessage60.LoginKey].ToString();
                        if (modMain.gobjBSEINXDirectController != null && modMain.gobjBSEINXDirectController.GetDataCollection != null)
                        {
                            modMain.gobjBSEINXDirectController.GetDataCollection.AddNewLoginKey(strLoginKey);
                            // Tagging the connection with its key lets the disconnect handler log
                            // the key instead of the index; this happens only when the controller
                            // and its collection exist.
                            state.sTag = strLoginKey;
                        }
                    }
                    else if (data.StartsWith(ClientMessageCode.Disconnect.ToString()))
                    {
                        string strLoginKey = strMsgDataArray[(int)MarketMBPMessage60.LoginKey].ToString();
                        if (modMain.gobjBSEINXDirectController != null && modMain.gobjBSEINXDirectController.GetDataCollection != null)
                        {
                            modMain.gobjBSEINXDirectController.GetDataCollection.DisConnectClient(strLoginKey);
                            state.sTag = strLoginKey;
                        }
                    }
                    else
                    {
                        // Everything else is handed off raw, so this socket callback returns
                        // without parsing it.
                        if (mobjMessageHandler != null)
                        {
                            mobjMessageHandler.Enqueue(data);
                        }
                    }
                }
                else
                {
                    // Fewer than three fields ends here, including empty data, which splits into
                    // one field.
                    modMain.WriteToLogFile("Unknown Data : " + data);
                }
            }
            catch (Exception ex)
            {
                modMain.WriteToLogFile("Error in ServerSocket DataReceive : " + ex.Message);
            }
        }

        private void gobjServerSocket_SocketListen(ServerSocket.clsgState state)
        {
            try
            {
                modMain.WriteToLogFile(state.Unique_Index + "Client Connected");
            }
            catch (Exception ex)
            {
                modMain.WriteToLogFile("Error in ServerSocket Listen : " + ex.Message);
            }
        }

    }
}
