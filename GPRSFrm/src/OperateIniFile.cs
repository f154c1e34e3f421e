using System;
using System.IO;

namespace GPRSFrm {
    /// <summary>
    /// Reads values from an INI file ([section] lines and key=value lines; ';' starts a comment).
    /// </summary>
    public static class OperateIniFile {
        /// <summary>
        /// The value of key in section, trimmed; defaultValue when the file, section or key is missing.
        /// Section and key names are matched without regard to case.
        /// </summary>
        public static string ReadIniData(string section, string key, string defaultValue, string iniFilePath) {
            if (!File.Exists(iniFilePath)) {
                return defaultValue;
            }
            bool inSection = false;
            foreach (string raw in File.ReadAllLines(iniFilePath)) {
                string line = raw.Trim();
                if (line.StartsWith("[") && line.EndsWith("]")) {
                    inSection = string.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase);
                }
                else if (inSection && !line.StartsWith(";")) {
                    int eq = line.IndexOf('=');
                    if (eq > 0 && string.Equals(line.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase)) {
                        return line.Substring(eq + 1).Trim();
                    }
                }
            }
            return defaultValue;
        }
    }
}
