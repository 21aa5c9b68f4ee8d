/*
 * Event arguments that carry a message object and its Type.
 */
using System;

namespace DirectMessageController
{
    public class MyEventArgs : EventArgs
    {
        public object objMessage { get; set; }
        public Type objMessageType { get; set; }
    }
}
