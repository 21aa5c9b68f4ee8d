/*
 * Parses a reference rate datagram. The header goes into the base fields, then each 8-byte record
 * becomes a SubStructure, is kept as objSubStructure and is raised to the controller. Unlike the
 * market picture and open interest decoders, it stamps no Source, Market or CommonCode. An
 * exception, such as a buffer shorter than NoOfRecs records, is logged and skips the remaining
 * records.
 */
using System;
using System.IO;
using DirectMessageController;

namespace BSEINXDirectController
{
    /// <summary>
    /// Decodes the reference rate broadcast (RBI_REFERENCE_RATE_BCAST). Record layout, NoOfRecs
    /// times: Int32 UnderlyingAssetID, Int32 RBIRate (four implied decimals). Time is the header's.
    /// </summary>
    public class RBIReferenceRateBCast : RBIReferenceRateBase
    {
        private BSEINXDirectController mobjController;

        public RBIReferenceRateBCast(BSEINXDirectController pobjController)
        {
            mobjController = pobjController;
        }

        public override void MessageProcess(byte[] pobjBytes)
        {
            try
            {
                BinaryReader lobjReader = new BinaryReader(new MemoryStream(pobjBytes));
                BroadcastHeader lobjHeader = BroadcastLayout.ReadHeader(lobjReader);
                MessageType = lobjHeader.MessageType;
                Hour = lobjHeader.Hour;
                Minute = lobjHeader.Minute;
                Seconds = lobjHeader.Second;
                MiliSeconds = lobjHeader.Millisecond;
                NoOfRecs = lobjHeader.NoOfRecs;

                for (int i = 0; i < NoOfRecs; i++)
                {
                    SubStructure lobjRecord = new SubStructure();
                    lobjRecord.UnderlyingAssetID = lobjReader.ReadInt32();
                    // The rate is kept as the raw scaled integer: a wire value of 834500 stands
                    // for 83.4500, and no division is done here.
                    lobjRecord.RBIRate = lobjReader.ReadInt32();
                    // Every record of one packet gets the same header time string.
                    lobjRecord.Time = lobjHeader.Time;
                    objSubStructure = lobjRecord;
                    mobjController.RaiseMessage(lobjRecord, GetType());
                }
            }
            catch (Exception ex)
            {
                Global.WriteToLogFile("Error In RBIReferenceRateBCast MessageProcess : " + ex.Message);
            }
        }
    }
}
