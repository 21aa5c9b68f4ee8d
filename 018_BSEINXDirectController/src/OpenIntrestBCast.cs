/*
 * Parses an open interest datagram. The header is copied into the base class's time and count
 * fields, then each 8-byte record becomes an OpenInterestDetail and is raised to the controller
 * one at a time. Any exception, such as a short buffer making BinaryReader throw
 * EndOfStreamException, is logged and ends the packet, but records already raised stay raised.
 */
using System;
using System.IO;
using DirectMessageController;

namespace BSEINXDirectController
{
    /// <summary>
    /// Decodes the open interest broadcast (OPEN_INTEREST_BCAST). Record layout, NoOfRecs times:
    ///   Int32 InstrumentId, Int32 OpenInterestQty.
    /// Source, Market and CommonCode are stamped as for the market picture.
    /// </summary>
    public class OpenIntrestBCast : OpenIntrestBCastBase
    {
        private BSEINXDirectController mobjController;

        public OpenIntrestBCast(BSEINXDirectController pobjController)
        {
            mobjController = pobjController;
        }

        public override void MessageProcess(byte[] pobjBytes)
        {
            try
            {
                // The header must be read first because ReadHeader leaves the reader at the first
                // record. A NoOfRecords of zero or less raises nothing.
                BinaryReader lobjReader = new BinaryReader(new MemoryStream(pobjBytes));
                BroadcastHeader lobjHeader = BroadcastLayout.ReadHeader(lobjReader);
                MessageType = lobjHeader.MessageType;
                Hours = lobjHeader.Hour;
                Minute = lobjHeader.Minute;
                Second = lobjHeader.Second;
                MiliSecond = lobjHeader.Millisecond;
                NoOfRecords = lobjHeader.NoOfRecs;

                for (int i = 0; i < NoOfRecords; i++)
                {
                    OpenInterestDetail lobjDetail = new OpenInterestDetail();
                    lobjDetail.InstrumentId = lobjReader.ReadInt32();
                    lobjDetail.OpenInterestQty = lobjReader.ReadInt32();
                    lobjDetail.Source = BSEINXDirectController.SOURCE;
                    lobjDetail.Market = mobjController.Market;
                    // The Int32 id widens to the long key. It gives 0 for an instrument no client
                    // has subscribed to with a script string.
                    lobjDetail.CommonCode = mobjController.GetDataCollection.GetCommonToken(lobjDetail.InstrumentId);
                    // Holds only the latest record, so after the loop it is the packet's last one.
                    stOpenInterestDetail = lobjDetail;
                    mobjController.RaiseMessage(lobjDetail, GetType());
                }
            }
            catch (Exception ex)
            {
                Global.WriteToLogFile("Error In OpenIntrestBCast MessageProcess : " + ex.Message);
            }
        }
    }
}
