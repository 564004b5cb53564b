/*
 * Reads JSON through a Newtonsoft.Json assembly loaded from disk at run time, so every call into
 * that library goes through ReflectionUtil rather than a compile-time reference. JsonAssembly
 * loads the DLL from DllPath on first access and caches it, so a DllPath change after that first
 * read has no effect. Parsing is done by JsonExt.JsonToObject, and values are then pulled out with
 * reflected GetValue and ToObject calls. The four value readers return default(T) on any failure
 * unless throwException is true.
 */
using System;
using System.Reflection;
using Tools;

namespace Tools
{
    public static class JsonUtil
    {
        /// <summary>
        /// Defaults to Newtonsoft.Json.dll in the application base directory, joined with a
        /// backslash.
        /// </summary>
        private static string dllPath = AppDomain.CurrentDomain.BaseDirectory + "\\Newtonsoft.Json.dll";
        /// <summary>
        /// Stays null until the first JsonAssembly read, which fills it.
        /// </summary>
        private static Assembly assembly = null;
        public static string DllPath {
            get {
                return JsonUtil.dllPath;
            }
            set {
                JsonUtil.dllPath = value;
            }
        }

        public static Assembly JsonAssembly {
            get {
                if (assembly == null) {
                    FileUtil.IsFileExist(dllPath);
                    JsonUtil.assembly = ReflectionUtil.LoadAssemblyDll(dllPath);
                }
                return assembly;
            }
        }

        public static object CreateCloneJsonSetting() {
            object settings = ReflectionUtil.CreateInstance(
                ReflectionUtil.GetTypeFromAssembly(JsonUtil.JsonAssembly, "JsonSerializerSettings")
            );
            // The setting is written as a plain number because the library's enum type is only
            // reachable through reflection here.
            ReflectionUtil.SetPropertyValue(settings, "ObjectCreationHandling", 2);
            return settings;
        }

        public static T GetValueFromJson<T>(string json, string key, bool throwException = false) {
            try {
                object jsonObject = JsonExt.JsonToObject(json);
                return GetValueFromJObject<T>(jsonObject, key, throwException);
            }
            catch (Exception ex) {
                if (throwException) {
                    throw ex;
                }
            }
            return default(T);
        }

        public static T GetValueFromJObject<T>(object jobject, string key, bool throwException = false) {
            try {
                // A null token means the key was not found, and it is turned into an exception so
                // the throwException flag decides the outcome.
                object jtoken = ReflectionUtil.Exec(jobject, "GetValue", key); //JToken
                if (jtoken == null) {
                    throw new Exception("JToken is null");
                }
                // When T is the token type itself or one of its bases, the token is returned as it
                // is; any other T is converted from the token's text by TryToValue.
                if (jtoken is T) {
                    return (T)jtoken;
                }
                return jtoken.ToString().TryToValue<T>();
            }
            catch (Exception ex) {
                if (throwException) {
                    throw ex;
                }
            }
            return default(T);
        }

        public static T JsonToTByCondition<T>(string json, string conditionKey, string dataKey, bool throwException = false) {
            try {
                object obj = JsonExt.JsonToObject(json);
                // The inner call always gets throwException true, so any failure lands in the
                // catch below, where the caller's flag decides whether it is rethrown.
                return JsonUtil.JObjectToTByCondition<T>(obj, conditionKey, dataKey, true);
            }
            catch (Exception ex) {
                if (throwException) {
                    throw ex;
                }
            }
            return default(T);
        }

        public static T JObjectToTByCondition<T>(object jobject, string conditionKey, string dataKey, bool throwException = false) {
            try {
                // The condition value must convert to bool. For example, with
                // {"ok":true,"data":{...}}, conditionKey "ok" and dataKey "data", the "data" token
                // becomes T; with "ok" false the result is default(T), or "The condition false" is
                // thrown.
                if (JsonUtil.GetValueFromJObject<bool>(jobject, conditionKey, true)) {
                    Type tType = typeof(T);
                    object jtoken = ReflectionUtil.Exec(jobject, "GetValue", dataKey);
                    if (jtoken == null) {
                        throw new Exception("JToken is null");
                    }
                   // Calls the token's ToObject(Type) through reflection and casts the result to
                   // T.
                   return (T)ReflectionUtil.Exec(jtoken, "ToObject", tType);
                }
                else {
                    if (throwException) {
                        throw new Exception("The condition false");
                    }
                }

            }
            catch (Exception ex) {
                if (throwException) {
                    throw ex;
                }
            }
            return default(T);
        }
    }
}
