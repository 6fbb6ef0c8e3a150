using System;
using System.Runtime.InteropServices;
using System.Reflection;
using Autodesk.REX.Common;

namespace REX.Common
{ 
    #region Proxy COM class
    /// <summary>
	/// Class ProxyCOMClass provides loading of the COM objects by the ClassID
	/// </summary>
    public class REXCOMProxyClass<T>
	{
        /// <summary>
        /// Create new object
        /// </summary>
        /// <param name="x86GUID">GUID for x86</param>
        /// <param name="x64GUID">GUID for x64</param>
        protected virtual void Create(string x86GUID, string x64GUID)
        {
            // Each bitness creates the CLSID that is registered for it; the return value of
            // CreateClassId is ignored, so on failure Obj.Object stays null.
            if (REXLibrary.GetProcessArchitectureByEnum() == REXEnums.ProcessArchitecture.x64)
                Obj.CreateClassId(x64GUID);
            else
                Obj.CreateClassId(x86GUID);
        }

        /// <summary>
        /// Create new object
        /// </summary>
        /// <param name="x86GUID">GUID for x86</param>
        protected virtual void Create(string x86GUID)
        {
            // A 64-bit process cannot load a 32-bit in-process server, so the object is created
            // through the application server.
            if (REXLibrary.GetProcessArchitectureByEnum() == REXEnums.ProcessArchitecture.x64)
                Obj.Object = REXx86Proxy.CreateObjectByCLSID(x86GUID);
            else Obj.CreateClassId(x86GUID);
        }

        /// <summary>
        /// Create object as server
        /// </summary>
        /// <param name="GUID">GUID for x86</param>
        protected virtual void CreateAsServer(string GUID)
        {
            Obj.Object = REXProxyCOMServer.CreateObjectByCLSID(GUID);
        }

		/// <summary>
		/// Every proxy owns its own wrapper; Release frees only the object it holds.
		/// </summary>
		protected COMObject Obj = new COMObject();

        #region Properties

        /// <summary>
        /// Returns object
        /// </summary>
        public object Object
        {
            get { return Obj.Object; }
        }

        /// <summary>
        /// Returns interface
        /// </summary>
        public T Interface
        {
            // The cast throws when the object does not implement T. When no object was created,
            // the result is null (or default for reference T).
            get { return (T)Obj.Object; }
        }

        #endregion

        /// <summary>
		/// Realese object
		/// </summary>
        public virtual void Release()
		{
            Obj.Release();
		}
	}
    #endregion

    #region COM Object

	/// <summary>
	/// The class COMObject provides basic manipulation with COM object loading and Release
	/// </summary>
	public class COMObject
	{
		//reference to the managed interface
		private object ObjectRef;
		
		/// <summary>
		/// Constructor
		/// </summary>
		public COMObject()
		{
			ObjectRef = null;
		}

		/// <summary>
		/// Constructor on basis of the progID
		/// </summary>
		/// <param name="ProgId">ProgID of creating object</param>
		public COMObject(string ProgId)
		{
			Create(ProgId);
		}

		/// <summary>
		/// Constructor on basis COM object
		/// </summary>
		/// <param name="COMObject">COM object for embeding into current object</param>
		public COMObject(object COMObject)
		{
			ObjectRef = COMObject;
		}

		/// <summary>
		/// Returns the Object
		/// </summary>
		public object Object
		{
			get
			{
				return ObjectRef;
			}
			set
			{
				ObjectRef = value;
			}
		}

		/// <summary>
		/// Release object
		/// </summary>
		public void Release()
		{
			// ReleaseComObject lowers the runtime wrapper count for every holder of this RCW, and
			// the field is set to null so a repeated Release does nothing.
			if(ObjectRef != null)
			{
				Marshal.ReleaseComObject(ObjectRef);
				ObjectRef = null;
			}			
		}

		/// <summary>
		/// Create new object with progID
		/// </summary>
		/// <param name="ProgID">ProgID for new object</param>
		/// <returns>True for success create object</returns>
		public bool Create(string ProgID)
		{
			// An object already held is released before being replaced, so no reference to it is
			// left behind.
			if (ObjectRef != null) 
				Release();

			try
			{
				// GetTypeFromProgID returns null for an unknown ProgID; creation errors are caught
				// and reported as false.
				Type type = Type.GetTypeFromProgID (ProgID);
				if (type != null)
				{
					ObjectRef = Activator.CreateInstance (type);
                   if (ObjectRef != null)
						return true;
                }
			}
            catch
			{
				ObjectRef = null;
			}
			return false;
		}

        /// <summary>
        /// Create new object with CLSID
        /// </summary>
        /// <param name="ClsID">ID of requested object</param>
        /// <returns>True for success create object</returns>
        public bool CreateClassId(string ClsID)
        {
            if (ObjectRef != null) Release();

            try
            {
                // A malformed CLSID string throws here and is caught, which gives false.
                Guid TypeInfo = new Guid(ClsID);
                Type type = Type.GetTypeFromCLSID(TypeInfo, false);
                if (type != null)
                {
                    ObjectRef = Activator.CreateInstance(type);
                    if (ObjectRef != null)
                        return true;
                }
            }
            catch (Exception)
            {
                ObjectRef = null;
            }
            return false;
        }
        
        /// <summary>
		/// Invoke of the method
		/// </summary>
		/// <param name="MethodName">Name of invoked method</param>
		/// <returns>Return from the method</returns>
		public object Invoke(string MethodName)
		{
			return Invoke(MethodName, BindingFlags.InvokeMethod, null);
		}

		/// <summary>
		/// Method for gettng of the value of the property
		/// </summary>
		/// <param name="PropertyName">Name of property</param>
		/// <returns>Value of the property</returns>
		public object Get(string PropertyName)
		{
			return Invoke(PropertyName, BindingFlags.GetProperty, null);
		}

		/// <summary>
		/// Method for setting of the property
		/// </summary>
		/// <param name="PropertyName">Name of the property</param>
		/// <param name="Value">Contain of the value for setting</param>
		public void Put(string PropertyName, object Value)
		{
			Invoke(PropertyName, BindingFlags.SetProperty, new object[] {Value});
		}

		/// <summary>
		/// Invoke of the method with parameters
		/// </summary>
		/// <param name="MethodName">Name of the invoked method</param>
		/// <param name="args">Arguments of the method</param>
		/// <returns>Return from the method</returns>
		public object Invoke(string MethodName, params object[] args)
		{
			return Invoke(MethodName, BindingFlags.InvokeMethod, args);			
		}

		#region Private internals
		
		/// <summary>
		/// Invoke programm
		/// </summary>
		/// <param name="Name">Name of the method or name of the property</param>
		/// <param name="bindingFlags">bindingFlags of the method</param>
		/// <param name="args">Arguments for method or property</param>
		/// <returns>Return value of invocation</returns>
        public object Invoke(string Name, BindingFlags bindingFlags, params object[] args)
		{
			// With no object, calls return null instead of throwing; errors raised by the COM
			// member itself still propagate.
			if(ObjectRef == null) return null;
			return ObjectRef.GetType().InvokeMember(Name, bindingFlags, null, ObjectRef, args);

		}
		#endregion
	}
    #endregion

}
