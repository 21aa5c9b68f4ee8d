/*
 * Holds process-wide settings and shared objects as static fields and runs an asynchronous logger.
 * WriteToLogFile timestamps a message and queues it. A background thread drains that queue every
 * 20 ms into System.Diagnostics.Trace, whose listener writes a trace file in the application's
 * base directory with AutoFlush on. Until StartTracing creates the queue, and after StopTracing
 * clears it, WriteToLogFile discards its input. Console output is redirected into the same trace
 * writer.
 */
using System;
using System.Linq;
using System.Collections.Concurrent;
using System.Net;
using System.Text;
using System.Diagnostics;
using System.IO;
using System.Threading;
using BSEINXDirectController;

public static class modMain
{
    /// <summary>
    /// Separates the top-level fields of client messages; DataSeprator separates script entries
    /// inside one field.
    /// </summary>
    public const char MessageSeprator = '|';
    public const char DataSeprator = '~';
    /// <summary>
    /// Created and put into listening by ClientHandler's constructor, which also uses it for every
    /// outbound Send.
    /// </summary>
    public static ServerSocket gobjServerSocket;
    
    public static IPAddress gobjBSEINXUDPIPAddressToListen;
    public static IPAddress gobjBSEINXUDPInterfaceIP;
    public static int gintBSEINXUDPPortToListen;

    public static IPAddress gobjClientListenIP;
    public static int gintClientListenPort;


    public static bool gblnIsBSEINX;

    /// <summary>
    /// ClientHandler and MessageHandler check this for null before use, so messages handled while
    /// it is unset change nothing.
    /// </summary>
    public static BSEINXDirectController.BSEINXDirectController gobjBSEINXDirectController;
    public static DirectController.ClientHandler gobjClientHandler;

    /// <summary>
    /// Created by StartTracing and set to null by StopTracing; its null state decides whether
    /// WriteToLogFile keeps a message.
    /// </summary>
    private static ConcurrentQueue<string> gobjLoggerQueue;

    public static Thread gobjLoggerThread;

    public static bool gblnStopLogThread;

    private static string TRACE_FILE_NAME = "INXMulicastTraceFile.txt";
    /// <summary>
    /// When false, WriteToLogFile and LoggerQueueSize return at once.
    /// </summary>
    private static bool RunInDebugMode = true;

    /// <summary>
    /// Removing the handler before adding it keeps exactly one subscription however many times this
    /// is called.
    /// </summary>
    internal static void HandleUnhandledExceptions()
    {
        AppDomain.CurrentDomain.UnhandledException -= new UnhandledExceptionEventHandler(CurrentDomain_UnhandledException);
        AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(CurrentDomain_UnhandledException);
    }

    /// <summary>
    /// Formats the exception into one block and routes it through the same log queue as other
    /// entries, so it reaches the file only while tracing is running.
    /// </summary>
    private static void CurrentDomain_UnhandledException(object sender, UnhandledExceptionEventArgs e)
    {
        StringBuilder sbrErrorMessage = new StringBuilder();

        sbrErrorMessage.AppendLine("************Domain Exception*****************");
        sbrErrorMessage.AppendLine("**Time Of Exception**" + System.DateTime.Now.ToString() + "**");

        sbrErrorMessage.AppendLine("*******Exception Details**************");

        sbrErrorMessage.AppendLine("DomainUnHandledException : ");
        sbrErrorMessage.AppendLine("IsTerminating : " + e.IsTerminating);
        sbrErrorMessage.AppendLine("Source : " + ((Exception)e.ExceptionObject).Source);
        sbrErrorMessage.AppendLine("Message : " + ((Exception)e.ExceptionObject).Message);
        sbrErrorMessage.AppendLine("TargetSite.Name : " + ((Exception)e.ExceptionObject).TargetSite.Name);
        sbrErrorMessage.AppendLine("StackTrace : " + ((Exception)e.ExceptionObject).StackTrace);

        sbrErrorMessage.AppendLine("**************************************");
        sbrErrorMessage.AppendLine("");
        sbrErrorMessage.AppendLine("");

        WriteToLogFile(sbrErrorMessage.ToString());
    }

