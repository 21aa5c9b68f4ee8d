using System;

namespace BSEINXDirectController
{
    /// <summary>
    /// Log hook of the feed library; DirectController writes what it is sent to its trace file.
    /// </summary>
    public static class Global
    {
        public delegate void LogWriting(string pstrMessage);
        public static event LogWriting LogWriter;

        public static void WriteToLogFile(String pstrMessage)
        {
            LogWriting lobjLogWriter = LogWriter;
            if (lobjLogWriter != null)
            {
                lobjLogWriter(pstrMessage);
            }
        }
    }
}
