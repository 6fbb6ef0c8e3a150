/*
 * Wraps a late-bound COM server created from the ProgID "AREX.Application" and forwards
 * connection, object registry, object creation and language calls to it by member name. The server
 * is created lazily: every public member first calls EnsureServer. EnsureServer builds the COM
 * object; if creation fails it registers the server executable and retries, and it reports an
 * error if the retry also fails. When no server is available, members return null, false or -1, or
 * do nothing, instead of throwing. A single COMObject is kept in a field and reused across calls
 * until its underlying Object is null.
 */
namespace ArexComBridge
{
    using Autodesk.REX.Common;
    using Application2;
    using ErrorHandling;
    using REX.Common;
    using System;
    using System.Diagnostics;
    using System.IO;

    internal class ResourceProvider
    {
        /// <summary>
        /// Holds the COM wrapper; EnsureServer replaces it whenever it or its underlying Object is
        /// null.
        /// </summary>
        private COMObject comObject;

        /// <summary>
        /// Uses an empty connection name and the default timeout value 600000, which is passed to
        /// the server unchanged.
        /// </summary>
        public object Connect(string name)
        {
            return this.ConnectWithTimeout(name, "", 600000L);
        }

        public object ConnectWithName(string name, string connectionName)
        {
            return this.ConnectWithTimeout(name, connectionName, 600000L);
        }

        public object ConnectWithTimeout(string name, string connectionName, long timeout)
        {
            if (!this.EnsureServer())
            {
                return null;
            }
            // Arguments reach the server's Connect member in the order name, connection name,
            // timeout, and its result is returned as is.
            return this.comObject.Invoke("Connect", new object[] { name, connectionName, timeout });
        }

        public bool RegisterObject(string name, object value)
        {
            if (!this.EnsureServer())
            {
                return false;
            }
            // The server's result is unboxed to bool, so any other return type throws
            // InvalidCastException.
            return (bool) this.comObject.Invoke("RegisterObject", new object[] { name, value });
        }

        public void UnregisterObject(string name)
        {
            if (this.EnsureServer())
            {
                this.comObject.Invoke("UnRegisterObject", new object[] { name });
            }
        }

        public object GetObject(string name)
        {
            if (!this.EnsureServer())
            {
                return null;
            }
            return this.comObject.Invoke("GetObject", new object[] { name });
        }

        public object WaitForObject(string name, long timeout)
        {
            if (!this.EnsureServer())
            {
                return null;
            }
            return this.comObject.Invoke("WaitForObject", new object[] { name, timeout });
        }

        public void Break()
        {
            if (this.EnsureServer())
            {
                // Sends the name "break" through Connect and discards whatever the server returns.
                this.Connect("break");
            }
        }

        public int Language
        {
            get
            {
                if (!this.EnsureServer())
                {
                    // -1 signals that no server could be created.
                    return -1;
                }
                return (int) this.comObject.Get("Language");
            }
            set
            {
                if (this.EnsureServer())
                {
                    this.comObject.Put("Language", value);
                }
            }
        }

        public void Release()
        {
            if (this.EnsureServer())
            {
                this.comObject.Invoke("ReleaseApplication", new object[0]);
            }
        }

        public object CreateServerObjectByClsid(string clsid)
        {
            if (!this.EnsureServer())
            {
                return null;
            }
            // Adds braces only when the opening one is missing: "ABC" becomes "{ABC}", while
            // "{ABC}" passes unchanged. A null clsid throws NullReferenceException here once the
            // server exists.
            if (!clsid.StartsWith("{"))
            {
                clsid = "{" + clsid + "}";
            }
            return this.comObject.Invoke("CreateServerObjectByCLSID", new object[] { clsid });
        }

        public object CreateServerObjectByProgId(string progId)
        {
            if (!this.EnsureServer())
            {
                return null;
            }
            return this.comObject.Invoke("CreateServerObjectByProgID", new object[] { progId });
        }

        public object CreateObjectByClsid(string clsid)
        {
            if (!this.EnsureServer())
            {
                return null;
            }
            // Same brace rule as CreateServerObjectByClsid; only the server member that is called
            // differs.
            if (!clsid.StartsWith("{"))
            {
                clsid = "{" + clsid + "}";
            }
            return this.comObject.Invoke("CreateObjectByCLSID", new object[] { clsid });
        }

        public object CreateObjectByProgId(string progId)
        {
            if (!this.EnsureServer())
            {
                return null;
            }
            return this.comObject.Invoke("CreateObjectByProgID", new object[] { progId });
        }

        private bool EnsureServer()
        {
            // A wrapper whose Object is null, for example after a failed Create, is discarded and
            // rebuilt. Each call after a failure therefore retries the full creation and
            // registration.
            if ((this.comObject == null) || (this.comObject.Object == null))
            {
                this.comObject = new COMObject();
                if (!this.comObject.Create("AREX.Application"))
                {
                    REXEnvironment environment = new REXEnvironment(ApplicationInfo.GetVersion());
                    string fileName = Path.Combine(environment.GetPath(REXEnvironment.PathType.bin), "AREX.exe");
                    // Runs AREX.exe from the REX bin folder with /regserver and blocks until it
                    // exits, then tries Create once more.
                    Process process = Process.Start(fileName, "/regserver");
                    process.WaitForExit();
                    if (!this.comObject.Create("AREX.Application"))
                    {
                        ErrorReporter.SetModule("Engine");
                        // After reporting, the method still returns false, and the caller falls
                        // back to its null, false or -1 result.
                        ErrorReporter.Report(ErrorReporter.ErrorCode.SOLRADEX, "Can't create AREX.Application COM server!");
                    }
                }
            }
            return (this.comObject.Object != null);
        }
    }
}
