using System;
using System.Collections.Generic;
using System.IO;

namespace TitleEditor
{
    /// <summary>
    /// User interface texts by key. Each language is a file lang\&lt;id&gt;.txt beside the program
    /// holding key=value lines; its LanguageName key gives the name shown in the language menu.
    /// </summary>
    public static class Lang
    {
        private static Dictionary<string, string> m_Texts = new Dictionary<string, string>();
        private static string[] m_Ids;
        private static string[] m_Names;

        private static string LangPath
        {
            get { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "lang"); }
        }

        /// <summary>
        /// Ids (file names) of the languages on offer.
        /// </summary>
        public static string[] LanguageId
        {
            get
            {
                FindLanguages();
                return m_Ids;
            }
        }

        /// <summary>
        /// Names of the languages on offer, each in its own language; same order as LanguageId.
        /// </summary>
        public static string[] LanguageLocalNames
        {
            get
            {
                FindLanguages();
                return m_Names;
            }
        }

        private static void FindLanguages()
        {
            if (m_Ids != null)
                return;
            var ids = new List<string>();
            var names = new List<string>();
            if (Directory.Exists(LangPath))
            {
                string[] files = Directory.GetFiles(LangPath, "*.txt");
                Array.Sort(files, StringComparer.OrdinalIgnoreCase);
                foreach (string file in files)
                {
                    string id = Path.GetFileNameWithoutExtension(file);
                    string name;
                    if (!Read(file).TryGetValue("LanguageName", out name))
                        name = id;
                    ids.Add(id);
                    names.Add(name);
                }
            }
            m_Ids = ids.ToArray();
            m_Names = names.ToArray();
        }

        private static Dictionary<string, string> Read(string file)
        {
            var texts = new Dictionary<string, string>();
            foreach (string line in File.ReadAllLines(file))
            {
                int i = line.IndexOf('=');
                if (i > 0 && !line.StartsWith("#"))
                    texts[line.Substring(0, i)] = line.Substring(i + 1).Replace("\\n", "\n");
            }
            return texts;
        }

        /// <summary>
        /// Loads the texts of a language; an unknown or empty id loads English ("en").
        /// </summary>
        public static void LoadLanguageById(string id)
        {
            string file = Path.Combine(LangPath, (id ?? "") + ".txt");
            if (string.IsNullOrEmpty(id) || !File.Exists(file))
                file = Path.Combine(LangPath, "en.txt");
            m_Texts = File.Exists(file) ? Read(file) : new Dictionary<string, string>();
        }

        /// <summary>
        /// The text for a key, or the key itself when the language lacks it.
        /// </summary>
        public static string GetText(string key)
        {
            return GetText(key, key);
        }

        /// <summary>
        /// The text for a key, or defaultText when the language lacks it.
        /// </summary>
        public static string GetText(string key, string defaultText)
        {
            string text;
            if (key != null && m_Texts.TryGetValue(key, out text))
                return text;
            return defaultText;
        }
    }
}
