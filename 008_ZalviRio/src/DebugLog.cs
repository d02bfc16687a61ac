/*
 * A process-wide singleton lets any thread queue log events, which one background thread writes to
 * a text file chosen by day of month. Producers add events to a concurrent queue. Every 10 ms the
 * worker drains that queue into the file and also into a rolling history of at most 5000 events,
 * which GetRollingHistory returns as copies, newest first. Setup must run with a non-empty
 * directory and file name before LogEvent or LogException record anything; until then events are
 * silently discarded. Dispose stops and joins the worker and clears the singleton.
 */
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;

namespace ZalviRio
{
    public class DebugLog : IDisposable
    {
        /// <summary>
        /// Created lazily by Instance under m_oDebugLogObjectLock, and reset to null by Dispose.
        /// </summary>
        static private DebugLog m_oDebugLogInstance = null;
        static readonly object m_oDebugLogObjectLock = new object();
        private const int PROCESS_EVENTS_INTERVAL = 10;
        private const int ROLLING_HISTORY_LENGTH = 5000;
        /// <summary>
        /// Filled by any calling thread and emptied only by the worker thread.
        /// </summary>
        private ConcurrentQueue<DebugEventLog> m_oDebugEventLogQueue;
        /// <summary>
        /// Shared by the worker and GetRollingHistory, so both lock on this queue object itself.
        /// </summary>
        private Queue<DebugEventLog> m_oRollingHistory;
        private Thread thread_DoWork_ProcessEventLogs;
        /// <summary>
        /// The worker polls this with WaitOne(0), so a stop request takes effect at the next loop
        /// pass without blocking.
        /// </summary>
        private ManualResetEvent thread_end_ProcessEventLogs;
        private string m_sDebugFileDirectory = "";
        private string m_sDebugFileName = "";

        public enum enumDebugEventType
        {
            Error,
            Warning,
            Info,
            Debug
        }

        private DebugLog()
        {
            m_oDebugEventLogQueue = new ConcurrentQueue<DebugEventLog>();
            m_oRollingHistory = new Queue<DebugEventLog>();
        }

        public static DebugLog Instance
        {
            get
            {
                lock (m_oDebugLogObjectLock)
                {
                    if (m_oDebugLogInstance == null)
                    {
                        m_oDebugLogInstance = new DebugLog();
                    }
                    return (m_oDebugLogInstance);
                }
            }
        }

        public void Setup(string sDebugFileDirectory, string sDebugFileName)
        {
            try
            {
                // Exceptions are swallowed, so if creating the directory fails, the name fields
                // stay empty and logging stays off.
                if (!Directory.Exists(sDebugFileDirectory)) Directory.CreateDirectory(sDebugFileDirectory);
                m_sDebugFileDirectory = sDebugFileDirectory;
                m_sDebugFileName = sDebugFileName;
                // A worker thread is started only if none is already running.
                if ((thread_DoWork_ProcessEventLogs == null) || (!thread_DoWork_ProcessEventLogs.IsAlive))
                {
                    thread_DoWork_ProcessEventLogs = new Thread(() => { DoWork_ProcessEventLogs(); });
                    thread_DoWork_ProcessEventLogs.IsBackground = true;
                    // The stop event is created before Start so the worker's first WaitOne has a
                    // valid handle.
                    thread_end_ProcessEventLogs = new ManualResetEvent(false);
                    thread_DoWork_ProcessEventLogs.Start();
                }
            }
            catch (Exception)
            {
            }
        }

