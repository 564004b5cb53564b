/*
 * Extension helpers that throw ArgumentNullException on null (or empty) input, test strings for
 * emptiness, and turn text into a typed value through the TypeDescriptor converter for that type.
 */
using System;
using System.ComponentModel;

namespace Tools
{
    public static class CheckExt
    {
        public static void CheckSelfNullOrEmptyThrow(this string self, string paramName = null)
        {
            // An empty string also throws ArgumentNullException, so the exception type doesn't
            // tell null apart from "".
            if (string.IsNullOrEmpty(self))
                throw new ArgumentNullException(paramName);
        }

        public static void CheckSelfNullThrow(this object self, string paramName)
        {
            if (self == null)
                throw new ArgumentNullException(paramName);
        }

        public static bool IsEmpty(this string self)
        {
            return string.IsNullOrEmpty(self);
        }

        /// <summary>
        /// Converts the text to T, or gives default(T) when it can't.
        /// </summary>
        public static T TryToValue<T>(this string self)
        {
            try
            {
                // Invariant culture makes "1.5" read as 1.5 whatever the thread's culture; any
                // exception falls to the catch.
                return (T)TypeDescriptor.GetConverter(typeof(T)).ConvertFromInvariantString(self);
            }
            catch
            {
                return default(T);
            }
        }
    }
}
