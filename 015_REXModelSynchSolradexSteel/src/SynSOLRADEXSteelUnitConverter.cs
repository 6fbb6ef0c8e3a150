/*
 * Scales lengths and points between the REX side and the SOLRADEX API side and converts angles
 * between radians and degrees. The factor is 1000 when IsMetric is set and 0.0254 otherwise.
 * SynSOLRADEXSteelUtils sets IsMetric only when the drawing's MEASUREMENT variable is 1.
 */
using System;

using RBCTCOMSERVERLib;
using Autodesk.REX.Common;

namespace REX.ModelSynch.SolradexSteel
{
    public class SynSOLRADEXSteelUnitConverter
    {
        public bool IsMetric;

        public SynSOLRADEXSteelUnitConverter(bool isMetric)
        {
            IsMetric = isMetric;
        }

        /// <summary>
        /// Example: with IsMetric true, 2500 becomes 2.5; with it false, 100 becomes 2.54.
        /// ConvertToApi applies the inverse, so a round trip returns the input up to floating-point
        /// rounding.
        /// </summary>
        public double ConvertFromApi(double value)
        {
            if (IsMetric) return value = value / 1000.0;
            return value = value * 0.0254;
        }
        public double ConvertToApi(double value)
        {
            if (IsMetric) return value = value * 1000.0;
            return value = value / 0.0254;
        }
        public SOLRADEX.GardeTro.RBCSGeometry.Point3d ConvertToApi(REX.Common.Geometry.REXxyz pnt)
        {
            SOLRADEX.GardeTro.RBCSGeometry.Point3d res = new SOLRADEX.GardeTro.RBCSGeometry.Point3d();

            if (IsMetric)
            {
                res.X = pnt.x * 1000.0;
                res.Y = pnt.y * 1000.0;
                res.Z = pnt.z * 1000.0;
                return res;
            }
            res.X = pnt.x / 0.0254;
            res.Y = pnt.y / 0.0254;
            res.Z = pnt.z / 0.0254;
            return res;
        }
        /// <summary>
        /// Unlike points, vector components are copied without any scaling, so a vector keeps the
        /// same numbers on both sides whatever IsMetric is.
        /// </summary>
        public SOLRADEX.GardeTro.RBCSGeometry.Vector3d ConvertToApi1to1(REX.Common.Geometry.REXxyz vec)
        {
            SOLRADEX.GardeTro.RBCSGeometry.Vector3d res = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d();
            res.X = vec.x;
            res.Y = vec.y;
            res.Z = vec.z; 
            return res;
        }
        public REX.Common.Geometry.REXxyz ConvertFromApi(SOLRADEX.GardeTro.RBCSGeometry.Point3d pnt)
        {
            REX.Common.Geometry.REXxyz res = new REX.Common.Geometry.REXxyz();
            if (IsMetric)
            {
                res.x = pnt.X / 1000.0;
                res.y = pnt.Y / 1000.0;
                res.z = pnt.Z / 1000.0;
                return res;
            }
            res.x = pnt.X * 0.0254;
            res.y = pnt.Y * 0.0254;
            res.z = pnt.Z * 0.0254;
            return res;
        }
        /// <summary>
        /// Uses the same scaling as the point overload of ConvertFromApi, but keeps the result as a
        /// SOLRADEX Point3d.
        /// </summary>
        public SOLRADEX.GardeTro.RBCSGeometry.Point3d ConvertFromApiSOLRADEX(SOLRADEX.GardeTro.RBCSGeometry.Point3d pnt)
        {
            SOLRADEX.GardeTro.RBCSGeometry.Point3d res = new SOLRADEX.GardeTro.RBCSGeometry.Point3d();
            if (IsMetric)
            {
                res.X = pnt.X / 1000.0;
                res.Y = pnt.Y / 1000.0;
                res.Z = pnt.Z / 1000.0;
                return res;
            }
            res.X = pnt.X * 0.0254;
            res.Y = pnt.Y * 0.0254;
            res.Z = pnt.Z * 0.0254;
            return res;
        }
        /// <summary>
        /// Example: rad2deg(Math.PI) gives 180, and deg2rad(360.0) gives 2π, the full turn that the
        /// CalcAlfa helpers subtract from.
        /// </summary>
        public double rad2deg(double r)
        {
            return 360.0 * r / (2.0 * Math.PI);
        }
        public double deg2rad(double d)
        {
            return (2.0 * Math.PI) * d / 360.0;
        }
    }
}
