using System;
using System.CodeDom.Compiler;
using System.Collections.Generic;
using System.Globalization;
using System.Reflection;

namespace ReflectionUtilities
{
    [GeneratedCode("reflection-utils", "1.0.0")]
    class ReflectionHelper
    {
        public delegate TValue ValueFactory<TKey, TValue>(TKey key);

        public delegate object ObjectActivator(params object[] args);
        public delegate object ObjectGetter(object source);
        public delegate void ObjectSetter(object source, object value);

        public sealed class LazyDictionary<TKey, TValue> : IDictionary<TKey, TValue>
        {
            public LazyDictionary(ValueFactory<TKey, TValue> valueFactory)
            {
                syncRoot = new object();
                factory = valueFactory;
            }
            private TValue GetCachedValue(TKey key)
            {
                if (cache == null)
                    return CreateValue(key);
                if (!cache.TryGetValue(key, out TValue val))
                    return CreateValue(key);
                return val;
            }
            private TValue CreateValue(TKey key)
            {
                var val = factory(key);
                lock (syncRoot)
                {
                    if (cache == null)
                    {
                        cache = new Dictionary<TKey, TValue>();
                        cache[key] = val;
                    }
                    else
                    {
                        if (cache.TryGetValue(key, out TValue val2))
                            return val2;
                        var dict = new Dictionary<TKey, TValue>(cache);
                        dict[key] = val;
                        cache = dict;
                    }
                }
                return val;
            }

            public void Add(TKey key, TValue value)
            {
                throw new NotSupportedException();
            }

            public bool ContainsKey(TKey key)
            {
                return cache != null && cache.ContainsKey(key);
            }

            public ICollection<TKey> Keys
            {
                get
                {
                    return cache.Keys;
                }
            }

            public bool Remove(TKey key)
            {
                throw new NotSupportedException();
            }

            public bool TryGetValue(TKey key, out TValue value)
            {
                value = this[key];
                return true;
            }

            public ICollection<TValue> Values
            {
                get
                {
                    return cache.Values;
                }
            }

            public TValue this[TKey key]
            {
                get
                {
                    return GetCachedValue(key);
                }
                set
                {
                    throw new NotSupportedException();
                }
            }

            public void Add(KeyValuePair<TKey, TValue> item)
            {
                throw new NotSupportedException();
            }

            public void Clear()
            {
                throw new NotSupportedException();
            }

            public bool Contains(KeyValuePair<TKey, TValue> item)
            {
                throw new NotSupportedException();
            }

            public void CopyTo(KeyValuePair<TKey, TValue>[] array, Int32 arrayIndex)
            {
                throw new NotSupportedException();
            }

            public Int32 Count
            {
                get
                {
                    return cache.Count;
                }
            }

            public Boolean IsReadOnly
            {
                get
                {
                    throw new NotSupportedException();
                }
            }

            public Boolean Remove(KeyValuePair<TKey, TValue> item)
            {
                throw new NotSupportedException();
            }

            public IEnumerator<KeyValuePair<TKey, TValue>> GetEnumerator()
            {
                return cache.GetEnumerator();
            }

            System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
            {
                return cache.GetEnumerator();
            }

            private readonly Object syncRoot;
            private readonly ValueFactory<TKey, TValue> factory;
            private Dictionary<TKey, TValue> cache;
        }

        public static Attribute GetAttribute(MemberInfo member, Type attributeType)
        {
            if (member == null || attributeType == null || !Attribute.IsDefined(member, attributeType))
                return null;
            return Attribute.GetCustomAttribute(member, attributeType);
        }

        public static Attribute GetTypeAttribute(Type type, Type attributeType)
        {
            if (type == null || attributeType == null || !Attribute.IsDefined(type, attributeType))
                return null;
            return Attribute.GetCustomAttribute(type, attributeType);

        }

        public static Type[] GetGenericArgs(Type type)
        {
            return type.GetGenericArguments();
        }

        public static Boolean IsGenericCollection(Type type)
        {
            if (!type.IsGenericType)
                return false;
            Type definition = type.GetGenericTypeDefinition();
            return definition == typeof(IList<>) || definition == typeof(ICollection<>) || definition == typeof(IEnumerable<>);
        }

        public static Boolean IsAssignable(Type type, Type otherType)
        {
            return type.IsAssignableFrom(otherType);
        }

