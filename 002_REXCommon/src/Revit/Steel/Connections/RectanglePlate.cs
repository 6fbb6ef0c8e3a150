/*
 * Describes a rectangular plate by a local frame, a corner origin, two edge lengths and a
 * thickness, and turns it into an extrusion on demand.
 */
using REX.Common.Geometry;

namespace REX.Common.Revit.Steel.Connections
{
    public class RectanglePlate : IConnectElement
    {
        public REXxyz X;
        public REXxyz Y;
        public REXxyz Z;

        public REXxyz Origin;

        public double XDim;
        public double YDim;

        public double t;

        public string Material = "";

        public RectanglePlate(
            REXxyz x,
            REXxyz y,
            REXxyz z,

            REXxyz origin,

            double xDim,
            double yDim,
            double thick
            )
        {
            X = x;
            Y = y;
            Z = z;


            Origin = origin;

            XDim = xDim;
            YDim = yDim;

            t = thick;
        }

        #region IConnectElement Members

        /// <summary>
        /// Get Solid
        /// </summary>
        /// <returns>
        /// Solid of the plate
        /// </returns>
        public REXSolid GetSolid()
        {
            REXExtrusion ret = new REXExtrusion(t);
            ret.Material = Material;
            // The contour starts at local (0, 0) at Origin and walks XDim along X, YDim along Y,
            // then back, so XDim 200 and YDim 100 give corners (0,0), (200,0), (200,100), (0,100);
            // the result is extruded by t.
            ret.StartContour(Origin, new REXxyz(0, 0, 0), X, Y, Z);

            ret.LineToX(XDim);
            ret.LineToY(YDim);
            ret.LineToX(-XDim);
            ret.LineToY(-YDim);

            return ret;
        }

        #endregion
    }
}
