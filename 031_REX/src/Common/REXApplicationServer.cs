using System;
using System.Runtime.InteropServices;
using System.Reflection;
using Autodesk.REX.Common;

namespace REX.Common
{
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
