/*
 * Pairs a text payload with a list of client strings and has no behaviour of its own.
 */
using System.Collections.Generic;

namespace DirectMessageController
{
    public class ClientData
    {
        public List<string> objClientList;
        public string strData;
    }
}