        public static Boolean IsDictionary(Type type)
        {
            if (typeof(System.Collections.IDictionary).IsAssignableFrom(type))
                return true;
            if (!type.IsGenericType)
                return false;
            Type definition = type.GetGenericTypeDefinition();
            return definition == typeof(IDictionary<,>);
        }

        public static Boolean IsNullable(Type type)
        {
            return type.IsGenericType && type.GetGenericTypeDefinition() == typeof(Nullable<>);
        }

        public static Object ChangeTypeInvariant(Object value, Type type)
        {
            if (value != null)
                return Convert.ChangeType(value, Nullable.GetUnderlyingType(type) ?? type, CultureInfo.InvariantCulture);
            return null;
        }

        public static Boolean IsValueTypeOf(Type type)
        {
            return type.IsValueType;
        }

        public static IEnumerable<ConstructorInfo> GetConstructors(Type type)
        {
            return type.GetConstructors();
        }

        static readonly object[] EmptyArgs = new object[0];

        public static ConstructorInfo FindConstructor(Type type, params Type[] argsType)
        {
            var constructorInfos = GetConstructors(type);
            foreach (ConstructorInfo constructorInfo in constructorInfos)
            {
                var parameters = constructorInfo.GetParameters();
                if (argsType.Length != parameters.Length)
                    continue;
                Int32 i = 0;
                Boolean matches = true;
                foreach (ParameterInfo parameterInfo in constructorInfo.GetParameters())
                {
                    if (parameterInfo.ParameterType != argsType[i])
                    {
                        matches = false;
                        break;
                    }
                    i++;
                }
                if (matches)
                    return constructorInfo;
            }
            return null;
        }

        public static IEnumerable<PropertyInfo> GetAllProperties(Type type)
        {
            return type.GetProperties(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static);
        }

        public static IEnumerable<FieldInfo> GetAllFields(Type type)
        {
            return type.GetFields(BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.Instance | BindingFlags.Static);
        }

        public static MethodInfo GetPropertyGetter(PropertyInfo property)
        {
            return property.GetGetMethod(true);
        }

        public static MethodInfo GetPropertySetter(PropertyInfo property)
        {
            return property.GetSetMethod(true);
        }

        public static ObjectActivator ActivatorFromConstructor(ConstructorInfo constructor)
        {
            return CreateActivatorFromInfo(constructor);
        }

        public static ObjectActivator ActivatorForTypes(Type type, params Type[] argsType)
        {
            return CreateActivatorByArgs(type, argsType);
        }

        public static ObjectActivator CreateActivatorFromInfo(ConstructorInfo constructor)
        {
            return delegate (object[] args)
            {
                return constructor.Invoke(args);
            };
        }

        public static ObjectActivator CreateActivatorByArgs(Type type, params Type[] argsType)
        {
            var constructorInfo = FindConstructor(type, argsType);
            return constructorInfo == null ? null : CreateActivatorFromInfo(constructorInfo);
        }

        public static ObjectGetter CreatePropertyGetter(PropertyInfo property)
        {
            return CreatePropertyGetterFromInfo(property);
        }

        public static ObjectGetter CreateFieldGetter(FieldInfo field)
        {
            return CreateFieldGetterFromInfo(field);
        }

        public static ObjectGetter CreatePropertyGetterFromInfo(PropertyInfo property)
        {
            MethodInfo methodInfo = GetPropertyGetter(property);
            return delegate (Object source)
            {
                return methodInfo.Invoke(source, EmptyArgs);
            };
        }

        public static ObjectGetter CreateFieldGetterFromInfo(FieldInfo field)
        {
            return delegate (Object source)
            {
                return field.GetValue(source);
            };
        }

        public static ObjectSetter CreatePropertySetter(PropertyInfo property)
        {
            return CreatePropertySetterFromInfo(property);
        }

        public static ObjectSetter CreateFieldSetter(FieldInfo field)
        {
            return CreateFieldSetterFromInfo(field);
        }

        public static ObjectSetter CreatePropertySetterFromInfo(PropertyInfo property)
        {
            MethodInfo methodInfo = GetPropertySetter(property);
            return delegate (Object source, Object value)
            {
                methodInfo.Invoke(source, new object[] { value });
            };
        }

        public static ObjectSetter CreateFieldSetterFromInfo(FieldInfo field)
        {
            return delegate (Object source, Object value)
            {
                field.SetValue(source, value);
            };
        }
    }
}
