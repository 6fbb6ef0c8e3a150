/*
 * Lets Revit XYZ points and IList<XYZ> point lists call the REXGeomUtility routines as instance
 * methods. The receiver becomes the routine's first argument, and the other arguments, including
 * out and ref ones, pass through unchanged. No checking or conversion happens here, so results and
 * edge cases are those of the static routine.
 */
using System.Collections.Generic;
using Autodesk.Revit.DB;
using REX.Common.Geometry;

namespace REX.Common.Revit.Geometry
{
    /// <summary>
    /// The REXGeomUtility routines in the call form the geometry classes use (point.Method(...)):
    /// each forwards to the static routine of the same name.
    /// </summary>
    public static class REXGeomUtilityExtensions
    {
        /// <summary>
        /// Extension calls on a null XYZ do not throw at the call site: the null reaches the
        /// routine as p1.
        /// </summary>
        public static double GetLength(this XYZ p1, XYZ p2) { return REXGeomUtility.GetLength(p1, p2); }
        public static bool CheckTheSamePoint(this XYZ pt1, XYZ pt2) { return REXGeomUtility.CheckTheSamePoint(pt1, pt2); }
        /// <summary>
        /// The receiver goes in as pEnd and the argument as pStart, so a.SubXYZ(b) passes a as the
        /// end point.
        /// </summary>
        public static XYZ SubXYZ(this XYZ pEnd, XYZ pStart) { return REXGeomUtility.SubXYZ(pEnd, pStart); }
        public static XYZ UnitVector(this XYZ vector) { return REXGeomUtility.UnitVector(vector); }
        /// <summary>
        /// C# picks between the two MultiplyVector overloads by the compile-time type of the second
        /// argument: a double selects the ratio form and an XYZ selects the two-vector form.
        /// </summary>
        public static XYZ MultiplyVector(this XYZ vector, double ratio) { return REXGeomUtility.MultiplyVector(vector, ratio); }
        public static XYZ MultiplyVector(this XYZ vector1, XYZ vector2) { return REXGeomUtility.MultiplyVector(vector1, vector2); }
        public static double MultiplyScalar(this XYZ vector1, XYZ vector2) { return REXGeomUtility.MultiplyScalar(vector1, vector2); }
        public static double[] XYZConvert(this XYZ point) { return REXGeomUtility.XYZConvert(point); }
        public static XYZ TransformSinglePt2Local(this XYZ point, TransformRvt transform) { return REXGeomUtility.TransformSinglePt2Local(point, transform); }
        public static XYZ TransformSinglePt2Global(this XYZ point, TransformRvt transform) { return REXGeomUtility.TransformSinglePt2Global(point, transform); }
        public static XYZ TransformVector2Local(this XYZ vector, TransformRvt transform) { return REXGeomUtility.TransformVector2Local(vector, transform); }
        /// <summary>
        /// The Flat variants take an angle Ang instead of a TransformRvt.
        /// </summary>
        public static XYZ TransofrmSinglePtFlat2Local(this XYZ point, double Ang) { return REXGeomUtility.TransofrmSinglePtFlat2Local(point, Ang); }
        public static XYZ TransofrmSinglePtFlat2Global(this XYZ point, double Ang) { return REXGeomUtility.TransofrmSinglePtFlat2Global(point, Ang); }
        public static bool PointOnLine(this XYZ pt1Line, XYZ pt2Line, XYZ Pt) { return REXGeomUtility.PointOnLine(pt1Line, pt2Line, Pt); }
        /// <summary>
        /// The two PointCorssLine2D overloads differ only in their flags: this one has a single
        /// CheckCommon and the next has one per line. PtCross is an out parameter, so the routine
        /// must assign it.
        /// </summary>
        public static bool PointCorssLine2D(this XYZ P11Line, XYZ P12Line, XYZ P21Line, XYZ P22Line, bool CheckCommon, out XYZ PtCross) { return REXGeomUtility.PointCorssLine2D(P11Line, P12Line, P21Line, P22Line, CheckCommon, out PtCross); }
        public static bool PointCorssLine2D(this XYZ P11Line, XYZ P12Line, XYZ P21Line, XYZ P22Line, bool CheckCommonLine1, bool CheckCommonLine2, out XYZ PtCross) { return REXGeomUtility.PointCorssLine2D(P11Line, P12Line, P21Line, P22Line, CheckCommonLine1, CheckCommonLine2, out PtCross); }

        /// <summary>
        /// These extend IList&lt;XYZ&gt;, so both List&lt;XYZ&gt; and XYZ[] can use them.
        /// </summary>
        public static XYZArray GetBoundaryBox(this IList<XYZ> section) { return REXGeomUtility.GetBoundaryBox(section); }
        public static XYZArray TransformManyPt2Local(this IList<XYZ> points, TransformRvt transform) { return REXGeomUtility.TransformManyPt2Local(points, transform); }
        public static XYZArray TransofrmManyPtFlat2Local(this IList<XYZ> points, double Ang) { return REXGeomUtility.TransofrmManyPtFlat2Local(points, Ang); }
        public static XYZArray TransofrmManyPtFlat2Global(this IList<XYZ> points, double Ang) { return REXGeomUtility.TransofrmManyPtFlat2Global(points, Ang); }
        public static double[] XYZArrayConvert(this IList<XYZ> points) { return REXGeomUtility.XYZArrayConvert(points); }
        public static List<REXxyz> REXxyzArrayConvert(this IList<XYZ> points) { return REXGeomUtility.REXxyzArrayConvert(points); }
        public static bool InsideObjectXY(this IList<XYZ> Object, XYZ InsrtPt) { return REXGeomUtility.InsideObjectXY(Object, InsrtPt); }
        public static bool OrientSection(this IList<XYZ> Object) { return REXGeomUtility.OrientSection(Object); }
        public static double GetAngleSection(this IList<XYZ> points) { return REXGeomUtility.GetAngleSection(points); }
        /// <summary>
        /// IndxOut and Side are passed by reference, so the routine's changes reach the caller's
        /// variables.
        /// </summary>
        public static double GetAngleSection(this IList<XYZ> points, ref int IndxOut, ref int Side) { return REXGeomUtility.GetAngleSection(points, ref IndxOut, ref Side); }
    }
}
