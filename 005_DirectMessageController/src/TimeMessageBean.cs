/*
 * Turns a TimeBCastBase object into a pipe-separated line headed by 74 that holds the time, a
 * fixed 99 and the market. FillMessage must run first. Both methods log exceptions, and GetMessage
 * then returns null.
 */
using System;
using System.Text;

namespace DirectMessageController
{
    public class TimeMessageBean : IMessageSender
    {
        private int MessageIdentifier = 74;
        private string Time;
        private Int32 Source;
        private Int32 Market;

        public void FillMessage(object pobjMessage, System.Type pobjMessageType)
        {
            try
            {
                // The whole broadcast object is passed, not a SubStructure; another type throws
                // InvalidCastException, which is caught and logged.
                TimeBCastBase objTimeBCastMessage = (TimeBCastBase)pobjMessage;

                // The parts are joined without padding, so 9, 5, 3 and 7 give "9:5:3.7".
                Time = objTimeBCastMessage.Hour + ":" + objTimeBCastMessage.Minute + ":" + objTimeBCastMessage.Second + "." + objTimeBCastMessage.MilliSecond;
                Source = objTimeBCastMessage.Source;
                Market = objTimeBCastMessage.Market;
            }
            catch (Exception objException)
            {                
                Global.WriteToLogFile("Error while FillTimeMessage : " + objException.Message);
            }
        }

        public string GetMessage()
        {
            try
            {
                StringBuilder objStringBuilder = new StringBuilder();

                objStringBuilder.Append(MessageIdentifier);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(Time);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                // The third field is the constant 99, whatever Source was copied.
                objStringBuilder.Append(99);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(Market);
                objStringBuilder.Append(Global.gstrMessageSeprator);

                // The line ends with a separator after Market, so market 1 gives
                // "74|9:5:3.7|99|1|".
                return objStringBuilder.ToString();
            }
            catch (Exception objException)
            {
                Global.WriteToLogFile("Error while GetTimeBCastMessage : " + objException.Message);
            }
            return null;
        }
    }
}
