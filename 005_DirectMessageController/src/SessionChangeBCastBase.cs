/*
 * Abstract base for a session change broadcast. Apart from the header time and reserved fields,
 * its only payload is CurrentSession; derived classes implement MessageProcess over the raw bytes.
 */
namespace DirectMessageController
{
    public abstract class SessionChangeBCastBase : IMessageProcessor
    {
        public abstract void MessageProcess(byte[] pobjBytes);

        #region PROPERTIES
        protected int MessageType { get; set; }
        protected int ReservedField { get; set; }
        protected int ReservedField1 {get;set;}
        protected ushort ReservedField2 {get;set;}
        protected short Hour { get; set; }
        protected short Minute { get; set; }
        protected short Second { get; set; }
        protected short MilliSecond { get; set; }
        protected short ReservedField3 { get; set; }
        protected short ReservedField4 { get; set; }
        protected short ReservedField5 { get; set; }
        protected short ReservedField6 { get; set; }
        /// <summary>
        /// The session number is a short, like the other header fields.
        /// </summary>
        protected short CurrentSession { get; set; }
        protected int ReservedField7 { get; set; }
        protected char ReservedField8 { get; set; }
        protected char ReservedField9 { get; set; }
        protected string ReservedField10 { get; set; }
        #endregion
    }
}
