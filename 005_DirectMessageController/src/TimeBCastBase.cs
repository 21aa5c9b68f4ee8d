/*
 * Abstract base for a time broadcast. Source, Market and the four time parts are public, and
 * TimeMessageBean reads them; the rest of the header stays protected. Derived classes implement
 * MessageProcess.
 */
using System;

namespace DirectMessageController
{
    public abstract class TimeBCastBase : IMessageProcessor
    {
        public Int32 Source;
        public Int32 Market;


        public abstract void MessageProcess(byte[] pobjBytes);

        #region PROPERTIES
        protected int MessageType { get; set; }
        protected int ReservedField { get; set; }
        protected int ReservedField1 { get; set; }
        protected ushort ReservedField2 { get; set; }
        /// <summary>
        /// Unpadded values; TimeMessageBean joins them as hour:minute:second.millisecond.
        /// </summary>
        public Int16 Hour { get; set; }
        public Int16 Minute { get; set; }
        public Int16 Second { get; set; }
        public Int16 MilliSecond { get; set; }
        protected Int16 ReservedField3 { get; set; }
        protected Int16 ReservedField4 { get; set; }
        protected Int16 ReservedField5 { get; set; }
        protected Char ReservedField6 { get; set; }
        protected Char ReservedField7 { get; set; }
        protected String ReservedField8 { get; set; }
        #endregion
    }
}
