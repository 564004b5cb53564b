using System;
using System.Collections.Generic;
using System.IO;

namespace TitleEditor
{
    /// <summary>
    /// The editor's saved settings: recent files and named string values, kept as key=value
    /// lines in TitleEditor\settings.txt under the user's application-data folder.
    /// </summary>
    public class Settings
    {
        private const int MAX_RECENT = 10;
        private const string RECENT_KEY = "Recent";
        private Dictionary<string, string> m_Values = new Dictionary<string, string>();
        private List<string> m_Recent = new List<string>();

        private static string FilePath
        {
            get { return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "TitleEditor", "settings.txt"); }
        }

        public Settings()
        {
            if (!File.Exists(FilePath))
                return;
            foreach (string line in File.ReadAllLines(FilePath))
            {
                int i = line.IndexOf('=');
                if (i <= 0)
                    continue;
                string key = line.Substring(0, i);
                string value = line.Substring(i + 1);
                if (key == RECENT_KEY)
                    m_Recent.Add(value);
                else
                    m_Values[key] = value;
            }
        }

        /// <summary>
        /// Puts a file at the top of the recent list (once, whatever its casing), keeping the newest ten.
        /// </summary>
        public void AddRecent(string filename)
        {
            m_Recent.RemoveAll(f => string.Equals(f, filename, StringComparison.OrdinalIgnoreCase));
            m_Recent.Insert(0, filename);
            if (m_Recent.Count > MAX_RECENT)
                m_Recent.RemoveRange(MAX_RECENT, m_Recent.Count - MAX_RECENT);
        }

        public string[] GetRecent()
        {
            return m_Recent.ToArray();
        }

        public string GetString(string key, string defaultValue)
        {
            string value;
            return m_Values.TryGetValue(key, out value) ? value : defaultValue;
        }

        public void SetString(string key, string value)
        {
            m_Values[key] = value ?? "";
        }

        public void Save()
        {
            var lines = new List<string>();
            foreach (var pair in m_Values)
                lines.Add(pair.Key + "=" + pair.Value);
            foreach (string filename in m_Recent)
                lines.Add(RECENT_KEY + "=" + filename);
            Directory.CreateDirectory(Path.GetDirectoryName(FilePath));
            File.WriteAllLines(FilePath, lines);
        }
    }
}
