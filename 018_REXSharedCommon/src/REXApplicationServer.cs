using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using Autodesk.REX.Common;

namespace REX.Shared.Common
{
    /// <summary>
    /// REXApplicationServer
    /// </summary>
    public class REXApplicationServer
    {
        private COMObject m_Object = null;
              
        public REXApplicationServer()
        {
        }

        public object Connect(string Name)
        {
            // The default wait is 600000, passed to the server unchanged.
            return Connect(Name, "", 600000L);
        }

        /// <summary>
        /// Method of getting object from server.
        /// </summary>
        /// <param name="Name">Name of application instance.</param>
        /// <param name="Arguments">Parameters pased to client.OnConnectI().</param>
        /// <returns>An object.</returns>
        public object Connect(string Name, string Arguments)
        {
            return Connect(Name, Arguments, 600000L);
        }

        public object Connect(string Name, string Arguments, long WaitTime)
        {
            // Every public member first ensures the COM server exists and returns null, false, -1
            // or nothing when it cannot be created.
            if (!Create())
                return null;

            object[] Args = { Name, Arguments, WaitTime };
            return (m_Object.Invoke("Connect", Args));            
        }

        public bool RegisterCOMObject(string Name, object Obj)
        {
            if (!Create())
                return false;

            object[] Args = { Name, Obj };
            return (bool)(m_Object.Invoke("RegisterObject", Args));
        }

        public void UnRegisterCOMObject(string Name)
        {
            if (!Create())
                return;

            object[] Args = {Name};
            m_Object.Invoke("UnRegisterObject", Args);
        }

        /// <summary>
        /// Gets the server object by its name.
        /// </summary>
        /// <param name="Name">Name.</param>
        /// <returns>Object.</returns>
        public object GetObject(string Name)
        {
            if (!Create())
                return null;

            object[] Args = { Name };

            return (m_Object.Invoke("GetObject", Args));
        }

        /// <summary>
        /// Waits for the object by name passed in parameter.
        /// </summary>
        public object WaitForObject(string Name, long WaitTime)
        {
            if (!Create())
                return null;

            object[] Args = { Name, WaitTime};
            return m_Object.Invoke("WaitForObject", Args);
        }

        /// <summary>
        /// Breaks waiting for object.
        /// </summary>
        public void BreakWaiting()
        {
            if (!this.Create())
                return;

            // Connecting with the name "break" is the signal sent to end a pending wait.
            Connect("break");
        }

        /// <summary>
        /// Language used by server.
        /// </summary>
        public int Language
        {
            get
            {
                if (!Create())
                    return -1;
                // -1 is returned when the server is unavailable, so it must not be read as a
                // language code.
                return (int)(m_Object.Get("Language"));                
            }
            set
            {
                if (!Create())
                    return;
                m_Object.Put("Language", value);
            }
        }

        /// <summary>
        /// Shuts down the server.
        /// </summary>
        public void ReleaseApplication()
        {
            if (!Create())
                return;

            m_Object.Invoke("ReleaseApplication");
        }

        /// <summary>
        /// Creates an object inside a Server Process.  The object will not be registered on the Server Object Dictionary.
        /// </summary>
        /// <param name="ClassID">GUID of the specified class, enclosed in curly brackets. Example: "{0002DF02-0000-0000-C000-000000000046}"</param>
        public object CreateServerObjectByCLSID(string ClassID)
        {
            if (!Create())
                return null;

            // A CLSID without braces is wrapped, so "ABC" becomes "{ABC}"; a string that already
            // starts with "{" is passed unchanged.
            if (!ClassID.StartsWith("{"))
                ClassID = "{" + ClassID + "}";

            object[] Args = { ClassID };

            return m_Object.Invoke("CreateServerObjectByCLSID", Args);
        }

        /// <summary>
        /// Creates an object inside a Server Process.  The object will not be registered on the Server Object Dictionary.
        /// </summary>
        /// <param name="ProgID">The Program Identifier (as defined in the registry) of the object to be created. Example: "INXI3DApplication"</param>
        public object CreateServerObjectByProgID(string ProgID)
        {
            if (!Create())
                return null;

            object[] Args = { ProgID };

            return m_Object.Invoke("CreateServerObjectByProgID", Args);
        }

        /// <summary>
        /// Creates an object inside the Client Process.  The object will not be registered on the Server Object Dictionary.
        /// </summary>
        /// <param name="ClassID">GUID of the specified class, enclosed in curly brackets. Example: "{0002DF02-0000-0000-C000-000000000046}"</param>
        public object CreateObjectByCLSID(string ClassID)
        {
            if (!this.Create())
                return null;

            if (!ClassID.StartsWith("{"))
                ClassID = "{" + ClassID + "}";

            object[] Args = { ClassID };

            return this.m_Object.Invoke("CreateObjectByCLSID", Args);
        }

        /// <summary>
        /// Creates an object inside the Client Process.  The object will not be registered on the Server Object Dictionary.
        /// </summary>
        /// <param name="ProgID">The Program Identifier (as defined in the registry) of the specified object to be created. Example: "INXI3DApplication"</param>
        public object CreateObjectByProgID(string ProgID)
        {
            if (!this.Create())
                return null;

            object[] Args = { ProgID };

            return this.m_Object.Invoke("CreateObjectByProgID", Args);
        }

        private bool Create()
        {
            // The server is created again if the wrapper exists but its object was released.
            if (m_Object == null || m_Object.Object == null)
            {
                m_Object = new COMObject();

                // If creation fails, AREX.exe in the module folder is run with /regserver to
                // register the server, and creation is retried once after the process exits.
                if (!m_Object.Create("AREX.Application"))
                {
                    REXEnvironment Env = new REXEnvironment(REXConst.ENG_DedicatedVersionName);

                    string Path = System.IO.Path.Combine(Env.GetPath(REXEnvironment.PathType.Module), "AREX.exe");

                    Process proc = Process.Start(Path, "/regserver");
                    proc.WaitForExit();

                    if (!m_Object.Create("AREX.Application"))
                    {
                        // A second failure is only logged, and the caller sees false.
                        REXLogger.Set("Engine");
                        REXLogger.Log(REXLogger.Level.CRITICAL, "Can't create AREX.Application COM server!");
                    }
                }
            }

            return (m_Object.Object != null);
        }
    }
}
