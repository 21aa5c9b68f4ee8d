/*
 * Reads the client listen endpoint and the BSEINX multicast settings from the application
 * configuration into shared modMain fields, creates the shared ClientHandler, and, when IsBSEINX
 * is set, obtains a BSEINXDirectController, subscribes to its messages and log output, and starts
 * it. Each message the controller raises is routed by its type name into a message bean. The bean
 * supplies the token or index code used to fetch recipient client lists from the controller's data
 * collection. Each non-empty list, together with the bean's GetMessage text, is wrapped in a
 * ClientData and enqueued on modMain.gobjClientHandler for delivery. Configuration or startup
 * errors are logged, and startup stops at the failing step.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Net;
using DirectMessageController;
using BSEINXDirectController;

namespace DirectController
{
    public class BSEStartup
    {
        /// <summary>
        /// Runs startup once, in order. Tracing starts first so the later log calls have somewhere
        /// to write. Every configuration key is read before the controller is created. Any
        /// exception from a missing key, a bad IP or a failed parse ends the method at the catch,
        /// which only logs it. Nothing is rethrown to Main.
        /// </summary>
        public void StartProcess()
        {
            try
            {
                modMain.StartTracing();
                modMain.WriteToLogFile("Application Start : " + DateTime.Now.ToString());
                AppSettingsReader reader = new AppSettingsReader();

                // IPAddress.Parse throws on text that is not a literal address, so host names are
                // rejected here.
                String strClientListenIP = reader.GetValue("ClientListenIP", typeof(System.String)).ToString();
                modMain.gobjClientListenIP = IPAddress.Parse(strClientListenIP);

                // GetValue already converts the setting to Int32; the ToString and int.Parse round
                // trip gives the same number.
                modMain.gintClientListenPort = int.Parse(reader.GetValue("ClientListenPort", typeof(System.Int32)).ToString());

                // Library log lines are routed into the application's own log file through
                // WriteLogToLogFile.
                DirectMessageController.Global.LogWriter += new DirectMessageController.Global.LogWriting(WriteLogToLogFile);

                modMain.gobjClientHandler = new ClientHandler();

                modMain.gblnIsBSEINX = (Boolean)reader.GetValue("IsBSEINX", typeof(System.Boolean));
                // The multicast settings are parsed whether or not IsBSEINX is true, so invalid
                // values abort startup even when the feed is not used.
                string strBSEINXMultiCastIP = reader.GetValue("BSEINXMultiCastIP", typeof(System.String)).ToString();
                string strBSEINXMultiCastInterfaceIP = reader.GetValue("BSEINXMultiCastInterfaceIP", typeof(System.String)).ToString();
                modMain.gintBSEINXUDPPortToListen = int.Parse(reader.GetValue("BSEINXMultiCastPort", typeof(System.Int32)).ToString());
                modMain.gobjBSEINXUDPIPAddressToListen = IPAddress.Parse(strBSEINXMultiCastIP);
                modMain.gobjBSEINXUDPInterfaceIP = IPAddress.Parse(strBSEINXMultiCastInterfaceIP);

                // With IsBSEINX false, no feed controller is created and no broadcasts reach the
                // client handler from this class.
                if (modMain.gblnIsBSEINX)
                {
                    // The shared instance is kept in modMain so the message handler below can
                    // reach its GetDataCollection for recipient lookups.
                    modMain.gobjBSEINXDirectController = BSEINXDirectController.BSEINXDirectController.GetInstance(modMain.gobjBSEINXUDPIPAddressToListen, modMain.gobjBSEINXUDPInterfaceIP,
                        modMain.gintBSEINXUDPPortToListen, 3);
                    // Both handlers are attached before StartProcess is called on the controller.
                    modMain.gobjBSEINXDirectController.onMessageReceive += new BSEINXDirectController.BSEINXDirectController.MyEventDelegate(gobjBSEINXDirectController_onMessageReceive);
                    BSEINXDirectController.Global.LogWriter += new BSEINXDirectController.Global.LogWriting(WriteLogToLogFile);
                    modMain.gobjBSEINXDirectController.StartProcess();
                }



            }
            catch (Exception ex)
            {
                modMain.WriteToLogFile("Error In Reading BSEConfigration : " + ex.Message);
            }
        }

        private void CasheBSECurrencyContract()
        {




        }


        /// <summary>
        /// Receives each decoded feed message, chooses a case by the message type's Name, and
        /// enqueues zero or more ClientData items. Any exception inside a case is logged with its
        /// message. The rest of that message's work is skipped, and the handler returns normally,
        /// so later messages are still handled.
        /// </summary>
        void gobjBSEINXDirectController_onMessageReceive(MyEventArgs args)
        {
            try
            {
                switch (args.objMessageType.Name.ToString())
                {
                    // One market picture broadcast yields two client messages from the same raw
                    // payload. A market-by-price message goes to the clients returned by
                    // GetClientCollectionForMarketByPrice60 for its token. A market-watch message
                    // goes to the GetClientCollectionForMarketWatch61 clients.
                    case "DirectMarketPictureBCast":
                        MarketPictureMessageBean marketPictureMessage = new MarketPictureMessageBean();
                        marketPictureMessage.FillMessage(args.objMessage, args.objMessageType);
                        if (marketPictureMessage != null)
                        {
                            List<string> list60 = modMain.gobjBSEINXDirectController.GetDataCollection.GetClientCollectionForMarketByPrice60(marketPictureMessage.TOKEN);
                            // A ClientData is enqueued only when the list has at least one client,
                            // so empty subscriptions create no queue traffic.
                            if (list60.Count > 0)
                            {
                                ClientData clientData = new ClientData();
                                clientData.objClientList = list60;
                                clientData.strData = marketPictureMessage.GetMessage();
                                modMain.gobjClientHandler.Enqueue(clientData);
                            }
                        }

                        MarketWatchMessageBean marketWatchMessage = new MarketWatchMessageBean();
                        marketWatchMessage.FillMessage(args.objMessage, args.objMessageType);
                        if (marketWatchMessage != null)
                        {
                            // The market-watch recipients are looked up with the TOKEN of the
                            // picture bean filled from the same message, not the watch bean's own
                            // fields.
                            List<string> list67 = modMain.gobjBSEINXDirectController.GetDataCollection.GetClientCollectionForMarketWatch61(marketPictureMessage.TOKEN);
                            if (list67.Count > 0)
                            {
                                ClientData clientData = new ClientData();
                                clientData.objClientList = list67;
                                clientData.strData = marketWatchMessage.GetMessage();
                                modMain.gobjClientHandler.Enqueue(clientData);
                            }
                        }

                        break;
                    // The spread broadcast follows the same two-output path as
                    // DirectMarketPictureBCast, using its own bean instances.
                    case "DirectMarketPictureSpreadBCast":
                        MarketPictureMessageBean marketPictureMessageSpread = new MarketPictureMessageBean();
                        marketPictureMessageSpread.FillMessage(args.objMessage, args.objMessageType);
                        if (marketPictureMessageSpread != null)
                        {
                            List<string> list60 = modMain.gobjBSEINXDirectController.GetDataCollection.GetClientCollectionForMarketByPrice60(marketPictureMessageSpread.TOKEN);
                            if (list60.Count > 0)
                            {
                                ClientData clientData = new ClientData();
                                clientData.objClientList = list60;
                                clientData.strData = marketPictureMessageSpread.GetMessage();
                                modMain.gobjClientHandler.Enqueue(clientData);
                            }
                        }

                        MarketWatchMessageBean marketWatchMessageSpread = new MarketWatchMessageBean();
                        marketWatchMessageSpread.FillMessage(args.objMessage, args.objMessageType);
                        if (marketWatchMessageSpread != null)
                        {
                            List<string> list67 = modMain.gobjBSEINXDirectController.GetDataCollection.GetClientCollectionForMarketWatch61(marketPictureMessageSpread.TOKEN);
                            if (list67.Count > 0)
                            {
                                ClientData clientData = new ClientData();
                                clientData.objClientList = list67;
                                clientData.strData = marketWatchMessageSpread.GetMessage();
                                modMain.gobjClientHandler.Enqueue(clientData);
                            }
                        }
                        break;

                    // Open interest updates are sent to the same market-by-price subscriber list
                    // as market pictures for that token.
                    case "OpenIntrestBCast":
                        OpenIntrestMessageBean OpenIntrestBCast = new OpenIntrestMessageBean();
                        OpenIntrestBCast.FillMessage(args.objMessage, args.objMessageType);
                        if (OpenIntrestBCast != null)
                        {
                            List<string> clientList = modMain.gobjBSEINXDirectController.GetDataCollection.GetClientCollectionForMarketByPrice60(OpenIntrestBCast.TOKEN);
                            if (clientList.Count > 0)
                            {
                                ClientData clientData = new ClientData();
                                clientData.objClientList = clientList;
                                clientData.strData = OpenIntrestBCast.GetMessage();
                                modMain.gobjClientHandler.Enqueue(clientData);
                            }
                        }
                        break;
                    // The RBI reference rate goes to every client that GetAllClient returns,
                    // regardless of subscriptions.
                    case "RBIReferenceRateBCast":
                        RBIReferenceRateBean RBIReferenceRateBCast = new RBIReferenceRateBean();
                        RBIReferenceRateBCast.FillMessage(args.objMessage, args.objMessageType);
                        if (RBIReferenceRateBCast != null)
                        {
                            List<string> clientList = modMain.gobjBSEINXDirectController.GetDataCollection.GetAllClient();
                            if (clientList.Count > 0)
                            {
                                ClientData clientData = new ClientData();
                                clientData.objClientList = clientList;
                                clientData.strData = RBIReferenceRateBCast.GetMessage();
                                modMain.gobjClientHandler.Enqueue(clientData);
                            }
                        }
                        break;
                    case "TimeBCast":
                        TimeMessageBean TimeBCast = new TimeMessageBean();
                        TimeBCast.FillMessage(args.objMessage, args.objMessageType);
                        // The all-client list is fetched before the check, so the lookup happens
                        // even when the time message is not sent.
                        List<string> allClientList = modMain.gobjBSEINXDirectController.GetDataCollection.GetAllClient();

                        if (TimeBCast != null && allClientList.Count > 0)
                        {

                            ClientData clientData = new ClientData();
                            clientData.objClientList = allClientList;
                            clientData.strData = TimeBCast.GetMessage();
                            modMain.gobjClientHandler.Enqueue(clientData);

                        }
                        break;
                    // A Sensex broadcast always attempts the concise index message. The full
                    // indices message is added only when the data collection's GetIndexBCast flag
                    // is true.
                    case "SensexBCast":
                        ConciseIndicesMessageBean conciseIndicesMessage = new ConciseIndicesMessageBean();
                        conciseIndicesMessage.FillMessage(args.objMessage, args.objMessageType);
                        // INDEXCODE is cast to int to match the index-subscription lookup key.
                        List<string> listIndex = modMain.gobjBSEINXDirectController.GetDataCollection.GetClientCollectionForConciseIndex69((int)conciseIndicesMessage.INDEXCODE);
                        if (listIndex.Count > 0)
                        {
                            ClientData clientData = new ClientData();
                            clientData.objClientList = listIndex;
                            clientData.strData = conciseIndicesMessage.GetMessage();
                            modMain.gobjClientHandler.Enqueue(clientData);
                        }

                        // The full indices message is filled from the same raw payload and sent to
                        // all clients, not only index subscribers.
                        if (modMain.gobjBSEINXDirectController.GetDataCollection.GetIndexBCast)
                        {
                            IndicesMessageBean indicesMessage = new IndicesMessageBean();
                            indicesMessage.FillMessage(args.objMessage, args.objMessageType);
                            List<string> listAllClient = modMain.gobjBSEINXDirectController.GetDataCollection.GetAllClient();
                            if (listAllClient.Count > 0)
                            {
                                ClientData clientData = new ClientData();
                                clientData.objClientList = listAllClient;
                                clientData.strData = indicesMessage.GetMessage();
                                modMain.gobjClientHandler.Enqueue(clientData);
                            }
                        }
                        break;

                    // Unrecognised message types are only logged; no client receives them.
                    default:
                        WriteLogToLogFile("BSEINXDirectController - Unhandled Code :: " + args.objMessageType.Name.ToString());
                        break;
                }
            }
            catch (Exception ex)
            {
                modMain.WriteToLogFile("Error In Reading gobjBSEINXDirectController_onMessageReceive : " + ex.Message);
            }
        }

        /// <summary>
        /// Adapter whose signature fits both libraries' LogWriting delegates, so their log lines go
        /// through modMain.WriteToLogFile.
        /// </summary>
        private void WriteLogToLogFile(String pstrMessage)
        {
            modMain.WriteToLogFile(pstrMessage);
        }
    }
}
