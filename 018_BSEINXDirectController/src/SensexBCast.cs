/*
 * Parses an index datagram. The header goes into the base fields, then each 36-byte record (six
 * Int32 values and 12 name bytes) becomes a SubStructure with the header time, is kept as
 * objSubStructure and is raised to the controller. IndexCode is read straight from the wire, so no
 * common-token lookup is made. No Source or Market is stamped. An exception is logged and skips
 * the remaining records.
 */
using System;
using System.IO;
using System.Text;
using DirectMessageController;

namespace BSEINXDirectController
{
    /// <summary>
    /// Decodes the index broadcast (INDEX_BCAST). Record layout, NoOfRecs times:
    ///   Int32 IndexCode (the common token clients subscribe with), IndexHigh, IndexLow,
    ///   IndexOpen, IndexClose, IndexValue (two implied decimals),
    ///   IndexId: INDEX_ID_LENGTH ASCII bytes padded with NULs.
    /// Time is the header's.
    /// </summary>
    public class SensexBCast : SensexBCastBase
    {
        private BSEINXDirectController mobjController;

        public SensexBCast(BSEINXDirectController pobjController)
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
                    lobjRecord.IndexCode = lobjReader.ReadInt32();
                    lobjRecord.IndexHigh = lobjReader.ReadInt32();
                    lobjRecord.IndexLow = lobjReader.ReadInt32();
                    lobjRecord.IndexOpen = lobjReader.ReadInt32();
                    lobjRecord.IndexClose = lobjReader.ReadInt32();
                    // A raw scaled value: 2543210 stands for 25432.10.
                    lobjRecord.IndexValue = lobjReader.ReadInt32();
                    // Near the end of the stream, ReadBytes returns fewer bytes instead of
                    // throwing, so a short name field is decoded as far as it goes. Encoding.ASCII
                    // turns bytes above 127 into '?'. Only trailing NULs are trimmed: a
                    // 5-character name followed by 7 NULs gives those 5 characters, while a NUL in
                    // the middle stays in the string.
                    lobjRecord.IndexId = Encoding.ASCII.GetString(lobjReader.ReadBytes(BroadcastLayout.INDEX_ID_LENGTH)).TrimEnd('\0');
                    lobjRecord.Time = lobjHeader.Time;
                    objSubStructure = lobjRecord;
                    mobjController.RaiseMessage(lobjRecord, GetType());
                }
            }
            catch (Exception ex)
            {
                Global.WriteToLogFile("Error In SensexBCast MessageProcess : " + ex.Message);
            }
        }
    }
}