    /// <summary>
    /// The trace file is deleted or created first, any previous logger is stopped and its listener
    /// removed, and then a new logger thread starts. The thread starts before the queue is
    /// assigned; if it reads the queue while it is still null, the exception is swallowed and it
    /// retries after its 20 ms sleep.
    /// </summary>
    public static void StartTracing()
    {
        DeleteTraceFileIfExists();
        StopTracing();

        gblnStopLogThread = false;

        try
        {
            gobjLoggerThread = new Thread(ProcessLogEntry);
            gobjLoggerThread.Name = "LoggerThread";
            gobjLoggerThread.Priority = ThreadPriority.AboveNormal;
            gobjLoggerThread.Start();

            gobjLoggerQueue = new ConcurrentQueue<string>();

            // Removing before adding leaves a single subscription, so Global's log messages are
            // not queued twice.
            Global.LogWriter -= new Global.LogWriting(modMain.WriteToLogFile);
            Global.LogWriter += new Global.LogWriting(modMain.WriteToLogFile);

            TextWriterTraceListener obTraceListner =
                new TextWriterTraceListener(AppDomain.CurrentDomain.BaseDirectory + "\\" + TRACE_FILE_NAME);

            //We add all the listners that we want to trace with using trace object here its named StartTrace
            //So that while stopping or closing down of the application we need to close this Trace object.
            obTraceListner.Name = "StartTrace";
            Trace.Listeners.Add(obTraceListner);
            Trace.AutoFlush = true;

            // From here on, Console output such as the sending thread's start message goes to the
            // trace file.
            System.Console.SetOut(obTraceListner.Writer);
        }
        catch (Exception ex)
        {
            WriteToLogFile("Error in StartTracing. Exception = " + ex.Message);
        }
    }
    /// <summary>
    /// Sets the stop flag and aborts the logger thread, then discards the queue with any unwritten
    /// entries. It closes the StartTrace listener, clears every trace listener and unsubscribes
    /// from Global.LogWriter. Log calls made after the queue is nulled are dropped.
    /// </summary>
    public static void StopTracing()
    {
        try
        {
            gblnStopLogThread = true;
            try
            {
                if (gobjLoggerThread != null)
                {
                    gobjLoggerThread.Abort();
                    gobjLoggerThread = null;
                }
            }
            catch (System.Exception ex)
            {
                WriteToLogFile("Forcefully Aborted LoggerThread from Stop Tracing Method. " + ex.Message.ToString());
            }

            if (gobjLoggerQueue != null)
            {
                gobjLoggerQueue = null;
            }
            //If the TraceListner object exists remove it and close it.
            if (Trace.Listeners["StartTrace"] != null)
            {
                Trace.Listeners["StartTrace"].Close();
                Trace.Listeners.Clear();
            }

            Global.LogWriter -= new Global.LogWriting(modMain.WriteToLogFile);
        }
        catch (Exception ex)
        {
            WriteToLogFile("Error in StopTracing. Exception = " + ex.Message);
        }
    }
    /// <summary>
    /// An existing file is deleted; when none exists, an empty one is created and its handle
    /// disposed at once. Either way, earlier contents are gone.
    /// </summary>
    private static void DeleteTraceFileIfExists()
    {
        try
        {
            if (File.Exists(AppDomain.CurrentDomain.BaseDirectory + "\\" + TRACE_FILE_NAME))
            {
                File.Delete(AppDomain.CurrentDomain.BaseDirectory + "\\" + TRACE_FILE_NAME);
            }
            else
            {
                File.Create(AppDomain.CurrentDomain.BaseDirectory + "\\" + TRACE_FILE_NAME).Dispose();
            }
        }
        catch (Exception ex)
        {
            WriteToLogFile("Error in DeleteTraceFileIfExists. Exception = " + ex.Message);
        }
    }
    public static void WriteToLogFile(string pstrMessage)
    {
        if (RunInDebugMode == false)
        {
            return;
        }

        if (gobjLoggerQueue != null)
        {
            // Entries get a timestamp with six fractional-second digits; the actual write happens
            // later on the logger thread, so this call never waits on disk.
            gobjLoggerQueue.Enqueue(System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.ffffff") + "          " + pstrMessage);
        }
    }

    /// <summary>
    /// Returns 0 both when logging is off and when nothing is queued.
    /// </summary>
    public static int LoggerQueueSize()
    {
        if (RunInDebugMode == false)
        {
            return 0;
        }

        if (gobjLoggerQueue != null)
        {
            return gobjLoggerQueue.Count;
        }
        return 0;
    }

    /// <summary>
    /// The stop flag is checked again before each entry, so stopping abandons the rest of the queue
    /// mid-drain. Whitespace-only entries are skipped, and errors are swallowed so the loop keeps
    /// running.
    /// </summary>
    private static void ProcessLogEntry(object pstrMessage)
    {
        while (gblnStopLogThread == false)
        {
            try
            {
                while (gobjLoggerQueue.Count > 0)
                {
                    if (gblnStopLogThread == true)
                    {
                        break;
                    }
                    try
                    {
                        string lstrLogMessage = null;
                        gobjLoggerQueue.TryDequeue(out lstrLogMessage);
                        if (!string.IsNullOrWhiteSpace(lstrLogMessage))
                        {
                            System.Diagnostics.Trace.WriteLine(lstrLogMessage);
                        }
                    }
                    catch
                    {

                    }
                }
            }
            catch
            {
            }
            Thread.Sleep(20);
        }
    }
}
