/*
 * Regex helpers for literal first-occurrence replacement and first-number reading.
 */
using System.Text.RegularExpressions;

namespace Tools
{
    public static class RegexUtil
    {
        public static string ReplaceFirst(string input, string old, string repl)
        {
            // Escaping old and doubling $ in repl keep both literal; count 1 replaces only the
            // first match.
            return new Regex(Regex.Escape(old)).Replace(input, repl.Replace("$", "$$"), 1);
        }

        /// <summary>
        /// Reads the first run of digits in the text.
        /// </summary>
        public static bool TryGetDigit(string input, out int value)
        {
            var match = Regex.Match(input ?? "", @"\d+");
            value = 0;
            // Digits overflowing int return false, with value 0.
            return match.Success && int.TryParse(match.Value, out value);
        }
    }
}
