namespace REX.Common
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using System.ComponentModel;
    using System.Drawing;
    using System.Runtime.Serialization;

    /// <summary>
    /// Binder for the BinaryFormatter that reads the program's stored data (an extension's data in a
    /// model, template or file, and the objects stored inside it). It binds the types that the
    /// program stores: its own types and those derived from them (as a product's bridge derived from
    /// the bridge library's), primitives, strings and enums, and the framework types listed below,
    /// also as array elements and generic arguments. Any other type is refused with a
    /// SerializationException, so that data someone else altered cannot make the formatter create it.
    /// </summary>
    public class REXSerializationBinder : SerializationBinder
    {
        /// <summary>
        /// The framework types found in the stored data. The delegate holders are there because the
        /// program's objects are stored with the handlers of their events.
        /// </summary>
        private static readonly HashSet<Type> FrameworkTypes = new HashSet<Type>
        {
            typeof(object), typeof(string), typeof(decimal), typeof(DateTime), typeof(TimeSpan), typeof(Guid), typeof(Nullable<>),
            typeof(List<>), typeof(Dictionary<,>), typeof(KeyValuePair<,>), typeof(ReadOnlyCollection<>), typeof(BindingList<>),
            typeof(object).Assembly.GetType("System.Collections.Generic.GenericEqualityComparer`1"),
            typeof(object).Assembly.GetType("System.Collections.Generic.ObjectEqualityComparer`1"),
            typeof(object).Assembly.GetType("System.Collections.Generic.EnumEqualityComparer`1"),
            typeof(object).Assembly.GetType("System.DelegateSerializationHolder"),
            typeof(object).Assembly.GetType("System.DelegateSerializationHolder+DelegateEntry"),
            typeof(object).Assembly.GetType("System.Reflection.MemberInfoSerializationHolder"),
            typeof(Bitmap)
        };

        public override Type BindToType(string assemblyName, string typeName)
        {
            Type type = Type.GetType(typeName + ", " + assemblyName, false);
            if (type == null || !IsStored(type))
            {
                throw new SerializationException("The data holds a type that the program does not store: " + typeName + ", " + assemblyName);
            }

            return type;
        }

        private static bool IsStored(Type type)
        {
            if (type.HasElementType)
            {
                return IsStored(type.GetElementType());
            }

            if (type.IsGenericType && !type.IsGenericTypeDefinition)
            {
                foreach (Type argument in type.GetGenericArguments())
                {
                    if (!IsStored(argument))
                    {
                        return false;
                    }
                }

                type = type.GetGenericTypeDefinition();
            }

            if (type.IsPrimitive || type.IsEnum || FrameworkTypes.Contains(type))
            {
                return true;
            }

            for (Type baseType = type; baseType != null; baseType = baseType.BaseType)
            {
                if (baseType.Assembly == typeof(REXSerializationBinder).Assembly)
                {
                    return true;
                }
            }

            return false;
        }
    }
}
