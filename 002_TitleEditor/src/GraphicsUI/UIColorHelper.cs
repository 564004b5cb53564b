using System.Collections.Generic;
using System.Drawing;
using System.Globalization;

namespace GraphicsUI
{
    /// <summary>
    /// Converts the recent colours to and from their settings string, e.g. "FF1A3C75;80FFFFFF"
    /// (ARGB in hex, newest first).
    /// </summary>
    public static class UIColorHelper
    {
        public const int MAX_RECENT = 12;

        /// <summary>
        /// Reads the colours of a settings string; null, empty or malformed entries are skipped.
        /// </summary>
        public static Color[] RecentColorsFromString(string s)
        {
            var l = new List<Color>();
            if (s is not null)
            {
                foreach (string part in s.Split(';'))
                {
                    int argb;
                    if (int.TryParse(part.Trim(), NumberStyles.HexNumber, CultureInfo.InvariantCulture, out argb))
                        l.Add(Color.FromArgb(argb));
                }
            }
            return l.ToArray();
        }

        /// <summary>
        /// Puts c in front of the recent colours, drops an earlier copy of it and keeps at most
        /// MAX_RECENT, and returns the settings string for the result.
        /// </summary>
        public static string RecentColorsToString(Color c, Color[] recent)
        {
            var l = new List<string>();
            l.Add(c.ToArgb().ToString("X8"));
            if (recent is not null)
            {
                foreach (Color r in recent)
                {
                    string s = r.ToArgb().ToString("X8");
                    if (l.Count < MAX_RECENT && !l.Contains(s))
                        l.Add(s);
                }
            }
            return string.Join(";", l);
        }
    }
}
