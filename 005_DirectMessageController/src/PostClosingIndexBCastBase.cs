/*
 * Abstract base for a post-closing index broadcast that holds message type, sequence number and
 * index value; derived classes implement MessageProcess.
 */
namespace DirectMessageController
{
    public abstract class PostClosingIndexBCastBase : IMessageProcessor
    {
        public abstract void MessageProcess(byte[] pobjBytes);
        
        #region PROPERTIES
        protected int MessageType { get; set; }
        protected short SequenceNo { get; set; }
        protected short Filler { get; set; }
        protected int IndexValue { get; set; }
        #endregion
    }
}
