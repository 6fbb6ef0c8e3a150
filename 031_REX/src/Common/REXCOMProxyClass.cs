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

    #region REXProxyCOMServer
    /// <summary>
    /// REXProxyCOMServer - creates objects registered on the ApplicationServer
    /// </summary>
    internal class REXProxyCOMServer
    {
        /// <summary>
        /// One application server is created lazily and then shared by every caller of this class;
        /// the creation is not locked.
        /// </summary>
        public static REXApplicationServer appServer = null;

        /// <summary>
        /// Create an object in the ApplicationServer.
        /// </summary>
        public static object CreateObjectByCLSID(string ClassID)
        {
            if (appServer == null) appServer = new REXApplicationServer();
            return appServer.CreateServerObjectByCLSID(ClassID);
        }

        /// <summary>
        /// Create an object in the ApplicationServer.
        /// </summary>
        public static object CreateObjectByProgID(string ProgID)
        {
            if (appServer == null) appServer = new REXApplicationServer();
            return appServer.CreateServerObjectByProgID(ProgID);
        }
    }
    #endregion

    #region REXx86Proxy
    /// <summary>
    /// REXx86Proxy - helps to work with 32-bit libraries when process is running in 64-bit
    /// </summary>
    internal class REXx86Proxy
    {
        /// <summary>
        /// This server instance is kept apart from the one in REXProxyCOMServer, so both can exist
        /// at once.
        /// </summary>
        public static REXApplicationServer appServer = null;
        
        /// <summary>
        /// Creates an object in the ApplicationServer.
        /// </summary>
        public static object CreateObjectByCLSID(string ClassID)
        {
            // In an x86 process the class is created directly; an invalid CLSID string then throws
            // instead of returning null.
            if (REXLibrary.GetProcessArchitectureByEnum() == REXEnums.ProcessArchitecture.x64)
            {
                if (appServer == null) appServer = new REXApplicationServer();
                return appServer.CreateObjectByCLSID(ClassID);
            }

            Guid TypeInfo = new Guid(ClassID);
            Type type = Type.GetTypeFromCLSID(TypeInfo, false);
            if (type != null)
                return Activator.CreateInstance(type);

            return null;
        }

        /// <summary>
        /// Creates an object in the ApplicationServer.
        /// </summary>
        public static object CreateObjectByProgID(string ProgID)
        {
            if (REXLibrary.GetProcessArchitectureByEnum() == REXEnums.ProcessArchitecture.x64)
            {
                if (appServer == null) appServer = new REXApplicationServer();
                return appServer.CreateObjectByProgID(ProgID);
            }

            Type type = Type.GetTypeFromProgID(ProgID);
            if (type != null)
                return Activator.CreateInstance(type);

            return null;
        }
    }

    #endregion

    #region RevitxApp
    
    /// <summary>
    /// The REXRevitApp class provides creation of the ApplicationServer as COM object
    /// </summary>
    internal class REXApplicationServer
    {
        private COMObject AREXAppRef;

        #region Public

        /// <summary>
        /// Method for conecting of the subordinated process.
        /// </summary>
        /// <param name="Name">Name of dll library</param>
        /// <returns>Return</returns>
        public object Connect(string Name)
        {
            return Connect(Name, "");
        }

        /// <summary>
        /// Method for conecting of the subordinated process.
        /// </summary>
        /// <param name="Name">Name of dll library</param>
        /// <param name="Arguments">Argument for subordinated process</param>
        /// <returns></returns>
        public object Connect(string Name, string Arguments)
        {
            // The default wait is 600000 ms, which is 10 minutes.
            return Connect(Name, Arguments, 600000);
        }

        /// <summary>
        ///  Method for conecting of the subordinated process.
        /// </summary>
        /// <param name="Name">Name of dll library</param>
        /// <param name="Arguments">Argument for subordinated process</param>
        /// <param name="WaitTime">Time for waiting on registered object.</param>
        /// <returns></returns>
        public object Connect(string Name, string Arguments, long WaitTime)
        {
            if (!Create()) return null;
            return AREXAppRef.Invoke("Connect", Name, Arguments, WaitTime);
        }

        /// <summary>
        /// Registration of service object.
        /// </summary>
        /// <param name="Name">Name of connected object.</param>
        /// <param name="Obj">Connected object.</param>
        /// <returns></returns>
        public bool RegisterCOMObject(string Name, object Obj)
        {
            if (!Create()) return false;
            return (bool)AREXAppRef.Invoke("RegisterObject", Name, Obj);
        }
 
        /// <summary>
        /// Unregistration of the service object.
        /// </summary>
        /// <param name="Name">Name of connected object.</param>
        public void UnRegisterCOMObject(string Name)
        {
            if (!Create()) return;
            AREXAppRef.Invoke("UnRegisterObject", Name);
        }

        /// <summary>
        /// Getting of the service COM interface.
        /// </summary>
        /// <param name="Name">Name of queried object.</param>
        public object GetObject(string Name)
        {
            if (!Create()) return null;
            return AREXAppRef.Invoke("GetObject", Name);
        }

        /// <summary>
        /// Waits for a registered object.
        /// </summary>
        /// <param name="Name">Name of eriquested registered object.</param>
        /// <param name="WaitTime">Maximum waiting time.</param>
        /// <returns></returns>
        public object WaitForObject(string Name, long WaitTime)
        {
            if (!Create()) return null;
            return AREXAppRef.Invoke("WaitForObject", Name, WaitTime);
        }

        /// <summary>
        /// This sends Connect with the name "break" to the server; the server handles how pending
        /// waits end.
        /// </summary>
        public void BreakWaiting()
        {
            if (!Create()) return;
            Connect("break");
        }

        /// <summary>
        /// Property for getting actualy used languge.
        /// </summary>
        public int Language
        {
            get
            {
                // -1 marks that the server could not be reached; it is never a real language
                // value.
                if (!Create()) return -1;
                return (int)AREXAppRef.Get("Language");

            }
            set
            {
                if (!Create()) return;
                AREXAppRef.Put("Language", value);
            }
        }

        /// <summary>
        /// Release of the running REXApplicationServer;
        /// </summary>
        public void ReleaseApplication()
        {
            if (!Create()) return;
            AREXAppRef.Invoke("ReleaseApplication");
        }

        /// <summary>
        /// Creation of the object according to CLSID which is registered on server.
        /// </summary>
        /// <param name="ClassID"></param>
        /// <returns></returns>
        public object CreateServerObjectByCLSID(string ClassID)
        {
            if (!Create()) return null;
            // The server is given the braced form: "ABC-..." becomes "{ABC-...}". Input that
            // already starts with '{' is passed through unchanged.
            if (!ClassID.StartsWith("{")) ClassID = "{" + ClassID + "}";
            return AREXAppRef.Invoke("CreateServerObjectByCLSID", ClassID);
        }

        /// <summary>
        /// Creation of the object according to ProgID which is registered on server.
        /// </summary>
        /// <param name="ProgID"></param>
        /// <returns></returns>
        public object CreateServerObjectByProgID(string ProgID)
        {
            if (!Create()) return null;
            return AREXAppRef.Invoke("CreateServerObjectByProgID", ProgID);
        }

        /// <summary>
        /// Creation of the object according to CLSID.
        /// </summary>
        /// <param name="ClassID"></param>
        /// <returns></returns>
        public object CreateObjectByCLSID(string ClassID)
        {
            if (!Create()) return null;
            if (!ClassID.StartsWith("{")) ClassID = "{" + ClassID + "}";
            return AREXAppRef.Invoke("CreateObjectByCLSID", ClassID);
        }

        /// <summary>
        /// Creation of the object according to ProgID.
        /// </summary>
        /// <param name="ProgID"></param>
        /// <returns></returns>
        public object CreateObjectByProgID(string ProgID)
        {
            if (!Create()) return null;
            return AREXAppRef.Invoke("CreateObjectByProgID", ProgID);
        }

        #endregion

        #region Private internals

        /// <summary>
        /// The server object is created lazily, and created again if it was released. If the ProgID
        /// is not registered, AREX.exe /regserver is run once and creation retried.
        /// </summary>
        private bool Create()
        {
            if (AREXAppRef == null || AREXAppRef.Object == null)
            {
                AREXAppRef = new COMObject();
                if (!AREXAppRef.Create("AREX.Application"))
                {
                    REXEnvironment Env = new REXEnvironment(REXConst.ENG_DedicatedVersionName);
                    string ExePath = System.IO.Path.Combine(Env.GetPath(REXEnvironment.PathType.BIN), "AREX.exe");
                    System.Diagnostics.Process aProc = System.Diagnostics.Process.Start(ExePath, "/regserver");
                    // This blocks until the registration process exits, with no timeout.
                    aProc.WaitForExit();
                    if (!AREXAppRef.Create("AREX.Application"))
                    {
                        // A failed second attempt is only logged; callers see false and fall back
                        // to their defaults.
                        REXLogger.Set("Engine");
                        REXLogger.Log(REXLogger.Level.CRITICAL, "Can't create AREX.Application COM server!");
                    }
                }
            }
            return AREXAppRef.Object != null;
        }

        #endregion
    }
    #endregion

}
