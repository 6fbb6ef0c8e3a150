// Stand-in for the COM server library of the detailing host (RBCTCOMSERVERLib): the editors and iterators it
// hands out as COM objects. Their callers free them with Marshal.ReleaseComObject, which takes runtime-callable
// wrappers only, so each is a COM interface here (ComServer.cs), and each one handed out is a COM object in
// unmanaged memory whose function table calls the in-memory object: the table of an interface is made from
// its methods, in their order, each entry returning the COM result code and giving the method's result
// through its last argument.
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Reflection.Emit;
using System.Runtime.InteropServices;

namespace RBCTCOMSERVERLib
{
    public static class ComObjects
    {
        private const int S_OK = 0, E_NOINTERFACE = unchecked((int)0x80004002), E_FAIL = unchecked((int)0x80004005);
        private static readonly Guid IID_IUnknown = new Guid("00000000-0000-0000-C000-000000000046");

        private static readonly object gate = new object();
        private static readonly List<Type> interfaces = new List<Type>();
        private static readonly List<IntPtr> tables = new List<IntPtr>();
        private static readonly List<MethodInfo> methods = new List<MethodInfo>();
        // kept here so that the tables' entries stay alive
        private static readonly List<Delegate> calls = new List<Delegate>();
        private static ModuleBuilder module;

        private delegate int QueryInterfaceCall(IntPtr self, ref Guid iid, out IntPtr result);
        private delegate int SelfCall(IntPtr self);
        private static readonly QueryInterfaceCall queryInterface = QueryInterface;
        private static readonly SelfCall addRef = AddRef, release = Release;

        /// <summary>The object as the server hands it out: a COM object of the interface I, which it implements.</summary>
        internal static I Wrap<I>(I item) where I : class
        {
            int kind = KindOf(typeof(I));
            // the object: its function table, its reference count, a handle of the in-memory object, its interface
            IntPtr unknown = Marshal.AllocHGlobal(4 * IntPtr.Size);
            Marshal.WriteIntPtr(unknown, 0, tables[kind]);
            Marshal.WriteIntPtr(unknown, IntPtr.Size, new IntPtr(1));
            Marshal.WriteIntPtr(unknown, 2 * IntPtr.Size, GCHandle.ToIntPtr(GCHandle.Alloc(item)));
            Marshal.WriteIntPtr(unknown, 3 * IntPtr.Size, new IntPtr(kind));
            I com = (I)Marshal.GetObjectForIUnknown(unknown);
            Marshal.Release(unknown); // the wrapper holds the object now
            return com;
        }

        private static int KindOf(Type type)
        {
            lock (gate)
            {
                int kind = interfaces.IndexOf(type);
                if (kind >= 0)
                    return kind;
                List<MethodInfo> own = new List<MethodInfo>(type.GetMethods());
                own.Sort((a, b) => a.MetadataToken.CompareTo(b.MetadataToken));
                List<Delegate> entries = new List<Delegate> { queryInterface, addRef, release };
                foreach (MethodInfo method in own)
                {
                    methods.Add(method);
                    entries.Add(Entry(method, methods.Count - 1));
                }
                IntPtr table = Marshal.AllocHGlobal(entries.Count * IntPtr.Size);
                for (int i = 0; i < entries.Count; i++)
                    Marshal.WriteIntPtr(table, i * IntPtr.Size, Marshal.GetFunctionPointerForDelegate(entries[i]));
                calls.AddRange(entries);
                interfaces.Add(type);
                tables.Add(table);
                return interfaces.Count - 1;
            }
        }

        /// <summary>The type a value of the method takes in the call: a number as it is, a string or object as a pointer.</summary>
        private static Type Native(Type type)
        {
            if (type.IsEnum)
                return Enum.GetUnderlyingType(type);
            if (type == typeof(bool))
                return typeof(short);
            return type.IsPrimitive ? type : typeof(IntPtr);
        }

