/*
 * Abstract base for an index detail broadcast. Protected properties hold the sequence number,
 * record count, session and a char-based time, and objSubStructure holds one index's code, levels
 * and text ID. Derived classes implement MessageProcess.
 */
using System;

namespace DirectMessageController
{
    public abstract class SensexDetailBCastBase : IMessageProcessor
    {

        public SubStructure objSubStructure;
        public abstract void MessageProcess(byte[] pobjByte);

        #region PROPERTIES
        protected int MessageType { get; set; }
        protected Int16 SequenceNo { get; set; }
        protected Int16 NoOfRecs { get; set; }
        protected Int16 TradingSession { get; set; }
        /// <summary>
        /// Time parts are chars here rather than Int16 as in the other headers.
        /// </summary>
        protected Char Hour { get; set; }
        protected Char Minute { get; set; }
        protected Char Seconds { get; set; }
        protected String Filler { get; set; }
        #endregion

        public class SubStructure
        {
            public Int32 IndexCode;
            public Int32 IndexHigh;
            public Int32 IndexLow;
            public Int32 IndexOpen;
            public Int32 IndexClose;
            public Int32 IndexValue;
            public String IndexId;
            public Char Filler;
        }
        
    }

}
