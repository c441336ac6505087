using System;
using System.IO;

namespace JaldaRel.Log
{
    /// <summary>
    /// The program's log: dated lines appended to Plug2Sync.log in the folder given to Configure.
    /// </summary>
    public static class FTLog
    {
        private static readonly object syncRoot = new object();
        private static string logFile;
        private static string computerID;

        public static object OLib4Team { get; set; }

        public static string ComputerName
        {
            get { return Environment.MachineName; }
        }

        /// <summary>
        /// The key of this PC in the drive database. Portable builds set it from the PC database;
        /// otherwise it is the computer's name.
        /// </summary>
        public static string ComputerID
        {
            get { return string.IsNullOrEmpty(computerID) ? ComputerName : computerID; }
            set { computerID = value; }
        }

        public static void Configure(string logPath, bool isPortable)
        {
            Directory.CreateDirectory(logPath);
            logFile = Path.Combine(logPath, "Plug2Sync.log");
        }

        public static void Information(string message)
        {
            Write("INFO", message);
        }

        public static void Error(string message)
        {
            Write("ERROR", message);
        }

        public static void Error(string message, int line)
        {
            Write("ERROR", message + " (line " + line + ")");
        }

        private static void Write(string level, string message)
        {
            if (logFile == null)
            {
                return;
            }

            lock (syncRoot)
            {
                try
                {
                    File.AppendAllText(logFile, string.Format("{0:yyyy-MM-dd HH:mm:ss} {1} {2}{3}", DateTime.Now, level, message, Environment.NewLine));
                }
                catch (IOException)
                {
                }
            }
        }
    }
}
