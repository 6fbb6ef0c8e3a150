namespace ExtensionGate
{
    /// <summary>
    /// The check the export to the detailing host makes before it draws: the extension must run
    /// connected to the detailing host, with its RC detailing server and its CAD application
    /// available under the types the export casts them to. It is not a licence check.
    /// </summary>
    internal static class DetailingHostGate
    {
        public static bool IsConnected(REX.Common.REXExtension extension)
        {
            return extension != null
                && extension.RCAD != null
                && extension.RCAD.RCad is RBCTCOMSERVERLib.RbctRcad
                && extension.RCAD.AutoCAD is RBCTCOMSERVERLib.RbctAutoCAD;
        }
    }
}
