/*
 * Abstract base for an index broadcast. Protected properties carry the time, record count and
 * trading session, and objSubStructure holds one index's code, high, low, open, close and current
 * value with its text ID. Derived classes implement MessageProcess over the raw bytes.
 */
using System;

namespace DirectMessageController
{
    public abstract class SensexBCastBase : IMessageProcessor
    {
        public SubStructure objSubStructure;
        public abstract void MessageProcess(byte[] pobjByte);

        #region PROPERTIES

        protected int MessageType { get; set; }
        protected int ReservedField { get; set; }
        protected int ReservedField1 { get; set; }
        protected ushort ReservedField2 {get;set;}
        protected Int16 Hour { get; set; }
        protected Int16 Minute { get; set; }
        protected Int16 Seconds { get; set; }
        protected Int16 MiliSeconds { get; set; }
        protected Int16 ReservedField3 { get; set; }
        protected Int16 TradingSession { get; set; }
        protected Int16 NoOfRecs { get; set; }
        #endregion

        /// <summary>
        /// Unlike SensexDetailBCastBase.SubStructure, this record also carries a text Time and
        /// several reserved fields.
        /// </summary>
        public class SubStructure
        {
            public string Time;
            public int IndexCode;
            public int IndexHigh;
            public int IndexLow;
            public int IndexOpen;
            public int IndexClose;
            public int IndexValue;
            public string IndexId;
            public char ReservedField1;
            public char ReservedField2;
            public char ReservedField3;
            public string ReservedField4;
            public Int16 ReservedField5;
            public Int16 ReservedField6;
        }
    }
}
