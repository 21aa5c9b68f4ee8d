/*
 * Abstract base for an open interest broadcast. OpenInterestDetail holds one instrument's open
 * interest quantity, value and change, together with source, market and DecimalLocator, and
 * protected properties hold the header. Derived classes implement MessageProcess over the raw
 * bytes.
 */
using System;

namespace DirectMessageController
{
    public abstract class OpenIntrestBCastBase : IMessageProcessor
    {
        public OpenInterestDetail stOpenInterestDetail;
        public abstract void MessageProcess(byte[] pobjBytes);
        
        /// <summary>
        /// Its open interest fields have the same names and types as OIDetail in OIDataCollection
        /// and as the open interest fields of the market-picture SubStructure.
        /// </summary>
        public class OpenInterestDetail
        {
            public int CommonCode;
            public int Source;
            public int Market;
            public int InstrumentId;
            public int OpenInterestQty;
            public Int64 OpenInterestValue;
            public int OpenInterestChange;
            public string ReservedField;
            public int ReservedField1;
            public short ReservedField2;
            public short ReservedField3;
            public char ReservedField4;
            public char ReservedField5;
            public string ReservedField6;
            public int DecimalLocator;
        }

        #region PROPERTIES
        protected int MessageType { get; set; }
        protected int ReserveField { get; set; }
        protected int ReserveField1 { get; set; }
        protected ushort ReserveField2 {get;set;}
        protected short Hours { get; set; }
        protected short Minute { get; set; }
        protected short Second { get; set; }
        protected short MiliSecond { get; set; }
        protected short ReserveField3 { get; set; }
        protected short ReserveField4 { get; set; }
        protected short NoOfRecords { get; set; }
        #endregion
    }
}
