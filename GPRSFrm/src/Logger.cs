using System;
using System.IO;

namespace GPRSFrm {
    /// <summary>
    /// Appends dated lines to log.txt beside the program.
    /// </summary>
    public static class Logger {
        private static readonly string LogPath = AppDomain.CurrentDomain.BaseDirectory + "log.txt";

        public static void SaveInfoLog(string text) {
            File.AppendAllText(LogPath, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + " " + text + Environment.NewLine);
        }
    }
}
