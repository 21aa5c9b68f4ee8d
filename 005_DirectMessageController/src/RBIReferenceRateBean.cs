/*
 * Turns one reference rate SubStructure into a pipe-separated line headed by 69. FillMessage
 * stores the asset ID, rate and time, and GetMessage writes them with the rate divided by 10000
 * and a change that is always 0. FillMessage must run first. Both methods log and swallow
 * exceptions, and GetMessage returns null if building the line fails.
 */
using DirectMessageController;
using System;
using System.Linq;
using System.Text;

namespace DirectMessageController
{
    public class RBIReferenceRateBean : IMessageSender
    {
        private int MessageIdentifier = 69;
        private string IndexId;
        private long IndexValue, IndexChangeValue;
        private string Time;
        private long IndexCode;

        public long INDEXCODE
        {
            get { return IndexCode; }
            set { IndexCode = value; }
        }
        public void FillMessage(object pobjMessage, Type pobjMessageType)
        {
            try
            {
                RBIReferenceRateBase.SubStructure objSubStructure = (RBIReferenceRateBase.SubStructure)pobjMessage;

                // IDs 600 to 603 set a currency pair name in IndexId. Any other ID is logged and
                // leaves IndexId as it was, null on a new instance, while the rest of the message
                // is still filled.
                switch (objSubStructure.UnderlyingAssetID)
                {
                    case 600:
                        IndexId = "USD-INR";
                        break;
                    case 601:
                        IndexId = "GBP-INR";
                        break;
                    case 602:
                        IndexId = "JPY-INR";
                        break;
                    case 603:
                        IndexId = "EUR-INR";
                        break;
                    default:
                        Global.WriteToLogFile("RBIReferenceRate - Unhandled UnderlyingAssetID :: " + objSubStructure.UnderlyingAssetID);
                        break;
                }
                IndexValue = objSubStructure.RBIRate;
                IndexChangeValue = 0;
                Time = objSubStructure.Time;
                // The asset ID itself, not the pair name, becomes the code written as the second
                // field.
                INDEXCODE = objSubStructure.UnderlyingAssetID;
            }
            catch (Exception objException)
            {
                Global.WriteToLogFile("Error in  FillMessage RBIReferenceRateBean : " + objException.Message.ToString());
            }
        }

        public string GetMessage()
        {
            try
            {
                StringBuilder objStringBuilder = new StringBuilder();

                objStringBuilder.Append(MessageIdentifier);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(INDEXCODE);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                // The rate is divided by 10000 exactly, so RBIRate 123456 prints 12.3456 and a
                // line for ID 600 begins "69|600|12.3456|", followed by the zero change, the time
                // and a trailing separator.
                objStringBuilder.Append((decimal)IndexValue / 10000);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append((decimal)IndexChangeValue / 10000);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                objStringBuilder.Append(Time);
                objStringBuilder.Append(Global.gstrMessageSeprator);
                return objStringBuilder.ToString();
            }
            catch (Exception objException)
            {
                Global.WriteToLogFile("Error in  GetMessage RBIReferenceRateBean : " + objException.Message.ToString());
            }
            return null;

        }
    }
}
