/*
 * Abstract base for an index broadcast. Protected properties hold the header and the index value,
 * and derived classes implement MessageProcess over the raw bytes.
 */
namespace DirectMessageController
{
    abstract public class IndexBCastBase : IMessageProcessor
    {
        abstract public void MessageProcess(byte[] pobjBytes);

        #region PROPERTIES
        protected int MessageType { get; set; }
        protected short SequenceNo { get; set; }
        protected short TradingSession { get; set; }
        protected int IndexValue { get; set; }
        protected char Hour { get; set; }
        protected char Minute {get; set;}
        protected string Filler { get; set; }
        #endregion
    }
}
