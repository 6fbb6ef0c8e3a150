using System;
using REXAPI = Autodesk.REX.Common;

namespace REX.Shared.Common
{
    /// <summary>
    /// Base class for REX COM Proxy class.
    /// </summary>
    /// <typeparam name="T">Casting class.</typeparam>
    public class REXCOMProxyClass<T>
    {
        protected COMObject Obj = new COMObject();

        /// <summary>
        /// Creates the server regardless of processor architecture.
        /// </summary>
        /// <param name="x86GUID">The X86 GUID.</param>
        /// <param name="x64GUID">The X64 GUID.</param>
        protected virtual void Create(string x86GUID, string x64GUID)
        {
            // The class id matching the process bitness is created in process.
            if (REXLibrary.GetProcessArchitectureByEnum() == REXEnums.ProcessArchitecture.x64)
            {
                Obj.CreateClassId(x64GUID);
            }
            else
            {
                Obj.CreateClassId(x86GUID);
            }
        }

        /// <summary>
        /// Creates the server. CLSID creation mode.
        /// </summary>
        /// <param name="x86GUID">The GUID.</param>
        protected virtual void Create(string x86GUID)
        {
            // A 64-bit process creates the class through the x86 proxy, because only the x86 GUID
            // is known here.
            if (REXLibrary.GetProcessArchitectureByEnum() == REXEnums.ProcessArchitecture.x64)
            {
                Obj.Object = REXx86Proxy.CreateObjectByCLSID(x86GUID);
            }
            else
            {
                Obj.CreateClassId(x86GUID);
            }
        }

        /// <summary>
        /// Creates the server regardless of processor architecture.
        /// </summary>
        /// <param name="GUID">The GUID.</param>
        protected virtual void CreateAsServer(string GUID)
        {
            Obj.Object = REXProxyCOMServer.CreateObjectByCLSID(GUID);
        }

        /// <summary>
        /// Wrapped object.
        /// </summary>
        public object Object
        {
            get
            {
                return Obj.Object;
            }
        }

        /// <summary>
        /// Interface exposed by wrapped object.
        /// </summary>
        public T Interface
        {
            get
            {
                // The cast throws if the object is null or does not implement T.
                return (T)Obj.Object;
            }
        }

        /// <summary>
        /// Destroy COM object.
        /// </summary>
        public virtual void Release()
        {
            Obj.Release();
        }
    }
}
