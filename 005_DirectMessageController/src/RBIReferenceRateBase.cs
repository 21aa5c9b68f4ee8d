/*
 * Abstract base for a reference rate broadcast. objSubStructure holds one rate with its time, date
 * and underlying asset ID, and protected properties hold the header. Derived classes implement
 * MessageProcess over the raw bytes.
 */
using System;

namespace DirectMessageController
{
    public abstract class RBIReferenceRateBase : IMessageProcessor
    {
        public SubStructure objSubStructure;
        public abstract void MessageProcess(byte[] pobjByte);
        /// <summary>
        /// RBIReferenceRateBean reads only UnderlyingAssetID, RBIRate and Time from this record,
        /// and it divides RBIRate by 10000.
        /// </summary>
        public class SubStructure
        {
            public string Time;
            public int UnderlyingAssetID;
            public int RBIRate;
            public short ReservedField1;
            public short ReservedField2;
            public string Date;
            public char ReservedField3;
        }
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
    }
}
