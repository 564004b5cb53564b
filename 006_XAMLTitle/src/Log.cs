/*
 * Appends timestamped lines to logFiles\log.txt under the application's base directory, creating
 * that folder on first use. One static lock serializes every call, so concurrent threads write
 * whole lines in turn. If the append throws an IOException, the exception message is written to
 * the same file with its own timestamp format.
 */
using System;
using System.IO;

namespace XAMLTitle
{
    [System.Runtime.InteropServices.ComVisible(false)]
    public class Log
    {

        /// <summary>
        /// Static and shared by every AddLog call, so it orders writers within this process only.
        /// </summary>
        static object thisLock = new object();//同步
        public static void AddLog(string msg)
        {
            lock (thisLock)
            {
                //获取的目标路径
                string sAppDir = AppDomain.CurrentDomain.BaseDirectory;
                // Taken after the lock is acquired, so a caller that waited is stamped when its
                // turn starts.
                DateTime dtNow = DateTime.Now;
                if (!Directory.Exists(sAppDir + "\\" + "logFiles"))
                {
                    Directory.CreateDirectory(sAppDir + "\\" + "logFiles");
                }
                //log文件名
                String sFileDir = sAppDir + "\\" + "logFiles" + "\\" + "log" + ".txt";
                try
                {
                    using (StreamWriter fileWriter = File.AppendText(sFileDir))
                    {
                        fileWriter.WriteLine("[" + dtNow.ToString() + "]" + msg);
                        fileWriter.Flush();
                        fileWriter.Close();
                        fileWriter.Dispose();
                    }
                }
                catch (System.IO.IOException ex)
                {
                    using (StreamWriter fileWriter = File.AppendText(sFileDir))
                    {
                        fileWriter.WriteLine("[" + DateTime.Now.ToString("yyy-MM-dd HH:mm:ss") + "]" + ex.Message);
                        fileWriter.Flush();
                        fileWriter.Close();
                        fileWriter.Dispose();
                    }
                }
            }
        }

    }
}
