/*
 * Builds the path of a unit-specific .rxd data file under the reinforcing application's user data
 * folder, creating the DATA and REX folders when they are absent. For example, the file name
 * "bars" with imperial units gives <user data>DATA\REX\bars_imp.rxd.
 */
using RBCTCOMSERVERLib;
using System.IO;

namespace RbctPaths
{
    internal static class RbctDataPaths
    {
        public static string BuildDataFilePath(REX.Common.REXExtension rexExt, Rcad.Common.RCADSystem rcadSys, string sFileName)
        {
            IRbctAppSet appSet = (IRbctAppSet)((IRbctRcad)rcadSys.ObjRcad).GetAppSet(ERbctAppplication.ERbctAppplicationReinforcing);
            // The user data path is joined to "DATA" with no separator, so it must already end
            // with one.
            string sBaseRexdbDir = appSet.GetPathDataUser(0) + "DATA";
            if (!Directory.Exists(sBaseRexdbDir))
                Directory.CreateDirectory(sBaseRexdbDir);

            // Add REX folder
            sBaseRexdbDir += "\\REX";
            if (!Directory.Exists(sBaseRexdbDir))
                Directory.CreateDirectory(sBaseRexdbDir);

            // Add imp/met extension
            sBaseRexdbDir = sBaseRexdbDir + "\\" + sFileName + (rcadSys.Pref.Unit.Imperial ? "_imp" : "_met");
            
            // Add extension
            sBaseRexdbDir += ".rxd";
            return sBaseRexdbDir;
        }
    }
}
