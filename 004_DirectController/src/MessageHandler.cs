/*
 * Parses queued client subscription commands on a background thread and applies them to the BSEINX
 * controller's data collection. Enqueue accepts raw messages from any thread, and the worker
 * drains the queue, sleeps 100 ms and repeats until mblnStopMessageProcessing is set.
 * ProcessMessage splits a message on '|' and picks a branch by comparing field 0,
 * case-insensitively, with the ClientMessageCode names. It then splits the script list on '~' and
 * each script on '^', and calls the matching add or remove method only for entries with five parts
 * whose exchange and market parts are "5" and "3". OPENINDEX and CLOSEINDEX only toggle
 * GetIndexBCast.
 */
using DirectController;
using System;
using System.Threading;
using System.Collections.Concurrent;

public class MessageHandler
{
    private Thread mobjMessageProcessingThread;
    /// <summary>
    /// ConcurrentQueue is unbounded, so producers never wait and entries accumulate if processing
    /// falls behind.
    /// </summary>
    private ConcurrentQueue<string> mobjMessageProcessingQueue;
    /// <summary>
    /// Setting this true stops the worker after its current drain and sleep; messages still queued
    /// then are not processed.
    /// </summary>
    public bool mblnStopMessageProcessing;

    /// <summary>
    /// The queue is created before the thread, so the worker never reads a null queue. A failure
    /// here is logged, and if the queue was not created, Enqueue drops every message.
    /// </summary>
    public MessageHandler()
    {
        try
        {
            mobjMessageProcessingQueue = new ConcurrentQueue<string>();
            mobjMessageProcessingThread = new Thread(new ThreadStart(StartMessageProcessingData));
            mobjMessageProcessingThread.Name = "ClientMessageProcesing";
            mobjMessageProcessingThread.Priority = ThreadPriority.AboveNormal;
            mobjMessageProcessingThread.Start();
        }
        catch (Exception ex)
        {
            modMain.WriteToLogFile("Error In StartClientMessageProcesingThread : " + ex.Message);
        }
    }
    /// <summary>
    /// Each message gets its own try, so a bad message is logged and the rest of the queue still
    /// drains; the outer catch keeps the loop alive for anything else.
    /// </summary>
    private void StartMessageProcessingData()
    {
        string lstrMessage = null;
        while (this.mblnStopMessageProcessing == false)
        {
            try
            {
                while (mobjMessageProcessingQueue.Count > 0)
                {
                    try
                    {
                        // The null check skips a failed dequeue and any null message, because
                        // Enqueue here does not reject nulls.
                        mobjMessageProcessingQueue.TryDequeue(out lstrMessage);
                        if (lstrMessage != null)
                        {
                            ProcessMessage(lstrMessage);
                        }
                    }
                    catch (Exception ex)
                    {
                        modMain.WriteToLogFile("Error while iterating through a record in StartMessageProcessingData!!! " + ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                modMain.WriteToLogFile("Error while iterating through a record in StartMessageProcessingData!!! " + ex.Message);
            }
            Thread.Sleep(100);
        }
        modMain.WriteToLogFile(" Process MessageProcessingData Thread Exiting!!!! ");
    }
    /// <summary>
    /// Every message needs at least three '|' fields, since the login key sits at index 2. A field
    /// 0 that matches no code is logged as unhandled; lowercase connect or disconnect lines that
    /// slipped past ClientHandler's case-sensitive prefix test end up there too.
    /// </summary>
    private void ProcessMessage(string pstrMessage)
    {
        try
        {
            string ReceivedBinaryData = pstrMessage;
            string[] strMsgDataArray = ReceivedBinaryData.Split(modMain.MessageSeprator);

            if (strMsgDataArray.Length >= 3)
            {
                // The market-picture list is field 3 and exists only when there are more than
                // three fields. For example, "OPENMBP|u1|k1|A^5^3^101^x~B^5^3^202^y" gives two
                // entries. Each passes the filter, and AddMarketPictureScriptCodeOpenMessage is
                // called with key k1, code 101 or 202 and the whole entry text.
                if (strMsgDataArray[0].ToUpper() == ClientMessageCode.OPENMBP.ToString().ToUpper())
                {
                    string[] strScripts = null;
                    if (strMsgDataArray.Length > 3)
                        strScripts = strMsgDataArray[(int)MarketMBPMessage60.ScriptCodes].Split(modMain.DataSeprator);

                    if (strScripts != null && strScripts.Length > 0)
                    {
                        for (int i = 0; i < strScripts.Length; i++)
                        {
                            // Parts are indexed by the Message enum. An entry with other than five
                            // parts, or with another exchange or market value, is skipped
                            // silently.
                            string[] strScript = strScripts[i].Split('^');
                            // A non-numeric code makes Convert.ToInt64 throw, and ProcessMessage's
                            // catch then abandons the remaining entries of this message.
                            if (strScript.Length == 5 && modMain.gobjBSEINXDirectController != null && strScript[(int)Message.Exchange] == "5" &&
                                strScript[(int)Message.Market] == "3" && modMain.gobjBSEINXDirectController.GetDataCollection != null)
                                modMain.gobjBSEINXDirectController.GetDataCollection.AddMarketPictureScriptCodeOpenMessage(strMsgDataArray[(int)MarketMBPMessage60.LoginKey].ToString(), Convert.ToInt64(strScript[(int)Message.ScriptCode]), strScripts[i].ToString());
                        }
                    }
                }
                else if (strMsgDataArray[0].ToUpper() == ClientMessageCode.CLOSEMBP.ToString().ToUpper())
                {
                    // Mirrors OPENMBP, removing each matching entry from the market-picture
                    // subscriptions for this key.
                    string[] strScripts = null;
                    if (strMsgDataArray.Length > 3)
                        strScripts = strMsgDataArray[(int)MarketMBPMessage60.ScriptCodes].Split(modMain.DataSeprator);

                    if (strScripts != null && strScripts.Length > 0)
                    {
                        for (int i = 0; i < strScripts.Length; i++)
                        {
                            string[] strScript = strScripts[i].Split('^');
                            if (strScript.Length == 5 && strScript[(int)Message.Exchange] == "5" &&
                                strScript[(int)Message.Market] == "3" && modMain.gobjBSEINXDirectController != null && modMain.gobjBSEINXDirectController.GetDataCollection != null)
                                modMain.gobjBSEINXDirectController.GetDataCollection.RemoveMarketPictureScriptCodeOnCloseMessage(strMsgDataArray[(int)MarketMBPMessage60.LoginKey].ToString(), Convert.ToInt64(strScript[(int)Message.ScriptCode]), strScripts[i].ToString());
                        }
                    }
                }
                else if (strMsgDataArray[0].ToUpper() == ClientMessageCode.OPEN.ToString().ToUpper())
                {
                    // Market-watch messages carry a watch id at field 3, so the script list moves
                    // to field 4 and needs more than four fields. The key is read through
                    // MarketMBPMessage60.LoginKey, which is also 2, like
                    // MarketWatchMessage61.LoginKey. The watch id is not passed on.
                    string[] strScripts = null;
                    if (strMsgDataArray.Length > 4)
                        strScripts = strMsgDataArray[(int)MarketWatchMessage61.ScriptCodes].Split(modMain.DataSeprator);

                    if (strScripts != null && strScripts.Length > 0)
                    {
                        for (int i = 0; i < strScripts.Length; i++)
                        {
                            string[] strScript = strScripts[i].Split('^');

                            if (strScript.Length == 5 && strScript[(int)Message.Exchange] == "5" &&
                                strScript[(int)Message.Market] == "3" && modMain.gobjBSEINXDirectController != null && modMain.gobjBSEINXDirectController.GetDataCollection != null)
                                modMain.gobjBSEINXDirectController.GetDataCollection.AddMarketWatchScriptCodeOpenMessage(strMsgDataArray[(int)MarketMBPMessage60.LoginKey].ToString(), Convert.ToInt64(strScript[(int)Message.ScriptCode]), strScripts[i].ToString());
                        }
                    }
                }
                else if (strMsgDataArray[0].ToUpper() == ClientMessageCode.CLOSE.ToString().ToUpper())
                {
                    // Uses the same layout as OPEN and removes matching entries from the
                    // market-watch subscriptions.
                    string[] strScripts = null;
                    if (strMsgDataArray.Length > 4)
                        strScripts = strMsgDataArray[(int)MarketWatchMessage61.ScriptCodes].Split(modMain.DataSeprator);

                    if (strScripts != null && strScripts.Length > 0)
                    {
                        for (int i = 0; i < strScripts.Length; i++)
                        {
                            string[] strScript = strScripts[i].Split('^');
                            if (strScript.Length == 5 && strScript[(int)Message.Exchange] == "5" &&
                                strScript[(int)Message.Market] == "3" && modMain.gobjBSEINXDirectController != null && modMain.gobjBSEINXDirectController.GetDataCollection != null)
                                modMain.gobjBSEINXDirectController.GetDataCollection.RemoveMarketWatchScriptCodeOnCloseMessage(strMsgDataArray[(int)MarketMBPMessage60.LoginKey].ToString(), Convert.ToInt64(strScript[(int)Message.ScriptCode]), strScripts[i].ToString());
                        }
                    }
                }
                else if (strMsgDataArray[0].ToUpper() == ClientMessageCode.Remove.ToString().ToUpper())
                {
                    // Handled exactly like CLOSE, with the same layout and the same removal call.
                    string[] strScripts = null;
                    if (strMsgDataArray.Length > 4)
                        strScripts = strMsgDataArray[(int)MarketWatchMessage61.ScriptCodes].Split(modMain.DataSeprator);

                    if (strScripts != null && strScripts.Length > 0)
                    {
                        for (int i = 0; i < strScripts.Length; i++)
                        {
                            string[] strScript = strScripts[i].Split('^');
                            if (strScript.Length == 5 && strScript[(int)Message.Exchange] == "5" &&
                                strScript[(int)Message.Market] == "3" && modMain.gobjBSEINXDirectController != null && modMain.gobjBSEINXDirectController.GetDataCollection != null)
                                modMain.gobjBSEINXDirectController.GetDataCollection.RemoveMarketWatchScriptCodeOnCloseMessage(strMsgDataArray[(int)MarketMBPMessage60.LoginKey].ToString(), Convert.ToInt64(strScript[(int)Message.ScriptCode]), strScripts[i].ToString());
                        }
                    }
                }
                else if (strMsgDataArray[0].ToUpper() == ClientMessageCode.OPENCONCISEINDEX.ToString().ToUpper())
                {
                    // Concise index messages use the MBP layout with the list at field 3. The
                    // value passed on, however, is part 0 of each entry (CommonToken) converted
                    // with ToInt32, not the part-3 script code.
                    string[] strScripts = null;
                    if (strMsgDataArray.Length > 3)
                        strScripts = strMsgDataArray[3].Split(modMain.DataSeprator);

                    if (strScripts != null && strScripts.Length > 0)
                    {
                        for (int i = 0; i < strScripts.Length; i++)
                        {
                            string[] strScript = strScripts[i].Split('^');
                            if (strScript.Length == 5 && strScript[(int)Message.Exchange] == "5" &&
                                strScript[(int)Message.Market] == "3" && modMain.gobjBSEINXDirectController != null && modMain.gobjBSEINXDirectController.GetDataCollection != null)
                                modMain.gobjBSEINXDirectController.GetDataCollection.AddIndexOpenMessage(strMsgDataArray[(int)MarketMBPMessage60.LoginKey].ToString(), Convert.ToInt32(strScript[(int)Message.CommonToken]), strScripts[i].ToString());
                        }
                    }
                }
                else if (strMsgDataArray[0].ToUpper() == ClientMessageCode.CLOSECONCISEINDEX.ToString().ToUpper())
                {
                    // Mirrors OPENCONCISEINDEX, removing the index entry for this key.
                    string[] strScripts = null;
                    if (strMsgDataArray.Length > 3)
                        strScripts = strMsgDataArray[3].Split(modMain.DataSeprator);

                    if (strScripts != null && strScripts.Length > 0)
                    {
                        for (int i = 0; i < strScripts.Length; i++)
                        {
                            string[] strScript = strScripts[i].Split('^');
                            if (strScript.Length == 5 && strScript[(int)Message.Exchange] == "5" &&
                                strScript[(int)Message.Market] == "3" && modMain.gobjBSEINXDirectController != null && modMain.gobjBSEINXDirectController.GetDataCollection != null)
                                modMain.gobjBSEINXDirectController.GetDataCollection.RemoveIndexCloseMessage(strMsgDataArray[(int)MarketMBPMessage60.LoginKey].ToString(), Convert.ToInt32(strScript[(int)Message.CommonToken]), strScripts[i].ToString());
                        }
                    }
                }
                else if (strMsgDataArray[0].ToUpper() == ClientMessageCode.OPENINDEX.ToString().ToUpper())
                {
                    // Sets a single flag on the collection rather than a per-key subscription;
                    // fields beyond the three required ones are ignored.
                    if (modMain.gobjBSEINXDirectController != null)
                        modMain.gobjBSEINXDirectController.GetDataCollection.GetIndexBCast = true;
                }
                else if (strMsgDataArray[0].ToUpper() == ClientMessageCode.CLOSEINDEX.ToString().ToUpper())
                {
                    if (modMain.gobjBSEINXDirectController != null)
                        modMain.gobjBSEINXDirectController.GetDataCollection.GetIndexBCast = false;
                }
                else
                {
                    modMain.WriteToLogFile("Unhandled Data : " + pstrMessage);
                }
            }
            else
            {
                // Fewer than three fields ends here, including an empty message.
                modMain.WriteToLogFile("Unknown Data : " + pstrMessage);
            }
        }
        catch (Exception ex)
        {
            modMain.WriteToLogFile("Error While ClientProcessMessage : " + ex.Message);
        }
    }
    /// <summary>
    /// Callable from any thread. Null messages are queued too and later skipped by the worker;
    /// messages are dropped only if the constructor failed before the queue existed.
    /// </summary>
    public void Enqueue(string pstrMessage)
    {
        if (mobjMessageProcessingQueue != null)
            mobjMessageProcessingQueue.Enqueue(pstrMessage);
    }
}
