/*
 * Turns one index broadcast record into a short pipe-delimited text message. A caller first passes
 * the record to FillMessage, which copies the index identity, current value, change since close
 * and time into fields. It then calls GetMessage to format those fields. The two calls share only
 * this instance's fields, so GetMessage reflects whatever the last successful fill left.
 */
namespace DirectMessageController
{
    using System;
    using System.Text;

    public class ConciseIndicesMessageBean : IMessageSender
    {
        private long IndexChangeValue;
        private string IndexId;
        private long IndexValue;
        private long IndexCode;
        /// <summary>
        /// The char literal is widened to its numeric code, so GetMessage writes the identifier as
        /// digits rather than as a character.
        /// </summary>
        private int MessageIdentifier = '\x0045';
        private string Time;

        public void FillMessage(object pobjMessage, Type pobjMessageType)
        {
            try
            {
                // A record of any other type makes this cast throw before any field is assigned;
                // the catch logs it and the fields keep their previous values.
                SensexBCastBase.SubStructure structure = (SensexBCastBase.SubStructure)pobjMessage;
                this.IndexId = structure.IndexId;
                this.IndexValue = structure.IndexValue;
                // Change is the current value minus the previous close in the record's raw units,
                // e.g. value 1234567 and close 1230000 give 4567.
                this.IndexChangeValue = structure.IndexValue - structure.IndexClose;
                this.Time = structure.Time;
                this.INDEXCODE = structure.IndexCode;
            }
            catch (Exception exception)
            {
                Global.WriteToLogFile("Error in  FillMessage ConciseIndicesMessageBean : " + exception.Message.ToString());
            }
        }

        public string GetMessage()
        {
            try
            {
                // The output is five fields, each followed by a pipe, so the string always ends
                // with a trailing separator.
                StringBuilder builder = new StringBuilder();
                builder.Append(this.MessageIdentifier);
                builder.Append("|");
                builder.Append(this.INDEXCODE);
                builder.Append("|");
                // Dividing by decimal 100 turns raw values into two-place decimals, e.g. 1234567
                // becomes 12345.67 and a change of -1234 becomes -12.34.
                builder.Append(this.IndexValue / 100M);
                builder.Append("|");
                builder.Append(this.IndexChangeValue / 100M);
                builder.Append("|");
                builder.Append(this.Time);
                builder.Append("|");
                return builder.ToString();
            }
            catch (Exception exception)
            {
                Global.WriteToLogFile("Error in  GetMessage ConciseIndicesMessageBean : " + exception.Message.ToString());
            }
            // Reached only after an exception was logged, so callers get null instead of a partial
            // message.
            return null;
        }

        public long INDEXCODE
        {
            get
            {
                return this.IndexCode;
            }
            set
            {
                this.IndexCode = value;
            }
        }
    }
}
