/*
 * Abstract base for a futures broadcast. Protected properties hold the type, sequence and record
 * count, and objSensexFutureDetail holds one series' last traded value, difference, product code
 * and flag. Derived classes implement MessageProcess.
 */
using System;

namespace DirectMessageController
{
    public abstract class SensexFutureBCastBase : IMessageProcessor
    {
        public SensexFutureDetail objSensexFutureDetail;
        public abstract void MessageProcess(byte[] pobjBytes);
        #region PROPERTIES

        protected int MessageType { get; set; }
        protected Int16 SequenceNo { get; set; }
        protected Int16 NoOfRecs { get; set; }

        #endregion
        public class SensexFutureDetail
        {
            public int SeriesId;
            public int LastTradedValue;
            public int Difference;
            public string ProductCode;
            public char Flag;
            public string Filler;
        }
    }

}
