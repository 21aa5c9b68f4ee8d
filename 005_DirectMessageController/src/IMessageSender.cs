/*
 * Contract for objects that copy in a source message and then return it as text.
 */
using System;

namespace DirectMessageController
{
  public interface IMessageSender
  {
    void FillMessage(object pobjMessage, Type pobjMessageType);
    string GetMessage();
  }
}
