/*
 * Reads RCAD drawing data from the extension's application context, then connects the extension's
 * RCAD link with it.
 */
using REX.Common;

namespace RcadConnection
{
    static class RcadDrawingConnector
    {
        public static bool ConnectRcadDrawing(REXExtension a)
        {
            REX.Drawing.RCADDrawingData RD = new REX.Drawing.RCADDrawingData();
            Autodesk.REX.Common.REXContext REXPool = a.ThisApplication.Context2;

            RD.Read(ref REXPool);

            // Passes on Connect's result; type, template and version come from RD after Read.
            return a.RCAD.Connect(RD.SOLRADEXType, RD.SOLRADEXTemplate, RD.SOLRADEXVersion);
        }
    }
}