        /// <summary>
        /// The table entry of a method: int Call(IntPtr self, arguments..., [IntPtr result]), which hands the
        /// arguments to Dispatch with the method's number.
        /// </summary>
        private static Delegate Entry(MethodInfo method, int number)
        {
            if (module == null)
                module = AppDomain.CurrentDomain.DefineDynamicAssembly(new AssemblyName("RBCTCOMSERVERLib.Calls"), AssemblyBuilderAccess.Run).DefineDynamicModule("Calls");
            ParameterInfo[] parameters = method.GetParameters();
            List<Type> types = new List<Type> { typeof(IntPtr) };
            foreach (ParameterInfo parameter in parameters)
                types.Add(Native(parameter.ParameterType));
            bool hasResult = method.ReturnType != typeof(void);
            if (hasResult)
                types.Add(typeof(IntPtr));

            TypeBuilder call = module.DefineType("Call" + number, TypeAttributes.Public | TypeAttributes.Sealed, typeof(MulticastDelegate));
            call.DefineConstructor(MethodAttributes.Public | MethodAttributes.HideBySig | MethodAttributes.RTSpecialName, CallingConventions.Standard, new[] { typeof(object), typeof(IntPtr) })
                .SetImplementationFlags(MethodImplAttributes.Runtime | MethodImplAttributes.Managed);
            call.DefineMethod("Invoke", MethodAttributes.Public | MethodAttributes.HideBySig | MethodAttributes.NewSlot | MethodAttributes.Virtual, typeof(int), types.ToArray())
                .SetImplementationFlags(MethodImplAttributes.Runtime | MethodImplAttributes.Managed);
            Type callType = call.CreateType();

            TypeBuilder body = module.DefineType("Body" + number, TypeAttributes.Public | TypeAttributes.Sealed | TypeAttributes.Abstract);
            MethodBuilder run = body.DefineMethod("Run", MethodAttributes.Public | MethodAttributes.Static, typeof(int), types.ToArray());
            ILGenerator il = run.GetILGenerator();
            il.Emit(OpCodes.Ldarg_0);
            il.Emit(OpCodes.Ldc_I4, number);
            il.Emit(OpCodes.Ldc_I4, parameters.Length);
            il.Emit(OpCodes.Newarr, typeof(object));
            for (int i = 0; i < parameters.Length; i++)
            {
                il.Emit(OpCodes.Dup);
                il.Emit(OpCodes.Ldc_I4, i);
                il.Emit(OpCodes.Ldarg, i + 1);
                il.Emit(OpCodes.Box, types[i + 1]);
                il.Emit(OpCodes.Stelem_Ref);
            }
            if (hasResult)
                il.Emit(OpCodes.Ldarg, types.Count - 1);
            else
            {
                il.Emit(OpCodes.Ldc_I4_0);
                il.Emit(OpCodes.Conv_I);
            }
            il.Emit(OpCodes.Call, typeof(ComObjects).GetMethod("Dispatch", BindingFlags.Public | BindingFlags.Static));
            il.Emit(OpCodes.Ret);
            return Delegate.CreateDelegate(callType, body.CreateType().GetMethod("Run"));
        }

        /// <summary>A method of an object handed out, called through its table: the COM result code.</summary>
        public static int Dispatch(IntPtr self, int number, object[] arguments, IntPtr result)
        {
            try
            {
                MethodInfo method = methods[number];
                object item = GCHandle.FromIntPtr(Marshal.ReadIntPtr(self, 2 * IntPtr.Size)).Target;
                ParameterInfo[] parameters = method.GetParameters();
                object[] values = new object[parameters.Length];
                for (int i = 0; i < parameters.Length; i++)
                    values[i] = FromNative(parameters[i].ParameterType, arguments[i]);
                object value = method.Invoke(item, values);
                if (result != IntPtr.Zero)
                    ToNative(method.ReturnType, value, result);
                return S_OK;
            }
            catch (Exception)
            {
                return E_FAIL;
            }
        }

        private static object FromNative(Type type, object value)
        {
            if (type.IsEnum)
                return Enum.ToObject(type, value);
            if (type == typeof(bool))
                return (short)value != 0;
            if (type.IsPrimitive)
                return value;
            IntPtr pointer = (IntPtr)value;
            if (pointer == IntPtr.Zero)
                return null;
            return type == typeof(string) ? Marshal.PtrToStringBSTR(pointer) : Marshal.GetObjectForIUnknown(pointer);
        }

        private static void ToNative(Type type, object value, IntPtr result)
        {
            Type native = Native(type);
            if (type == typeof(bool))
                Marshal.WriteInt16(result, (short)((bool)value ? -1 : 0));
            else if (native == typeof(double))
                Marshal.WriteInt64(result, BitConverter.DoubleToInt64Bits((double)value));
            else if (native == typeof(float))
                Marshal.WriteInt32(result, BitConverter.ToInt32(BitConverter.GetBytes((float)value), 0));
            else if (native == typeof(long) || native == typeof(ulong))
                Marshal.WriteInt64(result, Convert.ToInt64(value));
            else if (native == typeof(short) || native == typeof(ushort))
                Marshal.WriteInt16(result, Convert.ToInt16(value));
            else if (native == typeof(byte) || native == typeof(sbyte))
                Marshal.WriteByte(result, Convert.ToByte(value));
            else if (native != typeof(IntPtr))
                Marshal.WriteInt32(result, Convert.ToInt32(value));
            else if (value == null)
                Marshal.WriteIntPtr(result, IntPtr.Zero);
            else if (type == typeof(string))
                Marshal.WriteIntPtr(result, Marshal.StringToBSTR((string)value));
            else
                Marshal.WriteIntPtr(result, Marshal.GetIUnknownForObject(value));
        }

        private static int QueryInterface(IntPtr self, ref Guid iid, out IntPtr result)
        {
            result = IntPtr.Zero;
            Type type = interfaces[Marshal.ReadIntPtr(self, 3 * IntPtr.Size).ToInt32()];
            if (iid != IID_IUnknown && iid != type.GUID)
                return E_NOINTERFACE;
            AddRef(self);
            result = self;
            return S_OK;
        }

        private static int AddRef(IntPtr self)
        {
            int count = Marshal.ReadIntPtr(self, IntPtr.Size).ToInt32() + 1;
            Marshal.WriteIntPtr(self, IntPtr.Size, new IntPtr(count));
            return count;
        }

        private static int Release(IntPtr self)
        {
            int count = Marshal.ReadIntPtr(self, IntPtr.Size).ToInt32() - 1;
            Marshal.WriteIntPtr(self, IntPtr.Size, new IntPtr(count));
            if (count == 0)
            {
                GCHandle.FromIntPtr(Marshal.ReadIntPtr(self, 2 * IntPtr.Size)).Free();
                Marshal.FreeHGlobal(self);
            }
            return count;
        }
    }
}
