/*
 * Converts Revit geometry, measured in feet, into REX geometry in meters. Points are scaled
 * coordinate by coordinate. Curves are rebuilt as synchronization curve objects, and their
 * endpoints and lengths go through the same scaling.
 */
namespace UnitConversion
{
    using System.Linq;
    using Autodesk.Revit.DB; 

    #region 1. UOM Conversion

    /// <summary>
    ///  conversion from feet to meter
    /// </summary>
    class CurveConverter
    {
        #region Instance Memebers

        /// <summary>
        /// Exact feet-to-meter factor; for example, 10 ft becomes 3.048 m.
        /// </summary>
        const double metersPerFoot = 0.3048;

        #endregion

        #region Constructor

        public CurveConverter() { }

        #endregion

        #region Public Methods

        public static double FeetToMeters(double e) { return e * metersPerFoot; }
        public static double ConvertLength(double e) { return FeetToMeters(e); }

        public static REX.Common.Geometry.REXxyz ToRexPoint(XYZ e)
        {
            REX.Common.Geometry.REXxyz m = new REX.Common.Geometry.REXxyz();
            m.x = e.X * metersPerFoot; m.y = e.Y * metersPerFoot; m.z = e.Z * metersPerFoot;
            return m;
        }

        public static REX.ModelSynch.Data.SynCurve ToSynCurve(Curve e)
        {
            // Only lines and arcs are handled; any other curve type falls through to a null
            // result, which callers must check.
            if (e is Line)
            {
                REX.ModelSynch.Data.SynLine m = new REX.ModelSynch.Data.SynLine();
                m.SetEndPoint(0, ToRexPoint(e.get_EndPoint(0))); m.SetEndPoint(1, ToRexPoint(e.get_EndPoint(1)));
                return m;
            }
            else if (e is Arc)
            {
                Arc s = e as Arc;
                REX.ModelSynch.Data.SynArc x = new REX.ModelSynch.Data.SynArc();
                x.SetEndPoint(0, ToRexPoint(e.get_EndPoint(0))); x.SetEndPoint(1, ToRexPoint(e.get_EndPoint(1)));
                // Radius is a length and is scaled, but the normal is a direction and is copied
                // unscaled.
                x.Radius = FeetToMeters(s.Radius); x.Normal = new REX.Common.Geometry.REXxyz(s.Normal.X, s.Normal.Y, s.Normal.Z);
                // The arc apex comes from a helper and is scaled like the endpoints, giving a
                // third point on the arc.
                x.MidPoint = ToRexPoint(App.Conversion.RevitModelConverter.GetArcApex(s));
                return x;
            }
            return null;
        }

        #endregion
    }

    #endregion
}
