/*
 * Creates COM server objects through one shared REXApplicationServer, built lazily on the first
 * call to either method and reused afterwards; the identifier is passed through unchanged.
 */
namespace REX.Shared.Common
{
    public class REXProxyCOMServer
    {
        static public REXApplicationServer appServer;

        static public object CreateObjectByCLSID(string ClassID)
        {
            if (appServer == null)
            {
                appServer = new REXApplicationServer();
            }

            return appServer.CreateServerObjectByCLSID(ClassID);
        }

        static public object CreateObjectByProgID(string ProgID)
        {
            if (appServer == null)
            {
                appServer = new REXApplicationServer();
            }

            return appServer.CreateServerObjectByProgID(ProgID);
        }
    }
}
