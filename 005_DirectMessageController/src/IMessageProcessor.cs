 

/*
 * Contract for a processor that takes one message as a raw byte array.
 */
namespace DirectMessageController
{
  public interface IMessageProcessor
  {
    void MessageProcess(byte[] pobjByte);
  }
}
