using System.Collections;

using Rcad.Common;
using REX.Common;
using REX.Drawing;

namespace FootingReinforcement
{
    /// <summary>
    /// The footing's export to the detailing host when the BIM host runs linked to it ("RCad" run
    /// context): connects the host's drawing and builds the footing's model there from the
    /// calculation's parameters.
    /// </summary>
    internal class RCadExporter
    {
        private readonly RexExtensions.ExtensionHost host;

        public RCadExporter(RexExtensions.ExtensionHost host)
        {
            this.host = host;
        }

        /// <summary>
        /// Takes the parameters (by the builders' key names) and builds the model; false when the
        /// detailing host cannot be connected.
        /// </summary>
        public bool GetData(SortedList parameters)
        {
            if (!RcadConnection.RcadDrawingConnector.ConnectRcadDrawing(host)) return false;
            RCADSystem system = new RCADSystem("RBCR", (RBCTCOMSERVERLib.RbctRcad)host.RCAD.RCad, (RBCTCOMSERVERLib.RbctAutoCAD)host.RCAD.AutoCAD);
            if (!parameters.ContainsKey("DRAWINGDATA"))
            {
                FootingReinforcementData data = host.GetReinforcementData();
                parameters.Add("DRAWINGDATA", RcadFootingHelper.CreateDrawingData(system, data.Identity.Name, data.Identity.Count,
                    data.Identity.AddElement, data.Identity.AddReinf, data.Geometry.AxisX, data.Geometry.AxisY));
            }
            RebarFootingDrawing.FootingSpreadDrawingGenerator builder =
                new RebarFootingDrawing.FootingSpreadDrawingGenerator(system, parameters, EUnit.M, EUnit.KG, new REXExtensionObject(host));
            RcadFootingHelper.Generate(builder, system, ((RCADDrawingData)parameters["DRAWINGDATA"]).UserPositioning);
            return true;
        }
    }
}
