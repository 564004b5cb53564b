/*
 * Reflection helpers that let JsonUtil drive the run-time-loaded JSON library and let callers
 * reach members, build objects and test type compatibility by name. FindMethod picks a method from
 * the arguments' runtime types, treating null as object, then falls back to matching by name and
 * parameter count, and then to EqualsParametersType and Type2IsType1; Exec and StaticMethodExec
 * invoke what it finds. CreateInstance picks a constructor with the same compatibility check. Most
 * getters return null or default when a member is missing instead of throwing.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Linq;
using System.Reflection;

namespace Tools
{
    public static class ReflectionUtil
    {
        private static MethodInfo FindMethod(Type type, string methodName, BindingFlags flag, params object[] args)
        {
            // A null args array means a parameterless overload is wanted.
            if (args == null)
            {
                return type.GetMethod(methodName, flag, Type.DefaultBinder, new Type[0], null);
            }
            Type[] types = new Type[args.Length];
            int index = 0;
            foreach (object arg in args)
            {
                if (arg == null)
                {
                    types[index] = typeof(object);
                }
                else
                {
                    types[index] = arg.GetType();
                }
                index++;
            }
            MethodInfo method = null;
            try
            {
                // Lookup errors such as ambiguous matches are swallowed here so that the
                // name-and-count search below can run.
                method = type.GetMethod(methodName, flag, Type.DefaultBinder, types, null);
            }catch{}
            if (method == null)
            {
                // This search uses the default public instance and static lookup, whatever flags
                // were passed in.
                var methods = type.GetMethods().Where(m => m.Name == methodName && m.GetParameters().Length == args.Length);
                if (methods.Count()==0)
                {
                    return null;
                }else if (methods.Count()==1)
                {
                    // A single candidate is returned without checking its parameter types.
                    return methods.First();
                }
                else
                {
                    // Among several candidates with the same count, the first whose parameter
                    // types accept the arguments wins; if none does, null is returned.
                    foreach (MethodInfo m in methods)
                    {
                        if (ReflectionUtil.EqualsParametersType(m.GetParameters(), true, args))
                        {
                            return m;
                        }
                    }
                    return method;
                }
                
            }
            return method;
        }
        public static object Exec(object obj, string methodName, params object[] args)
        {
            Type type = obj != null? obj.GetType() : null;
            if (type==null)
            {
                return null;
            }
            // Only Public is passed, without Instance or Static, so FindMethod's typed GetMethod
            // call matches nothing and the method is found by the name-and-count search.
            MethodInfo method = ReflectionUtil.FindMethod(type, methodName, BindingFlags.Public, args);
            object result;
            if (method == null)
            {
                result = null;
            }
            else
            {
                result = method.Invoke(obj, args);
            }
            return result;
        }
        /// <summary>
        /// Returns the return value followed by the out arguments. For example, for parameters
        /// (string a, out int b) called with args {"x", 0}, the result is {returnValue, args[1]}.
        /// </summary>
        public static object[] StaticMethodExec(Type type, string methodName, params object[] args)
        {
            BindingFlags flag = BindingFlags.Static | BindingFlags.Public;
            MethodInfo method = ReflectionUtil.FindMethod(type, methodName, flag, args);
            object obj = method.Invoke(null, args);
            if (method.GetParameters().Length != 0)
            {
                List<int> outIndexes = new List<int>();
                for (int i = 0; i < method.GetParameters().Length; i++)
                {
                    if (method.GetParameters()[i].IsOut)
                    {
                        outIndexes.Add(i);
                    }
                }
                // Invoke writes out values back into the args array, which is why they are read
                // from args afterwards.
                object[] outResults = new object[outIndexes.Count+1];
                for (int i = 0; i < outResults.Length; i++)
                {
                    if (i==0){
                        outResults[i] = obj;
                    }
                    else
                    {
                        outResults[i] = args[outIndexes[i-1]];
                    }
                }
                return outResults;
            }
            // For a method with no parameters, null is returned instead of the method's result.
            return null;
        }
        /// <summary>
        /// With typeCompare false, only the parameter count is checked. Null arguments are accepted
        /// for any parameter type.
        /// </summary>
        private static bool EqualsParametersType(ParameterInfo[] parameterInfos, bool typeCompare, params object[] args)
        {
            if (parameterInfos.Length == args.Length)
            {
                if (typeCompare)
                {
                    for (int index = 0; index < parameterInfos.Length; index++)
                    {
                        if (args[index]!=null)
                        {
                            Type type = args[index].GetType();
                            if (type != null)
                            {
                                // An argument whose runtime type has a ReflectedType property,
                                // such as a Type or MemberInfo, is compared by that property's
                                // value instead of its own type.
                                PropertyInfo tProperty = type?.GetProperty("ReflectedType");
                                // The getter is invoked on args[index].
                                Type reflectedType = (tProperty != null ? tProperty.GetMethod.Invoke(args[index], new object[] { }) : null) as Type;
                                if (reflectedType != null)
                                {
                                    type = reflectedType;
                                }
                                else if (parameterInfos[index].ParameterType == typeof(Type))
                                {
                                    // If that value is null and the parameter is Type, the
                                    // argument is accepted without further checks.
                                    continue;
                                }
                            }
                            bool val = ReflectionUtil.Type2IsType1(parameterInfos[index].ParameterType, type);  
                            if (!val)
                            {
                                return false;
                            }
                        }
                    }
                    return true;
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// True when a t2 value fits a t1 parameter: equal types, an enum parameter with an int
        /// argument, t2 deriving from t1, or t2 implementing t1.
        /// </summary>
        public static bool Type2IsType1(Type t1, Type t2)
        {
            if (t1 != t2)
            {
                if (!(t1.IsEnum && (t2 == typeof(int))))//如果parameterInfos[i].ParameterType是Enum，而args[i].GetType()是int
                {
                    // For example, t1 object and t2 string gives true, because string's BaseType
                    // is object.
                    bool isSub = ReflectionUtil.HasBaseType(t2, t1);
                    if (!isSub)
                    {
                        if (ReflectionUtil.HasInterfaces(t2, new Type[]{t1})==false) 
                        {
                            return false;
                        }
                    }
                }
            }
            return true;
        }
        public static object GetField(object obj, string fieldName)
        {
            obj.CheckSelfNullThrow("");
            // DeclaredFields lists only fields declared on the exact runtime type, public or not,
            // so inherited fields are not found.
            if (obj.GetType() is TypeInfo)
            {
                TypeInfo type = obj.GetType() as TypeInfo;
                if (type != null)
                {
                    var fields = type.DeclaredFields.Where(f => f.Name == fieldName);
                    if (fields.Count()>0)
                    {
                        FieldInfo field = fields.First();
                        if (field == null)
                        {
                            return null;
                        }
                        return field.GetValue(obj);
                    }
                   
                }
            }
            return null;
        }
        public static object GetPropertyValue(object obj, string propertyName)
        {
            if (obj == null)
            {
                return null;
            }
            Type type = obj.GetType();
            if (type == null)
            {
                return null;
            }
            PropertyInfo tprop = type.GetProperty(propertyName);
         
            if (tprop == null)
            {
                return null;
            }
            return tprop.GetValue(obj);
        }
        /// <summary>
        /// Reads an int indexer through the property named "Item". Indexers published under another
        /// name return null.
        /// </summary>
        public static object GetItemValue(object obj, int index)
        {
            obj.CheckSelfNullThrow(nameof(obj));
            if (index<0)
            {
                throw new ArgumentException("index < 0 ");
            }
            if (obj == null)
            {
                return null;
            }
            Type type = obj.GetType();
            if (type == null)
            {
                return null;
            }
            // Only an indexer with exactly one int parameter matches, as on List<T>.
            PropertyInfo tprop = type.GetProperty("Item", new Type[]
            {
                typeof(int)
            });
            if (tprop == null)
            {
                return null;
            }
            MethodInfo getMethod = tprop.GetMethod;
            if (getMethod != null)
            {
                return getMethod.Invoke(obj, new object[]
                {
                    index
                });
            }
            return null;
        }
        public static object GetItemValue(object obj, string index)
        {
            obj.CheckSelfNullThrow(nameof(obj));
            index.CheckSelfNullOrEmptyThrow(nameof(index));
            if (obj == null)
            {
                return null;
            }
            Type type = obj.GetType();
            if (type == null)
            {
                return null;
            }
            // Only an indexer with exactly one string parameter matches, as on Dictionary<string,
            // V>.
            PropertyInfo tprop = type.GetProperty("Item", new Type[]
            {
                typeof(string)
            });
            if (tprop == null)
            {
                return null;
            }
            MethodInfo getMethod = tprop.GetMethod;
            if (getMethod != null)
            {
                return getMethod.Invoke(obj, new object[]
                {
                    index
                });
            }
            return null;
        }

        /// <summary>
        /// Returns the property at position index among the public properties whose type is exactly
        /// T. GetProperties has no guaranteed order, so the position is not tied to declaration
        /// order.
        /// </summary>
        public static T GetPropertyValue<T>(object obj, int index)
        {
            Type ttype = typeof(T);
            var tprops = obj.GetType().GetProperties().Where(f => f.PropertyType == ttype);
            if (tprops.Count()>0)
            {
                int i = 0;
                foreach (PropertyInfo item in tprops)
                {
                    if (index == i)
                    {
                        return (T)item.GetValue(obj);
                    }
                    i++;
                }
                
            }    
            return default(T);
        }

        /// <summary>
        /// If the property is null, a new instance of its type is built and written back. If the
        /// property does not exist, SetPropertyValue does nothing and null is returned.
        /// </summary>
        public static object GetPropertyValueCreateInstanceWhenIsNull(object obj, string propertyName)
        {
            var propVal = GetPropertyValue(obj, propertyName);
            if (propVal == null)
            {
                PropertyInfo tPropertyInfo = obj?.GetType()?.GetProperty(propertyName);
                if (tPropertyInfo != null)
                {
                    // No constructor arguments are passed.
                    propVal = CreateInstance(tPropertyInfo.PropertyType);
                }
                ReflectionUtil.SetPropertyValue(obj, propertyName, propVal);
            }
            return propVal;
        }

        /// <summary>
        /// Silently does nothing when obj is null or the property is missing.
        /// </summary>
        public static void SetPropertyValue(object obj, string propertyName, object value)
        {
            if (obj != null)
            {
                Type type = obj.GetType();
                if (type == null)
                {
                    return;
                }
                PropertyInfo tProperty = type.GetProperty(propertyName);
                if (tProperty == null)
                {
                    return;
                }
                tProperty.SetValue(obj, value);
            }
        }

        /// <summary>
        /// Inherited attributes are included.
        /// </summary>
        public static object[] GetAttribute(MemberInfo memberInfo, Type attrType)
        {
            return memberInfo.GetCustomAttributes(attrType, true);
        }

        public static bool HasAttribute(MemberInfo memberInfo, Type attrType)
        {
            object[] attrs = ReflectionUtil.GetAttribute(memberInfo, attrType);
            return attrs != null && attrs.Length != 0;
        }

        /// <summary>
        /// When an attribute is applied more than once, index chooses which one is read.
        /// </summary>
        public static object GetAttributePropertyValue(MemberInfo type, Type attrType, string propertyName, int index = 0) {
            object[] attrs = ReflectionUtil.GetAttribute(type, attrType);
            if (attrs != null && attrs.Length != 0 && index < attrs.Length) {
                return GetPropertyValue(attrs[index], propertyName);
            }
            return null;
        }

        public static object CreateInstance(Type type, params object[] args)
        {

            // DeclaredConstructors includes non-public and static constructors.
            IEnumerable<ConstructorInfo> ctors = type?.GetTypeInfo().DeclaredConstructors;
            // A single constructor is invoked directly, without checking it against args.
            if (ctors.Count() == 1)
            {
                return ctors.First().Invoke(args);
            }
            else if (ctors.Count()>1)
            {
                foreach (ConstructorInfo ctor in ctors)
                {
                    if (ReflectionUtil.EqualsParametersType(ctor.GetParameters(), true, args)) {
                        try
                        {
                           return ctor.Invoke(args);
                        }
                        catch
                        {
                            // A failing compatible constructor is skipped unless it is last in the
                            // list, in which case its exception propagates. If none succeeds, null
                            // is returned.
                            if (ctors.Last()==ctor)
                            {
                                throw;
                            }
                        }
                        
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the first entry whose EnumName matches eName exactly, or null.
        /// </summary>
        public static object GetEnumValue(Type eType, string eName)
        {
            IEnumerable<EnumberEntity> enumList = EnumUtil.EnumToList(eType).Where(e => e.EnumName == eName);
            if (enumList.Count()>0)
            {
                return enumList.First().EnumValue;
            }
            return null;
        }
        public static T CreateInstance<T>(params object[] args) {
            return (T)CreateInstance(typeof(T), args);
        }

        public static Assembly LoadAssemblyDll(string assemblyFile)
        {
            return Assembly.LoadFrom(assemblyFile);
        }

        public static Version GetAssemblyVersion(Assembly assembly)
        {
            return new Version(assembly.FullName.Split(',')[1].Split('=')[1]);
        }

        public static Type GetTypeFromAssembly(Assembly assembly, string typeName)
        {
            // Matches the simple name without namespace and returns the first match.
            var types = assembly.GetTypes().Where(t => t.Name == typeName);
            if (types.Count()==0)
            {
                return null;
            }
            return types.First();
        }

        /// <summary>
        /// True only when type implements every listed interface. Interfaces are matched by their
        /// full name text rather than by Type identity.
        /// </summary>
        public static bool HasInterfaces(Type type, params Type[] needFindTypes)
        {
            int len = needFindTypes.Length;
            int index = 0;
            foreach (Type aFindType in needFindTypes)
            {
                if (type.FindInterfaces(
                    new TypeFilter(
                            (Type typeObj, object criteriaObj) => typeObj.ToString() == criteriaObj.ToString()
                        )
                    , aFindType.ToString())
                    .Length != 0)
                {
                    index++;
                }
            }
            return len == index;
        }

        /// <summary>
        /// For example, arrays and List&lt;T&gt; implement both interfaces and return true, while
        /// an iterator that is only IEnumerable returns false.
        /// </summary>
        public static bool IsList(Type type)
        {
            return HasInterfaces(type, typeof(System.Collections.IEnumerable), typeof(System.Collections.ICollection));
        }

        public static bool HasBaseType(Type type, Type baseType)
        {
            type.CheckSelfNullThrow("");
            baseType.CheckSelfNullThrow("");
            Type tbase = null;
            // The loop checks each ancestor's BaseType, so only proper bases count; HasBaseType(t,
            // t) is false unless t derives from itself.
            for (tbase = type; tbase != null; tbase = tbase.BaseType)
            {
                if (tbase.BaseType == baseType)
                {
                    return true;
                }
            }
            return false;
        }

        public static T Clone<T>(this object obj)
        {
            if (obj==null)
            {
                return default(T);
            }
            // A deep copy by round-tripping through JSON, so only what the serializer writes
            // survives into the clone.
            return
                JsonExt.JsonToT<T>(
                        JsonExt.ObjectToJson(obj)
                    ,JsonUtil.CreateCloneJsonSetting()
                    );
        }

        public static MethodBase GetStackFrameMethod(int skipFrameCount)
        {
            // Frame 0 is this method and 1 is its caller. Methods inlined by the JIT have no frame
            // of their own, which shifts the count.
            StackFrame stackFrame = new StackFrame(skipFrameCount);
            return stackFrame.GetMethod();    
        }

        public static MethodBase GetPreviousMethod()
        {
            // Skips its own frame, so the method that called it is returned.
            return ReflectionUtil.GetStackFrameMethod(2);
        }

        public static string GetDllNameFromAssemblyName(string assemblyName) {
            if (assemblyName.IsEmpty())
            {
                throw new System.ArgumentException(nameof(assemblyName));
            }
            // Keeps the text before the first comma. For example, "Foo.Bar, Version=..." gives
            // "Foo.Bar.dll".
            return assemblyName.Split(new char[]{','}, 2)[0] + ".dll";
        }

        public static Delegate CreateDelegate(Type delegateType, Type clsType, string methodName, Type[] types = null) {
            // Finds a public method with the given parameter types, or a parameterless one when
            // types is null. Because no target is bound, only a static method can be turned into a
            // delegate here.
            MethodInfo method = clsType.GetMethod(methodName, types == null?new Type[] { } : types);
            if (method != null) {
                return Delegate.CreateDelegate(delegateType, method);
            }
            return null;
        }
    }
}
