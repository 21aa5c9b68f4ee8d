/*
 * Formats a fuller index snapshot as a pipe-delimited message: name, current, high, low, open and
 * previous close, plus the change since close. FillMessage unpacks a broadcast record into fields.
 * GetMessage later renders those fields, dividing most values by 100. The two calls communicate
 * only through this instance's fields, so FillMessage must run first for the output to carry
 * record data.
 */
namespace DirectMessageController
{
    using System;
    using System.Text;

    public class IndicesMessageBean : IMessageSender
    {
        private int ChangeInValues;
        private int CloseValue;
        private int HighValue;
        private int LowValue;
        private string Name;
        private int OpenValue;
        private int PercentageChange;
        private int MessageIdentifier = 72;
        private string Time;
        private long Value;
        private int YearlyHigh;
        private int YearlyLow;

        public void FillMessage(object pobjMessage, Type pobjMessageType)
        {
            try
            {
                // If the object is not this record type, the cast throws before any assignment;
                // the catch logs it and every field keeps its earlier value.
                SensexBCastBase.SubStructure structure = (SensexBCastBase.SubStructure)pobjMessage;
                this.Name = structure.IndexId;
                this.Value = structure.IndexValue;
                this.HighValue = structure.IndexHigh;
                this.LowValue = structure.IndexLow;
                this.OpenValue = structure.IndexOpen;
                this.CloseValue = structure.IndexClose;
                // Computed rather than copied: a previous close of 1800000 and a value of 1812345
                // give 12345, which GetMessage prints as 123.45.
                this.ChangeInValues = structure.IndexValue - structure.IndexClose;
                this.Time = structure.Time;
            }
            catch (Exception exception)
            {
                Global.WriteToLogFile("Error in  FillMessage IndicesMessageBean : " + exception.Message.ToString());
            }
        }

        public string GetMessage()
        {
            try
            {
                StringBuilder builder = new StringBuilder();
                // The output has fourteen pipe-terminated fields: the identifier, three empty
                // placeholders, then the index values in a fixed order that the receiver must
                // match.
                builder.Append(this.MessageIdentifier);
                builder.Append("|");
                // These empty appends keep the placeholder columns, so the name always lands in
                // the fifth position even though nothing is written there.
                builder.Append("");
                builder.Append("|");
                builder.Append("");
                builder.Append("|");
                builder.Append("");
                builder.Append("|");
                builder.Append(this.Name);
                builder.Append("|");
                // Each int or long divided by decimal 100 yields an exact two-place decimal, so
                // 1850025 prints as 18500.25 with no floating-point rounding.
                builder.Append(this.Value / 100M);
                builder.Append("|");
                builder.Append(this.HighValue / 100M);
                builder.Append("|");
                builder.Append(this.LowValue / 100M);
                builder.Append("|");
                builder.Append(this.OpenValue / 100M);
                builder.Append("|");
                builder.Append(this.CloseValue / 100M);
                builder.Append("|");
                builder.Append(this.ChangeInValues / 100M);
                builder.Append("|");
                // PercentageChange is only cast to decimal, not divided by 100, so it is printed
                // in its stored units, unlike the values around it.
                builder.Append((decimal)this.PercentageChange);
                builder.Append("|");
                // The yearly high and low use the same divide-by-100 scaling as the daily values.
                builder.Append(this.YearlyHigh / 100M);
                builder.Append("|");
                builder.Append(this.YearlyLow / 100M);
                builder.Append("|");
                return builder.ToString();
            }
            catch (Exception exception)
            {
                Global.WriteToLogFile("Error in  GetMessage IndicesMessageBean : " + exception.Message.ToString());
            }
            // Returned only after a logged exception; callers receive null rather than a truncated
            // line.
            return null;
        }
    }
}
