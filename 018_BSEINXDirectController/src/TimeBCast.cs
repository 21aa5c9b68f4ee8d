/*
 * Parses a time datagram's header into the decoder's own fields, stamps the source and market, and
 * raises the decoder object itself. Receivers therefore share one instance whose fields the next
 * time packet overwrites. A buffer shorter than the header logs the error and raises nothing.
 */
using System;
using System.IO;
using DirectMessageController;

namespace BSEINXDirectController
{
    /// <summary>
    /// Decodes the exchange time broadcast (TIME_BCAST): the header alone, no records. The decoder
    /// itself is what TimeMessageBean reads.
    /// </summary>
    public class TimeBCast : TimeBCastBase
    {
        private BSEINXDirectController mobjController;

        public TimeBCast(BSEINXDirectController pobjController)
        {
            mobjController = pobjController;
        }

        public override void MessageProcess(byte[] pobjBytes)
        {
            try
            {
                // Only the header is read. Bytes after its 28 bytes are ignored, and NoOfRecs is
                // not kept.
                BroadcastHeader lobjHeader = BroadcastLayout.ReadHeader(new BinaryReader(new MemoryStream(pobjBytes)));
                MessageType = lobjHeader.MessageType;
                Hour = lobjHeader.Hour;
                Minute = lobjHeader.Minute;
                Second = lobjHeader.Second;
                MilliSecond = lobjHeader.Millisecond;
                Source = BSEINXDirectController.SOURCE;
                Market = mobjController.Market;
                mobjController.RaiseMessage(this, GetType());
            }
            catch (Exception ex)
            {
                Global.WriteToLogFile("Error In TimeBCast MessageProcess : " + ex.Message);
            }
        }
    }
}
