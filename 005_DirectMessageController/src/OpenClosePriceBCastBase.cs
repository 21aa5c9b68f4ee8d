/*
 * Abstract base for an open or close price broadcast. Protected properties hold the header time
 * and the record count, and objSubStructure holds one instrument's price and flag characters.
 * Derived classes implement MessageProcess over the raw bytes.
 */
using System;

namespace DirectMessageController
{
    public abstract class OpenClosePriceBCastBase : IMessageProcessor
    {
        public SubStructure objSubStructure;
        public abstract void MessageProcess(byte[] pobjByte);

        #region PROPERTIES

        protected int MessageType { get; set; }
        protected int ReservedField { get; set; }
        protected int ReservedField1 {get;set;}
        protected UInt16 ReservedField2 {get;set;}
        protected Int16 Hour { get; set; }
        protected Int16 Minute { get; set; }
        protected Int16 Seconds { get; set; }
        protected Int16 MiliSeconds { get; set; }
        protected Int16 ReservedField3 { get; set; }
        protected Int16 ReservedField4 { get; set; }
        protected Int16 NoOfRecs { get; set; }
        #endregion

        public class SubStructure
        {
            /// <summary>
            /// InstrumentCode is an int here, while the market-picture SubStructure uses Int64.
            /// </summary>
            public int InstrumentCode;
            public Int32 Price;
            public char ReservedField5;
            public char Traded;
            public char ReservedField6;
            public char ReservedField7;
        }
    }

}
