using System;
using System.Text;
using System.Threading;
using Microsoft.VisualBasic;
using GraphicsEngine;

namespace TitleEditor
{
    /// <summary>
    /// Logging control class.
    /// </summary>
    public class UILogging : GraphicsBase, IGraphicsLogWriter
    {
        private StringBuilder m_Log;
        private GraphicsDispatcher m_LogDispatcher; // log dispatcher
        private string m_LogPath; // the log folder

        /// <summary>
        /// A logging collection constructor.
        /// </summary>
        public UILogging()
        {
            m_Log = new StringBuilder();
            // Logs go under the user's Documents folder; the folder is created at startup so later
            // appends have somewhere to write.
            m_LogPath = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\vMixStorage\logs";
            m_LogDispatcher = new GraphicsDispatcher();

            if (!System.IO.Directory.Exists(m_LogPath))
                System.IO.Directory.CreateDirectory(m_LogPath);

        }

        /// <summary>
        /// Writes a new entry to the log.
        /// </summary>
        /// <param name="s"></param>
        /// <param name="message"></param>
        public void Write(GraphicsLoggingSeverity s, string message)
        {
            // The entry is kept in memory straight away, so ToString has it even if the file write
            // fails or is delayed.
            string szLine = DateAndTime.Now.ToString() + " [" + s.ToString() + "] " + message;
            m_Log.AppendLine(szLine);

            // The file write goes to the dispatcher so the caller does not wait on disk I/O;
            // szLine is captured so the file text matches the memory text.
            m_LogDispatcher.BeginInvoke(new WaitCallback(delegate
            {
                WriteLogFile(szLine);
            }));
        }

        /// <summary>
        /// Appends a line to the daily log file.
        /// </summary>
        /// <param name="message"></param>
        private void WriteLogFile(string message)
        {
            try
            {
                // The file name holds the date of the write, so entries near midnight can land in
                // the next day's file.
                string szPath = m_LogPath + @"\graphics-" + DateAndTime.Now.ToString("yyyyMMdd") + ".log";
                // Appends rather than overwriting, so every write in the same day adds to one
                // file.
                Microsoft.VisualBasic.FileIO.FileSystem.WriteAllText(szPath, message + "\r\n", true);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Cast the log to a string.
        /// </summary>
        public override string ToString()
        {
            return m_Log.ToString();
        }

        /// <summary>
        /// Disposes logging collection.
        /// </summary>
        protected override void DisposeInternal()
        {
            // Disposes the dispatcher before the base class; writes that are still queued may
            // never reach the file.
            if (m_LogDispatcher != null) m_LogDispatcher.Dispose();
            base.DisposeInternal();
        }

    }
}
