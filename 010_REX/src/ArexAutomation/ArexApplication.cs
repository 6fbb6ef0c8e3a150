/*
 * Wraps a late-bound COM server created from the "AREX.Application" ProgID and forwards
 * connection, object registration, language and object-creation calls to it by member name. Every
 * public method first calls EnsureServer, which creates the server on first use or after a failed
 * attempt. When the server still cannot be obtained, the method returns null, false or -1, or
 * simply returns. The only shared state is the comObject wrapper, so once creation succeeds every
 * call reuses the same server instance.
 */
using System;
using Autodesk.REX.Common;
using Logging;

namespace ArexAutomation
{
    internal class ArexApplication
    {
        /// <summary>
        /// Null until the first public call, and replaced with a fresh wrapper whenever
        /// EnsureServer finds no live object inside it.
        /// </summary>
        private REX.Common.COMObject comObject;

        public ArexApplication()
        {
        }

        public object Connect(string sProject)
        {
            // Uses a timeout of 600000 ms, which is ten minutes, and an empty computer name.
            return this.ConnectWithTimeout(sProject, "", 600000L);
        }

        public object Connect(string sProject, string sComputerName)
        {
            return this.ConnectWithTimeout(sProject, sComputerName, 600000L);
        }

        public object ConnectWithTimeout(string sProject, string sComputerName, long lTimeOutMilliSec)
        {
            if (!EnsureServer())
                return null;

            // The timeout is passed as a long in milliseconds, and the server's return value is
            // handed back unchanged.
            return comObject.Invoke("Connect", new object[] { sProject, sComputerName, lTimeOutMilliSec });
        }

        public bool RegisterObject(string sName, object oObj)
        {
            if (!EnsureServer())
                return false;

            // The cast needs the server to return a boolean; any other result type throws
            // InvalidCastException.
            return (bool)comObject.Invoke("RegisterObject", new object[] { sName, oObj });
        }

        public void UnregisterObject(string sName)
        {
            if (!EnsureServer())
                return;

            comObject.Invoke("UnRegisterObject", new object[] { sName });
        }

        public object GetObject(string sName)
        {
            if (!EnsureServer())
                return null;

            return comObject.Invoke("GetObject", new object[] { sName });
        }

        public object WaitForObject(string sName, long lTimeOutMilliSec)
        {
            if (!EnsureServer())
                return null;

            return comObject.Invoke("WaitForObject", new object[] { sName, lTimeOutMilliSec });
        }
        public void BreakExecution()
        {
            if (!EnsureServer())
                return;

            // Sends the literal project name "break" through Connect, so the call uses the
            // ten-minute default timeout and an empty computer name.
            this.Connect("break");
        }

        public int GetLanguage()
        {
            if (!EnsureServer())
                return -1;

            return (int)comObject.Get("Language");
        }

        public void SetLanguage(int value)
        {
            if (!EnsureServer())
                return;

            comObject.Put("Language", value);
        }

        public void ReleaseApplication()
        {
            if (!EnsureServer())
                return;

            comObject.Invoke("ReleaseApplication");
        }

        public object CreateServerObjectByClsid(string CLSID)
        {
            if (!EnsureServer())
                return null;

            // Wraps a bare identifier in braces, so "ABC" becomes "{ABC}", and leaves a value that
            // already starts with "{" as it is. CLSID must not be null, because StartsWith is
            // called on it.
            if (!CLSID.StartsWith("{"))
                CLSID = "{" + CLSID + "}";
            return comObject.Invoke("CreateServerObjectByCLSID", new object[] { CLSID });
        }
        public object CreateServerObjectByProgId(string ProgID)
        {
            if (!EnsureServer())
                return null;

            return comObject.Invoke("CreateServerObjectByProgID", new object[] { ProgID });
        }
        public object CreateObjectByClsid(string CLSID)
        {
            if (!EnsureServer())
                return null;

            if (!CLSID.StartsWith("{"))
                CLSID = "{" + CLSID + "}";
            return comObject.Invoke("CreateObjectByCLSID", new object[] { CLSID });
        }

        public object CreateObjectByProgId(string sProgID)
        {
            if (!this.EnsureServer())
                return null;

            return comObject.Invoke("CreateObjectByProgID", new object[] { sProgID });
        }

        /// <summary>
        /// Creates the server lazily. If the first Create fails, it runs AREX.exe /regserver from
        /// the REX applications directory, blocks until that process exits and then tries once
        /// more. On a second failure it only logs an error under the "Engine" category. The result
        /// reports whether the wrapped object exists. Because this check runs on every call, a
        /// server that stays unavailable makes each later call repeat the registration step.
        /// </summary>
        private bool EnsureServer()
        {
            if (comObject == null || comObject.Object == null)
            {
                comObject = new REX.Common.COMObject();
                if (!comObject.Create("AREX.Application"))
                {
                    // Register the AREX server
                    REXEnvironment aREXENV1 = new REXEnvironment(RexConfiguration.RexConstants.GetServiceName());
                    string sPath = System.IO.Path.Combine(aREXENV1.GetPath(REXEnvironment.PathType.PathTypeApplications), "AREX.exe");
                    System.Diagnostics.Process proc = System.Diagnostics.Process.Start(sPath, "/regserver");
                    proc.WaitForExit();
                    
                    // Try to create the object again
                    if (!comObject.Create("AREX.Application"))
                    {
                        // Log the failure
                        Logger.SetCategory("Engine");
                        Logger.Write(Logger.LogSeverity.Error, "Can't create AREX.Application COM server!");
                    }
                }
            }

            return (comObject.Object != null ? true : false);
        }
    }
}
