/*
 * Lists each value of an enum type as a name/value pair, the value staying boxed as the enum
 * itself rather than its integer.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Tools
{
    public class EnumberEntity
    {
        public string EnumName { get; set; }
        public object EnumValue { get; set; }
    }

    public static class EnumUtil
    {
        public static IEnumerable<EnumberEntity> EnumToList(Type type)
        {
            return Enum.GetValues(type).Cast<object>()
                .Select(v => new EnumberEntity { EnumName = Enum.GetName(type, v), EnumValue = v });
        }
    }
}
