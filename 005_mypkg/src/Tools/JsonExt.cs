/*
 * Thin Newtonsoft.Json wrappers for parsing, typed deserializing and serializing.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Linq;

namespace Tools
{
    public static class JsonExt
    {
        public static object JsonToObject(string json)
        {
            return JObject.Parse(json);
        }

        public static T JsonToT<T>(string json, object settings)
        {
            // Settings of any other type become null through the as cast.
            return JsonConvert.DeserializeObject<T>(json, settings as JsonSerializerSettings);
        }

        public static string ObjectToJson(object obj)
        {
            return JsonConvert.SerializeObject(obj);
        }
    }
}
