using System.Collections.Generic;
using System.Linq;

namespace Tools
{
    public static class CollectionUtil
    {
        /// <summary>
        /// repeats: one of each item that occurs more than once (by Equals).
        /// </summary>
        public static bool HasRepeat<T>(List<T> list, out List<T> repeats)
        {
            repeats = list.GroupBy(i => i).Where(g => g.Count() > 1).Select(g => g.Key).ToList();
            return repeats.Count > 0;
        }
    }
}