        private void DoWork_ProcessEventLogs()
        {
            while (!thread_end_ProcessEventLogs.WaitOne(0))
            {
                Thread.Sleep(PROCESS_EVENTS_INTERVAL);
                if (m_oDebugEventLogQueue.Count > 0)
                {
                    bool bReset = false;
                    // Only the day of month is in the name: for directory "logs", name "dbg" and
                    // the 7th, the file is "logs/dbg_07.txt", so one file is reused each month.
                    string sDebugLogFile = m_sDebugFileDirectory + "/" + m_sDebugFileName + "_" + DateTime.Now.ToString("dd") + ".txt";

                    // Roll-over to new file if the existing file is from previous date
                    if (File.Exists(sDebugLogFile))
                    {
                        string sFirstLine = File.ReadLines(sDebugLogFile).First();
                        // The first 10 characters are the date part of the header written below,
                        // which identifies the day the file was started.
                        string sFileDate = sFirstLine.Substring(0, 10);
                        if (sFileDate != DateTime.Now.ToString("yyyy/MM/dd")) bReset = true;
                    }
                    else
                    {
                        bReset = true;
                    }

                    if (bReset)
                    {
                        // Opening without append truncates the previous month's content, then
                        // writes a fresh header line.
                        using (StreamWriter wtr = new StreamWriter(sDebugLogFile, false))
                        {
                            wtr.WriteLine(DateTimeOffset.Now.ToString("yyyy/MM/dd HH:mm:ss"));
                            wtr.Flush();
                            wtr.Close();
                        }
                    }

                    // The file stays open only for the length of one batch.
                    StreamWriter writer = new StreamWriter(sDebugLogFile, true);
                    // Draining continues until the queue is seen empty, so events added during the
                    // drain go into this same batch.
                    while (m_oDebugEventLogQueue.Count > 0)
                    {
                        DebugEventLog oDebugEventLog = null;
                        if (m_oDebugEventLogQueue.TryDequeue(out oDebugEventLog))
                        {
                            writer.WriteLine(oDebugEventLog.EventLogText());
                            lock (m_oRollingHistory)
                            {
                                m_oRollingHistory.Enqueue(oDebugEventLog);
                                // Oldest entries are dropped first, keeping only the latest 5000
                                // written events.
                                while (m_oRollingHistory.Count > ROLLING_HISTORY_LENGTH)
                                {
                                    m_oRollingHistory.Dequeue();
                                }
                            }
                        }
                    }
                    writer.Flush();
                    writer.Close();
                }
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        protected virtual void Dispose(bool disposing)
        {
            if (disposing)
            {
                if ((thread_DoWork_ProcessEventLogs != null) && (thread_DoWork_ProcessEventLogs.IsAlive))
                {
                    // Setting the event and then joining lets the worker finish its current batch
                    // before it exits.
                    thread_end_ProcessEventLogs.Set();
                    thread_DoWork_ProcessEventLogs.Join();
                    thread_end_ProcessEventLogs = null;
                    thread_DoWork_ProcessEventLogs = null;
                }
                // Events still queued but not yet written are discarded here.
                m_oDebugEventLogQueue = null;
                // Later callers of Instance get a fresh log rather than this emptied one.
                lock (m_oDebugLogObjectLock) { if (m_oDebugLogInstance == this) m_oDebugLogInstance = null; }
            }
        }

        public void LogEvent(string Application, string Location, string Description)
        {
            // Events logged through this overload are recorded as Info.
            LogEvent(Application, Location, Description, enumDebugEventType.Info);
        }

        public void LogEvent(string Application, string Location, string Description, enumDebugEventType EventType)
        {
            // Events are discarded until Setup has stored both the directory and the file name.
            if ((m_sDebugFileDirectory != "") && (m_sDebugFileName != ""))
            {
                DebugEventLog oDebugEventLog = new DebugEventLog()
                {
                    DateTime = DateTimeOffset.Now,
                    Application = Application,
                    Location = Location,
                    Description = Description,
                    EventType = EventType
                };

                m_oDebugEventLogQueue.Enqueue(oDebugEventLog);
            }
        }

        public void LogException(string Application, Exception ex)
        {
            try
            {
                if ((m_sDebugFileDirectory != "") && (m_sDebugFileName != ""))
                {
                    var st = new System.Diagnostics.StackTrace(ex, true);
                    // The last frame is the outermost one in the exception's trace, so the method
                    // and line reported are nearest the catch site, not the throw point; the line
                    // is 0 without debug symbols.
                    var line = st.GetFrame(st.FrameCount - 1).GetFileLineNumber();
                    var Method = st.GetFrame(st.FrameCount - 1).GetMethod().Name;
                    var FileName = Path.GetFileName(st.GetFrame(st.FrameCount - 1).GetFileName());
                    LogEvent(Application, FileName, String.Format("Exception: {0} (Method:{1} Line:{2})", ex.Message, Method, line), enumDebugEventType.Error);
                }
            }
            catch (Exception)
            {
            }
        }

        public class DebugEventLog
        {
            public DateTimeOffset DateTime;
            public string Application;
            public string Location;
            public string Description;
            public enumDebugEventType EventType;

            public string EventLogText()
            {
                // The type in parentheses is padded to 9 characters, the length of "(Warning)", so
                // columns align: "14:03:05:120 (Info)    App:Loc - text".
                return (DateTime.ToString("HH:mm:ss:fff") + " " + ("(" + EventType.ToString() + ")").PadRight(9) + " " + Application + ":" + Location + " - " + Description);
            }

            /// <summary>
            /// GetRollingHistory hands out these copies so callers cannot alter the stored history
            /// entries.
            /// </summary>
            public DebugEventLog Clone()
            {
                return new DebugEventLog()
                {
                    DateTime = this.DateTime,
                    Application = this.Application,
                    Location = this.Location,
                    Description = this.Description,
                    EventType = this.EventType,
                };
            }
        }

        public List<DebugEventLog> GetRollingHistory()
        {
            List<DebugEventLog> lstDebugEventLog = new List<DebugEventLog>();
            lock (m_oRollingHistory)
            {
                // The history is copied under the lock so the worker cannot change it during the
                // loop.
                foreach (DebugEventLog debugEventLog in m_oRollingHistory.ToList<DebugEventLog>())
                {
                    lstDebugEventLog.Add(debugEventLog.Clone());
                };
            }
            // The history queue holds events oldest first, so reversing returns the newest event
            // first.
            lstDebugEventLog.Reverse();
            return (lstDebugEventLog);
        }
    }
}
