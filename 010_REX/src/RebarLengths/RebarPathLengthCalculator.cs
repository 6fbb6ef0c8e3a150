/*
 * Computes developed bar lengths from flat coordinate arrays and drives rebar creation in the base
 * generator once for each entry of an element selector. The Add methods take a path in an entry's
 * local coordinates and transform it through each entry's rvtTransform. They pass it to the base
 * method of the same kind, then store the ids the base returns as one group in pathRebarGroups or
 * simpleRebarGroups and return that group's list index. The CheckPathGroup and
 * CheckSimplePathGroup methods later walk a group by that index, entry by entry, while the other
 * Check methods create bars directly; each success goes through RaiseRebarCreated. ElementSource
 * must be assigned before any per-entry or length method runs, and ClearCaches drops every stored
 * group.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using REX.API;
using REX.Common;
namespace RebarLengths
{
    internal partial class RebarPathLengthCalculator:RebarGenerator.RebarContentGenerator
    {
        /// <summary>
        /// Per-axis tolerance used by ArePointsCoincident. Two points coincide only when each of
        /// their X, Y and Z differences is strictly below it: differences of 0.000005 on every axis
        /// match, while 0.00002 on a single axis does not.
        /// </summary>
        private const double Tolerance = 0.00001;
        /// <summary>
        /// Backing delegate for the RebarCreated event. It stays null until a handler is added, and
        /// RaiseRebarCreated checks for null before invoking it.
        /// </summary>
        private RebarPathLengthCalculator.RebarCreatedHandler rebarCreated = null;
        /// <summary>
        /// When true, every per-entry Check method calls progress.Step once per entry, before that
        /// entry's bars are created or updated. The flag is the only thing ShowProgress sets.
        /// </summary>
        bool showProgress;
        /// <summary>
        /// Progress object read from the extension in the constructor. It is stepped only while
        /// showProgress is true.
        /// </summary>
        Autodesk.REX.Common.IREXProgress progress;
        /// <summary>
        /// Holds groups created by AddArrayPaths, AddArrayPathsWithTail, AddSinglePath and the
        /// AddStandardRebar and AddXyzPaths overrides. Each array holds one base id per selector
        /// entry, in entry order. The list index is the group index that CheckPathGroup and its
        /// variants accept.
        /// </summary>
        List<int[]> pathRebarGroups;
        /// <summary>
        /// Holds groups in the same layout, created by the AddSimple and AddContinuousRebar
        /// overrides. Only the CheckSimplePathGroup methods read it, so an index returned for one
        /// list must not be passed to a Check method that reads the other list.
        /// </summary>
        List<int[]> simpleRebarGroups;
        /// <summary>
        /// Bar whose length GetRebarLength measures. The constructor sets it to null.
        /// </summary>
        Autodesk.Revit.DB.Structure.Rebar currentRebar = null;
        /// <summary>
        /// Selector whose entries supply each element's transform, host instance, curve type and
        /// lengths. Every per-entry method and both length calculators dereference it, so it has to
        /// be set through ElementSource first.
        /// </summary>
        ConcreteElements.ElementSelector elementSource = null;
        /// <summary>
        /// Starts with progress stepping off, both group lists empty, no element source and no
        /// current bar. The extension is handed to the base, and only the progress object is read
        /// from it here.
        /// </summary>
        public RebarPathLengthCalculator(REX.Common.REXExtension Extension):base(Extension)
        {
            currentRebar = null;
            showProgress = false;
            pathRebarGroups = new List<int[]>();
            simpleRebarGroups = new List<int[]>();
            elementSource = null;
            progress = Extension.System.SystemBase.Tools.Prograss;
        }
        /// <summary>
        /// Subscribers are stored in rebarCreated. After each successful per-entry creation or
        /// update, they receive the last bar in the base Rebars collection, or a previously created
        /// bar if that call appended none.
        /// </summary>
        public event RebarPathLengthCalculator.RebarCreatedHandler RebarCreated
		{
			add
			{
                rebarCreated += value;
			}
			remove
			{
                rebarCreated -= value;
			}
		}
        /// <summary>
        /// The setter only stores the flag. The Check methods read it once per entry to decide
        /// whether to step progress.
        /// </summary>
        public bool ShowProgress
        {
            get
            {
                return showProgress;
            }
            set
            {
                showProgress = value;
            }
        }
        /// <summary>
        /// Assign this before any Add, Check or length call. Keep it unchanged between an Add call
        /// and the Check call that reads the same group, because group arrays are sized to the
        /// entry count at Add time and are indexed with the entry count at Check time.
        /// </summary>
        public ConcreteElements.ElementSelector ElementSource
        {
            get
            {
                return elementSource;
            }
            set
            {
                elementSource = value;
            }
        }

        /// <summary>
        /// Declared with new, so it hides the base method instead of overriding it: only callers
        /// holding this type get mRVTFamilyConverter through this body, while a call through a
        /// base-typed reference runs the base version.
        /// </summary>
        public new REX.ContentGenerator.Converters.RVTFamilyConverter GetFamilyConverter()
        {
            return mRVTFamilyConverter;
        }
        /// <summary>
        /// Empties both group lists before the base caches are cleared, so every group index
        /// returned earlier no longer refers to a stored group. The null checks only guard the
        /// lists themselves.
        /// </summary>
        public override void ClearCaches()
        {
            if (pathRebarGroups != null)
            {
                pathRebarGroups.Clear();
            }
            if (simpleRebarGroups != null)
            {
                simpleRebarGroups.Clear();
            }
            base.ClearCaches();
        }
        /// <summary>
        /// Hands whatever bar currentRebar holds at the time of the call to MeasureRebarLength.
        /// </summary>
        public double GetRebarLength()
        {
            return MeasureRebarLength(currentRebar);
        }
        /// <summary>
        /// Returns the developed length of a bar from a flat x,y,z coordinate array. It sums the
        /// straight segments and, at every interior corner, subtracts tangent cut-backs and the bar
        /// diameter and adds a bend arc. That sum is replaced by an arc length when the first
        /// selector entry is an arc. When the selector has a first entry, both hook lengths are
        /// then added.
        /// </summary>
        public double CalculateStandardBarLength(double[] points, Autodesk.Revit.DB.Structure.RebarBarType barType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd)
        {
            double total = 0.0;
            // Scratch triples shared by both loops. Each loop overwrites them before use, so no
            // value carries from one iteration to the next.
            double[] start = new double[3];
            double[] end = new double[3];
            double[] corner = new double[3];
            // Both diameters come from the Revit bar type. The corner loop uses their sum for the
            // cut-back radius and the bend diameter alone for the arc added back.
            double barDiameter = GetBarDiameter(barType);
            double bendDiameter = GetBendDiameter(barType);
            int i;
            // Steps three doubles at a time: the two increments inside plus the loop's own
            // increment move i to the next point's X. With 9 doubles (three points), i runs 0 then
            // 3, giving segments p0-p1 and p1-p2; at i = 6 the test 6 < 6 ends the loop. Fewer
            // than two points add nothing.
            for (i = 0; i < points.Length - 3; i++)
            {
                start[0] = points[i];
                i++;
                start[1] = points[i];
                i++;
                start[2] = points[i];
                // The end point is the next triple, read relative to the start's Z index, which i
                // now holds.
                end[0] = points[i + 1];
                end[1] = points[i + 2];
                end[2] = points[i + 3];
                total += REX.Common.Geometry.REXGeomUtilityBase.GetLength(start, end);
            }
            int k;
            // Visits each interior corner. Five increments read start and corner, the end is read
            // ahead, and the k -= 3 below plus the loop increment leave k one point further along.
            // With three points (9 doubles), only k = 0 runs, with corner p1; fewer than three
            // points skip the corner corrections.
            for (k = 0; k < points.Length - 6; k++)
            {
                start[0] = points[k];
                k++;
                start[1] = points[k];
                k++;
                start[2] = points[k];
                k++;
                corner[0] = points[k];
                k++;
                corner[1] = points[k];
                k++;
                corner[2] = points[k];
                end[0] = points[k + 1];
                end[1] = points[k + 2];
                end[2] = points[k + 3];
                // Unit legs pointing from the corner back to the previous point and on to the
                // next. Their normalized sum is the corner's bisector.
                double[] toStart = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(start, corner));
                double[] toEnd = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(end, corner));
                double[] bisector = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(toStart, toEnd));
                k -= 3;
                double length = REX.Common.Geometry.REXGeomUtilityBase.GetLength(bisector);
                double length2 = REX.Common.Geometry.REXGeomUtilityBase.GetLength(toStart);
                // Both lengths are of unit vectors, so the division is by about one and angle is
                // half the angle between the legs. For a right-angle corner the legs are 90
                // degrees apart and angle is pi/4.
                double angle = Math.Acos(REX.Common.Geometry.REXGeomUtilityBase.MultiplyScalar(bisector, toStart) / (length * length2));
                // Cut-back radius is half of bend plus bar diameter, and cut is the tangent
                // distance from the corner to where an arc of that radius meets each leg: radius /
                // tan(half-angle). For a right angle with bendDiameter 4 and barDiameter 1, the
                // radius is 2.5, tan(pi/4) = 1, and cut is 2.5.
                double bendRadius = (bendDiameter + barDiameter) / 2.0;
                double cut = bendRadius / Math.Tan(angle);
                // Removes the cut from both legs. The vectors are unit length, so each subtraction
                // equals |cut|. In the right-angle example these two lines remove 5, and the
                // barDiameter line after them removes 1 more.
                total -= REX.Common.Geometry.REXGeomUtilityBase.GetLength(REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(toStart, cut));
                total -= REX.Common.Geometry.REXGeomUtilityBase.GetLength(REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(toEnd, cut));
                total -= barDiameter;
                // The arc added back uses radius bendDiameter/2 and angle 2*(pi/2 - half-angle),
                // which reduces to that radius times (pi minus the angle between the legs). For
                // the right angle with bendDiameter 4, that is 2 * pi/2, about 3.14, so the corner
                // changes the total by about 3.14 - 6 = -2.86.
                bendRadius = bendDiameter / 2.0;
                angle = Math.PI / 2.0 - angle;
                total += 2.0 * Math.PI * bendRadius * (2.0 * angle) / (2.0 * Math.PI);
            }
            // Only the first selector entry decides the arc case and whether hooks are counted.
            // With no first entry, the polyline total is returned as computed.
            REX.Common.Revit.Geometry.REXElement firstElement = elementSource.GetFirstEntryElement();
            if (firstElement != null)
            {
                if (firstElement.typeCurveObj == REX.Common.Revit.Geometry.REXCurveType.ctArc)
                {
                    REX.Common.Revit.Geometry.REXElementArc rEXElementArc = firstElement as REX.Common.Revit.Geometry.REXElementArc;
                    // First and last points are built from the untransformed array. Their local X
                    // values become chord lengths, and the last one is measured back from the
                    // selector's first length.
                    Autodesk.Revit.DB.XYZ xYZ = new Autodesk.Revit.DB.XYZ(points[0], points[1], points[2]);
                    Autodesk.Revit.DB.XYZ xYZ2 = new Autodesk.Revit.DB.XYZ(points[points.Length - 3], points[points.Length - 2], points[points.Length - 1]);
                    double x = xYZ.X;
                    double x2 = xYZ2.X - elementSource.GetFirstLength();
                    Autodesk.Revit.DB.XYZ rvtCenterPoint = rEXElementArc.rvtCenterPoint;
                    // The center is brought to global coordinates and given the first point's
                    // global Z. The radius is therefore the distance from the bar's start to the
                    // center with no Z difference between them.
                    xYZ = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(xYZ, firstElement.rvtTransform);
                    rvtCenterPoint = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rvtCenterPoint, firstElement.rvtTransform);
                    rvtCenterPoint = new Autodesk.Revit.DB.XYZ(rvtCenterPoint.X, rvtCenterPoint.Y, xYZ.Z);
                    double arcRadius = REX.Common.Revit.Geometry.REXGeomUtility.GetLength(xYZ, rvtCenterPoint);
                    // The element's start and end angles, swapped when sideOrient is set, are each
                    // shifted by the central angle of their chord. A negative chord, such as an
                    // end X smaller than the first length, moves that angle backward.
                    double startAngle = GetArcStartAngle(firstElement);
                    double endAngle = GetArcEndAngle(firstElement);
                    startAngle += ChordAngle(x, arcRadius);
                    endAngle += ChordAngle(x2, arcRadius);
                    double sweep = 0.0;
                    // Wraps across zero. With start 5.5 and end 0.5 radians, the sweep is 0.5 +
                    // (2*pi - 5.5), about 1.28, instead of the negative -5.0 a plain difference
                    // would give.
                    if (startAngle > endAngle)
                    {
                        sweep = endAngle + (2.0 * Math.PI - startAngle);
                    }
                    else
                    {
                        sweep = endAngle - startAngle;
                    }
                    // An assignment, not an addition: for arc elements the segment and corner sum
                    // is discarded, and the straight length is the swept angle times arcRadius.
                    total = sweep * arcRadius;
                }
                // Hook lengths are added for arc and straight first entries alike.
                // CalculateHookLength returns 0 for a null hook, so an unhooked end adds nothing.
                total += CalculateHookLength(hookStart, bendDiameter, barDiameter);
                total += CalculateHookLength(hookEnd, bendDiameter, barDiameter);
            }
            return total;
        }
        /// <summary>
        /// Same calculation as CalculateStandardBarLength, but the diameters come from the bar set
        /// and bend model. The useStirrupDiameter flag picks the stirrup bend diameter instead of
        /// the normal one. Hooks use GetSegmentLength. ElementSource must be set.
        /// </summary>
        public double CalculateCustomBarLength(double[] points, RebarModel.BarSet barSet, GroupedUnitModel.RebarBend bend, PlainUnitModel.RebarHook hookStart, PlainUnitModel.RebarHook hookEnd, bool useStirrupDiameter)
        {
            double total = 0.0;
            double[] start = new double[3];
            double[] end = new double[3];
            double[] corner = new double[3];
            // Bar diameter comes from the bar set. The bend diameter chosen below feeds the
            // cut-back radius, the corner arcs and both hook calls.
            double barDiameter = barSet.Diameter();
            double bendDiameter = 0.0;
            if (useStirrupDiameter)
            {
                bendDiameter = bend.GetStirrupDiameter();
            }
            else
            {
                bendDiameter = bend.GetBendDiameter();
            }
            int i;
            // Same three-double stride as the standard method: one straight segment for each
            // consecutive pair of points, and nothing for fewer than two points.
            for (i = 0; i < points.Length - 3; i++)
            {
                start[0] = points[i];
                i++;
                start[1] = points[i];
                i++;
                start[2] = points[i];
                end[0] = points[i + 1];
                end[1] = points[i + 2];
                end[2] = points[i + 3];
                total += REX.Common.Geometry.REXGeomUtilityBase.GetLength(start, end);
            }
            int k;
            // One corner for each interior point. The k -= 3 step below moves the window forward
            // by exactly one point per pass, so a path of n points gets n - 2 corners.
            for (k = 0; k < points.Length - 6; k++)
            {
                start[0] = points[k];
                k++;
                start[1] = points[k];
                k++;
                start[2] = points[k];
                k++;
                corner[0] = points[k];
                k++;
                corner[1] = points[k];
                k++;
                corner[2] = points[k];
                end[0] = points[k + 1];
                end[1] = points[k + 2];
                end[2] = points[k + 3];
                double[] toStart = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(start, corner));
                double[] toEnd = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(end, corner));
                double[] bisector = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(toStart, toEnd));
                k -= 3;
                double length = REX.Common.Geometry.REXGeomUtilityBase.GetLength(bisector);
                double length2 = REX.Common.Geometry.REXGeomUtilityBase.GetLength(toStart);
                double angle = Math.Acos(REX.Common.Geometry.REXGeomUtilityBase.MultiplyScalar(bisector, toStart) / (length * length2));
                // With the stirrup flag set, the stirrup diameter drives this cut radius, the arc
                // radius two lines down and the hook lengths. Switching the flag therefore changes
                // every bend term at once.
                double bendRadius = (bendDiameter + barDiameter) / 2.0;
                double cut = bendRadius / Math.Tan(angle);
                total -= REX.Common.Geometry.REXGeomUtilityBase.GetLength(REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(toStart, cut));
                total -= REX.Common.Geometry.REXGeomUtilityBase.GetLength(REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(toEnd, cut));
                total -= barDiameter;
                bendRadius = bendDiameter / 2.0;
                angle = Math.PI / 2.0 - angle;
                total += 2.0 * Math.PI * bendRadius * (2.0 * angle) / (2.0 * Math.PI);
            }
            REX.Common.Revit.Geometry.REXElement firstElement = elementSource.GetFirstEntryElement();
            if (firstElement != null)
            {
                if (firstElement.typeCurveObj == REX.Common.Revit.Geometry.REXCurveType.ctArc)
                {
                    REX.Common.Revit.Geometry.REXElementArc rEXElementArc = firstElement as REX.Common.Revit.Geometry.REXElementArc;
                    Autodesk.Revit.DB.XYZ xYZ = new Autodesk.Revit.DB.XYZ(points[0], points[1], points[2]);
                    Autodesk.Revit.DB.XYZ xYZ2 = new Autodesk.Revit.DB.XYZ(points[points.Length - 3], points[points.Length - 2], points[points.Length - 1]);
                    double x = xYZ.X;
                    // The end chord is the last local X minus the selector's first length, and the
                    // start chord is the first local X, exactly as in the standard calculation.
                    double x2 = xYZ2.X - elementSource.GetFirstLength();
                    Autodesk.Revit.DB.XYZ rvtCenterPoint = rEXElementArc.rvtCenterPoint;
                    xYZ = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(xYZ, firstElement.rvtTransform);
                    rvtCenterPoint = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rvtCenterPoint, firstElement.rvtTransform);
                    rvtCenterPoint = new Autodesk.Revit.DB.XYZ(rvtCenterPoint.X, rvtCenterPoint.Y, xYZ.Z);
                    double arcRadius = REX.Common.Revit.Geometry.REXGeomUtility.GetLength(xYZ, rvtCenterPoint);
                    double startAngle = GetArcStartAngle(firstElement);
                    double endAngle = GetArcEndAngle(firstElement);
                    startAngle += ChordAngle(x, arcRadius);
                    endAngle += ChordAngle(x2, arcRadius);
                    double sweep = 0.0;
                    if (startAngle > endAngle)
                    {
                        sweep = endAngle + (2.0 * Math.PI - startAngle);
                    }
                    else
                    {
                        sweep = endAngle - startAngle;
                    }
                    // Replaces the accumulated total for arc elements, so only the arc length and
                    // the hook parts remain.
                    total = sweep * arcRadius;
                }
                // Hook parts come from GetSegmentLength with the same bend and bar diameters. They
                // are skipped entirely when the selector has no first entry.
                total += GetSegmentLength(hookStart, bendDiameter, barDiameter);
                total += GetSegmentLength(hookEnd, bendDiameter, barDiameter);
            }
            return total;
        }
        /// <summary>
        /// Creates one path bar set per selector entry from a flat local coordinate array and
        /// registers the returned ids as a new path group, returning its index in pathRebarGroups.
        /// Input with a zero fitted radius goes to base.AddXyzPaths as points. Input with a nonzero
        /// radius goes to base.AddArcXyzPaths as a center, start and end angles and a radius.
        /// </summary>
        public override int AddArrayPaths(double[] points, double[] normalVector, Autodesk.Revit.DB.Structure.RebarBarType rebarBarType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape)
        {
            // One slot per entry. A later Check call indexes this array with the entry count
            // current at that time.
            int[] array = new int[elementSource.GetEntryCount()];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                // Conversion happens inside the loop, so each entry transforms its own fresh copy
                // of the local points.
                Autodesk.Revit.DB.XYZArray xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(points);
                // Only the first vector of normalVector is used. It is moved to global orientation
                // with this entry's transform.
                Autodesk.Revit.DB.XYZArray xYZArray2 = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(normalVector);
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZ normal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(xYZArray2[0], rvtTransform);
                // The circularity test runs on the local points, before any transform.
                if (!IsCircular(xYZArray))
                {
                    // Calls the base implementation directly. This class's own AddXyzPaths
                    // override would start another loop over every entry.
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    array[i] = base.AddXyzPaths(xYZArray, normal, rebarBarType, hookStart, hookEnd, barNorm, barShape);
                }
                else
                {
                    // The radius is measured on the local points, and the center is the midpoint
                    // of the two bounding box corners. Both the points and the center then move to
                    // global coordinates.
                    double radius = REX.Common.Revit.Geometry.REXGeomUtility.GetRadius(xYZArray);
                    Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(xYZArray);
                    Autodesk.Revit.DB.XYZ rvtCenter = new Autodesk.Revit.DB.XYZ(boundaryBox[0].X + (boundaryBox[1].X - boundaryBox[0].X) / 2.0, boundaryBox[0].Y + (boundaryBox[1].Y - boundaryBox[0].Y) / 2.0, boundaryBox[0].Z + (boundaryBox[1].Z - boundaryBox[0].Z) / 2.0);
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    rvtCenter = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rvtCenter, rvtTransform);
                    // Start and end angles are the directions from the global center to the first
                    // and last transformed points.
                    double rotStart = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[0]);
                    double rotEnd = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[xYZArray.Size - 1]);
                    array[i] = base.AddArcXyzPaths(rvtCenter, rotStart, rotEnd, radius, normal, rebarBarType, hookStart, hookEnd, barNorm, barShape);
                }
            }
            // The returned value is the new group's position; for example, it is 0 for the first
            // group after ClearCaches.
            pathRebarGroups.Add(array);
            return pathRebarGroups.Count - 1;
        }
        /// <summary>
        /// Works like AddArrayPaths, with an extra localVector whose first vector is transformed
        /// like the normal and passed to the base WithTail methods, for both the straight and the
        /// arc branch. The ids go into pathRebarGroups.
        /// </summary>
        public override int AddArrayPathsWithTail(double[] points, double[] normalVector, Autodesk.Revit.DB.Structure.RebarBarType rebarBarType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, double[] localVector)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int j = 0; j < elementSource.GetEntryCount(); j++)
            {
                Autodesk.Revit.DB.XYZArray xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(points);
                Autodesk.Revit.DB.XYZArray xYZArray2 = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(normalVector);
                Autodesk.Revit.DB.XYZArray xYZArray3 = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(localVector);
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(j);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZ xYZ = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(xYZArray2[0], rvtTransform);
                // The tail direction gets the same per-entry transform as the normal, so both stay
                // consistent with the transformed points.
                Autodesk.Revit.DB.XYZ xYZ2 = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(xYZArray3[0], rvtTransform);
                if (!IsCircular(xYZArray))
                {
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    array[j] = base.AddXyzPathsWithTail(xYZArray, xYZ, rebarBarType, hookStart, hookEnd, barNorm, barShape, xYZ2);
                }
                else
                {
                    double radius = REX.Common.Revit.Geometry.REXGeomUtility.GetRadius(xYZArray);
                    Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(xYZArray);
                    Autodesk.Revit.DB.XYZ rvtCenter = new Autodesk.Revit.DB.XYZ(boundaryBox[0].X + (boundaryBox[1].X - boundaryBox[0].X) / 2.0, boundaryBox[0].Y + (boundaryBox[1].Y - boundaryBox[0].Y) / 2.0, boundaryBox[0].Z + (boundaryBox[1].Z - boundaryBox[0].Z) / 2.0);
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    rvtCenter = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rvtCenter, rvtTransform);
                    double rotStart = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[0]);
                    double rotEnd = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[xYZArray.Size - 1]);
                    array[j] = base.AddArcXyzPathsWithTail(rvtCenter, rotStart, rotEnd, radius, xYZ, rebarBarType, hookStart, hookEnd, barNorm, barShape, xYZ2);
                }
            }
            pathRebarGroups.Add(array);
            return pathRebarGroups.Count - 1;
        }
        /// <summary>
        /// Registers one base WithTail path as a one-element path group, with no transform, so the
        /// points and vectors are used exactly as given. It returns the constant 1, not the group's
        /// position. A Check call on this group reads slot 0 only, which matches a selector with a
        /// single entry.
        /// </summary>
        public int AddSinglePath(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, Autodesk.Revit.DB.Structure.RebarBarType rebarBarType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, Autodesk.Revit.DB.XYZ localVector)
        {
            int[] array = new int[1];
            array[0] = base.AddXyzPathsWithTail(points, normalVector, rebarBarType, hookStart, hookEnd, barNorm, barShape, localVector);
            pathRebarGroups.Add(array);
            return 1;
        }
        /// <summary>
        /// Flat-array form of the bar-set AddStandardRebar. Per entry, a zero fitted radius sends
        /// global points to the base point overload, and a nonzero radius sends center, angles and
        /// radius to the base arc overload; bend and addLapInfo pass through unchanged. The ids
        /// form a new path group.
        /// </summary>
        public override int AddStandardRebar(double[] points, double[] normalVector, RebarModel.BarSet rebar, PlainUnitModel.RebarHook hookStart, PlainUnitModel.RebarHook hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, GroupedUnitModel.RebarBend bend, string addLapInfo)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                Autodesk.Revit.DB.XYZArray xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(points);
                Autodesk.Revit.DB.XYZArray xYZArray2 = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(normalVector);
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZ normal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(xYZArray2[0], rvtTransform);
                if (!IsCircular(xYZArray))
                {
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    // The base overload is chosen by argument types: points and normal here,
                    // center, angles and radius in the branch below.
                    array[i] = base.AddStandardRebar(xYZArray, normal, rebar, hookStart, hookEnd, barNorm, barShape, bend, addLapInfo);
                }
                else
                {
                    double radius = REX.Common.Revit.Geometry.REXGeomUtility.GetRadius(xYZArray);
                    Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(xYZArray);
                    Autodesk.Revit.DB.XYZ rvtCenter = new Autodesk.Revit.DB.XYZ(boundaryBox[0].X + (boundaryBox[1].X - boundaryBox[0].X) / 2.0, boundaryBox[0].Y + (boundaryBox[1].Y - boundaryBox[0].Y) / 2.0, boundaryBox[0].Z + (boundaryBox[1].Z - boundaryBox[0].Z) / 2.0);
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    rvtCenter = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rvtCenter, rvtTransform);
                    double rotStart = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[0]);
                    double rotEnd = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[xYZArray.Size - 1]);
                    array[i] = base.AddStandardRebar(rvtCenter, rotStart, rotEnd, radius, normal, rebar, hookStart, hookEnd, barNorm, barShape, bend, addLapInfo);
                }
            }
            pathRebarGroups.Add(array);
            return pathRebarGroups.Count - 1;
        }
        /// <summary>
        /// Same as the previous AddStandardRebar, with a localVector whose first vector is
        /// transformed per entry and passed to both base overloads just before addLapInfo.
        /// </summary>
        public override int AddStandardRebar(double[] points, double[] normalVector, RebarModel.BarSet rebar, PlainUnitModel.RebarHook hookStart, PlainUnitModel.RebarHook hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, GroupedUnitModel.RebarBend bend, double[] localVector, string addLapInfo)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int j = 0; j < elementSource.GetEntryCount(); j++)
            {
                Autodesk.Revit.DB.XYZArray xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(points);
                Autodesk.Revit.DB.XYZArray xYZArray2 = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(normalVector);
                Autodesk.Revit.DB.XYZArray xYZArray3 = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(localVector);
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(j);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZ xYZ = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(xYZArray2[0], rvtTransform);
                Autodesk.Revit.DB.XYZ xYZ2 = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(xYZArray3[0], rvtTransform);
                if (!IsCircular(xYZArray))
                {
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    array[j] = base.AddStandardRebar(xYZArray, xYZ, rebar, hookStart, hookEnd, barNorm, barShape, bend, xYZ2, addLapInfo);
                }
                else
                {
                    double radius = REX.Common.Revit.Geometry.REXGeomUtility.GetRadius(xYZArray);
                    Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(xYZArray);
                    Autodesk.Revit.DB.XYZ rvtCenter = new Autodesk.Revit.DB.XYZ(boundaryBox[0].X + (boundaryBox[1].X - boundaryBox[0].X) / 2.0, boundaryBox[0].Y + (boundaryBox[1].Y - boundaryBox[0].Y) / 2.0, boundaryBox[0].Z + (boundaryBox[1].Z - boundaryBox[0].Z) / 2.0);
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    rvtCenter = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rvtCenter, rvtTransform);
                    double rotStart = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[0]);
                    double rotEnd = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[xYZArray.Size - 1]);
                    array[j] = base.AddStandardRebar(rvtCenter, rotStart, rotEnd, radius, xYZ, rebar, hookStart, hookEnd, barNorm, barShape, bend, xYZ2, addLapInfo);
                }
            }
            pathRebarGroups.Add(array);
            return pathRebarGroups.Count - 1;
        }
        /// <summary>
        /// XYZArray form of AddXyzPaths. It skips conversion and tests and measures the caller's
        /// points array for every entry. Only the transformed copy assigned to xYZArray differs per
        /// entry.
        /// </summary>
        public override int AddXyzPaths(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, Autodesk.Revit.DB.Structure.RebarBarType rebarBarType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZArray xYZArray = points;
                // The normal is transformed per entry from the single vector passed in.
                Autodesk.Revit.DB.XYZ normal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                if (!IsCircular(xYZArray))
                {
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    array[i] = base.AddXyzPaths(xYZArray, normal, rebarBarType, hookStart, hookEnd, barNorm, barShape);
                }
                else
                {
                    double radius = REX.Common.Revit.Geometry.REXGeomUtility.GetRadius(xYZArray);
                    Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(xYZArray);
                    Autodesk.Revit.DB.XYZ rvtCenter = new Autodesk.Revit.DB.XYZ(boundaryBox[0].X + (boundaryBox[1].X - boundaryBox[0].X) / 2.0, boundaryBox[0].Y + (boundaryBox[1].Y - boundaryBox[0].Y) / 2.0, boundaryBox[0].Z + (boundaryBox[1].Z - boundaryBox[0].Z) / 2.0);
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    rvtCenter = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rvtCenter, rvtTransform);
                    double rotStart = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[0]);
                    // The last index is taken from the caller's array size and used on the
                    // transformed array.
                    double rotEnd = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[points.Size - 1]);
                    array[i] = base.AddArcXyzPaths(rvtCenter, rotStart, rotEnd, radius, normal, rebarBarType, hookStart, hookEnd, barNorm, barShape);
                }
            }
            pathRebarGroups.Add(array);
            return pathRebarGroups.Count - 1;
        }
        /// <summary>
        /// XYZArray form with a tail vector. Normal and localVector are each transformed per entry,
        /// then go to base.AddXyzPathsWithTail or base.AddArcXyzPathsWithTail. The ids are stored
        /// as a path group.
        /// </summary>
        public override int AddXyzPathsWithTail(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, Autodesk.Revit.DB.Structure.RebarBarType rebarBarType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, Autodesk.Revit.DB.XYZ localVector)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZArray xYZArray = points;
                Autodesk.Revit.DB.XYZ normal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                Autodesk.Revit.DB.XYZ val = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(localVector, rvtTransform);
                if (!IsCircular(xYZArray))
                {
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    array[i] = base.AddXyzPathsWithTail(xYZArray, normal, rebarBarType, hookStart, hookEnd, barNorm, barShape, val);
                }
                else
                {
                    double radius = REX.Common.Revit.Geometry.REXGeomUtility.GetRadius(xYZArray);
                    Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(xYZArray);
                    Autodesk.Revit.DB.XYZ rvtCenter = new Autodesk.Revit.DB.XYZ(boundaryBox[0].X + (boundaryBox[1].X - boundaryBox[0].X) / 2.0, boundaryBox[0].Y + (boundaryBox[1].Y - boundaryBox[0].Y) / 2.0, boundaryBox[0].Z + (boundaryBox[1].Z - boundaryBox[0].Z) / 2.0);
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    rvtCenter = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rvtCenter, rvtTransform);
                    double rotStart = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[0]);
                    double rotEnd = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[points.Size - 1]);
                    array[i] = base.AddArcXyzPathsWithTail(rvtCenter, rotStart, rotEnd, radius, normal, rebarBarType, hookStart, hookEnd, barNorm, barShape, val);
                }
            }
            pathRebarGroups.Add(array);
            return pathRebarGroups.Count - 1;
        }
        /// <summary>
        /// XYZArray form of the bar-set AddStandardRebar. Circularity is tested on the caller's
        /// local points, and the arc branch derives center and angles exactly as the flat-array
        /// form does. The ids go into pathRebarGroups.
        /// </summary>
        public override int AddStandardRebar(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, RebarModel.BarSet rebar, PlainUnitModel.RebarHook hookStart, PlainUnitModel.RebarHook hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, GroupedUnitModel.RebarBend bend, string addLapInfo)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZArray xYZArray = points;
                Autodesk.Revit.DB.XYZ normal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                if (!IsCircular(xYZArray))
                {
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    array[i] = base.AddStandardRebar(xYZArray, normal, rebar, hookStart, hookEnd, barNorm, barShape, bend, addLapInfo);
                }
                else
                {
                    double radius = REX.Common.Revit.Geometry.REXGeomUtility.GetRadius(xYZArray);
                    Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(xYZArray);
                    Autodesk.Revit.DB.XYZ rvtCenter = new Autodesk.Revit.DB.XYZ(boundaryBox[0].X + (boundaryBox[1].X - boundaryBox[0].X) / 2.0, boundaryBox[0].Y + (boundaryBox[1].Y - boundaryBox[0].Y) / 2.0, boundaryBox[0].Z + (boundaryBox[1].Z - boundaryBox[0].Z) / 2.0);
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    rvtCenter = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rvtCenter, rvtTransform);
                    double rotStart = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[0]);
                    double rotEnd = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[points.Size - 1]);
                    array[i] = base.AddStandardRebar(rvtCenter, rotStart, rotEnd, radius, normal, rebar, hookStart, hookEnd, barNorm, barShape, bend, addLapInfo);
                }
            }
            pathRebarGroups.Add(array);
            return pathRebarGroups.Count - 1;
        }
        /// <summary>
        /// XYZArray bar-set form with a local vector that is transformed per entry. Arc and
        /// straight entries both receive it before addLapInfo.
        /// </summary>
        public override int AddStandardRebar(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, RebarModel.BarSet rebar, PlainUnitModel.RebarHook hookStart, PlainUnitModel.RebarHook hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, GroupedUnitModel.RebarBend bend, Autodesk.Revit.DB.XYZ localVector, string addLapInfo)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZArray xYZArray = points;
                Autodesk.Revit.DB.XYZ normal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                Autodesk.Revit.DB.XYZ val = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(localVector, rvtTransform);
                if (!IsCircular(xYZArray))
                {
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    array[i] = base.AddStandardRebar(xYZArray, normal, rebar, hookStart, hookEnd, barNorm, barShape, bend, val, addLapInfo);
                }
                else
                {
                    double radius = REX.Common.Revit.Geometry.REXGeomUtility.GetRadius(xYZArray);
                    Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(xYZArray);
                    Autodesk.Revit.DB.XYZ rvtCenter = new Autodesk.Revit.DB.XYZ(boundaryBox[0].X + (boundaryBox[1].X - boundaryBox[0].X) / 2.0, boundaryBox[0].Y + (boundaryBox[1].Y - boundaryBox[0].Y) / 2.0, boundaryBox[0].Z + (boundaryBox[1].Z - boundaryBox[0].Z) / 2.0);
                    xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(xYZArray, rvtTransform);
                    rvtCenter = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rvtCenter, rvtTransform);
                    double rotStart = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[0]);
                    double rotEnd = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(rvtCenter, xYZArray[points.Size - 1]);
                    array[i] = base.AddStandardRebar(rvtCenter, rotStart, rotEnd, radius, normal, rebar, hookStart, hookEnd, barNorm, barShape, bend, val, addLapInfo);
                }
            }
            pathRebarGroups.Add(array);
            return pathRebarGroups.Count - 1;
        }
        /// <summary>
        /// Creates simple bars per entry with no circularity test: the converted points are always
        /// transformed and passed as a polyline to base.AddSimpleXyzPaths. The ids form a group in
        /// simpleRebarGroups, and the index returned counts only simple groups.
        /// </summary>
        public override int AddSimpleArrayPaths(double[] points, double[] normalVector, Autodesk.Revit.DB.Structure.RebarBarType rebarBarType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZArray points2 = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(points);
                Autodesk.Revit.DB.XYZArray xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(normalVector);
                points2 = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points2, rvtTransform);
                Autodesk.Revit.DB.XYZ normal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(xYZArray[0], rvtTransform);
                array[i] = base.AddSimpleXyzPaths(points2, normal, rebarBarType, hookStart, hookEnd, barNorm, barShape);
            }
            simpleRebarGroups.Add(array);
            return simpleRebarGroups.Count - 1;
        }
        /// <summary>
        /// Simple bars with a tail vector. Points, normal and the first local vector are all
        /// transformed per entry before base.AddSimpleXyzPathsWithTail. The group goes into
        /// simpleRebarGroups.
        /// </summary>
        public override int AddSimpleArrayPathsWithTail(double[] points, double[] normalVector, Autodesk.Revit.DB.Structure.RebarBarType rebarBarType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, double[] localVector)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int j = 0; j < elementSource.GetEntryCount(); j++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(j);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZArray points2 = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(points);
                Autodesk.Revit.DB.XYZArray xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(normalVector);
                Autodesk.Revit.DB.XYZArray xYZArray2 = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(localVector);
                points2 = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points2, rvtTransform);
                Autodesk.Revit.DB.XYZ xYZ = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(xYZArray[0], rvtTransform);
                Autodesk.Revit.DB.XYZ xYZ2 = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(xYZArray2[0], rvtTransform);
                array[j] = base.AddSimpleXyzPathsWithTail(points2, xYZ, rebarBarType, hookStart, hookEnd, barNorm, barShape, xYZ2);
            }
            simpleRebarGroups.Add(array);
            return simpleRebarGroups.Count - 1;
        }
        /// <summary>
        /// Continuous bars from a flat array. Each entry gets globally transformed points and
        /// normal, passed with the bar set, bend and addLapInfo to base.AddContinuousRebar. The ids
        /// are stored as a simple group, so the CheckSimplePathGroup methods read them.
        /// </summary>
        public override int AddContinuousRebar(double[] points, double[] normalVector, RebarModel.BarSet rebar, PlainUnitModel.RebarHook hookStart, PlainUnitModel.RebarHook hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, GroupedUnitModel.RebarBend bend, string addLapInfo)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZArray points2 = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(points);
                Autodesk.Revit.DB.XYZArray xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(normalVector);
                points2 = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points2, rvtTransform);
                Autodesk.Revit.DB.XYZ normal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(xYZArray[0], rvtTransform);
                array[i] = base.AddContinuousRebar(points2, normal, rebar, hookStart, hookEnd, barNorm, barShape, bend, addLapInfo);
            }
            simpleRebarGroups.Add(array);
            return simpleRebarGroups.Count - 1;
        }
        /// <summary>
        /// Continuous bars with a local vector. The first vector of each array is transformed per
        /// entry, and the group lands in simpleRebarGroups.
        /// </summary>
        public override int AddContinuousRebar(double[] points, double[] normalVector, RebarModel.BarSet rebar, PlainUnitModel.RebarHook hookStart, PlainUnitModel.RebarHook hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, GroupedUnitModel.RebarBend bend, double[] localVector, string addLapInfo)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int j = 0; j < elementSource.GetEntryCount(); j++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(j);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZArray points2 = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(points);
                Autodesk.Revit.DB.XYZArray xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(normalVector);
                Autodesk.Revit.DB.XYZArray xYZArray2 = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(localVector);
                points2 = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points2, rvtTransform);
                Autodesk.Revit.DB.XYZ xYZ = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(xYZArray[0], rvtTransform);
                Autodesk.Revit.DB.XYZ xYZ2 = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(xYZArray2[0], rvtTransform);
                array[j] = base.AddContinuousRebar(points2, xYZ, rebar, hookStart, hookEnd, barNorm, barShape, bend, xYZ2, addLapInfo);
            }
            simpleRebarGroups.Add(array);
            return simpleRebarGroups.Count - 1;
        }
        /// <summary>
        /// XYZArray form of AddSimpleXyzPaths: the caller's points are transformed fresh for each
        /// entry and always treated as a polyline.
        /// </summary>
        public override int AddSimpleXyzPaths(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, Autodesk.Revit.DB.Structure.RebarBarType rebarBarType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZArray points2 = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points, rvtTransform);
                Autodesk.Revit.DB.XYZ normal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                array[i] = base.AddSimpleXyzPaths(points2, normal, rebarBarType, hookStart, hookEnd, barNorm, barShape);
            }
            simpleRebarGroups.Add(array);
            return simpleRebarGroups.Count - 1;
        }
        /// <summary>
        /// XYZArray simple bars with a tail: points, normal and localVector get the same per-entry
        /// transform before the base call.
        /// </summary>
        public override int AddSimpleXyzPathsWithTail(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, Autodesk.Revit.DB.Structure.RebarBarType rebarBarType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, Autodesk.Revit.DB.XYZ localVector)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZArray points2 = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points, rvtTransform);
                Autodesk.Revit.DB.XYZ normal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                Autodesk.Revit.DB.XYZ local = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(localVector, rvtTransform);
                array[i] = base.AddSimpleXyzPathsWithTail(points2, normal, rebarBarType, hookStart, hookEnd, barNorm, barShape, local);
            }
            simpleRebarGroups.Add(array);
            return simpleRebarGroups.Count - 1;
        }
        /// <summary>
        /// XYZArray continuous bars. Per-entry transformed points and normal go to the base, and
        /// the ids are stored in simpleRebarGroups.
        /// </summary>
        public override int AddContinuousRebar(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, RebarModel.BarSet rebar, PlainUnitModel.RebarHook hookStart, PlainUnitModel.RebarHook hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, GroupedUnitModel.RebarBend bend, string addLapInfo)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZArray points2 = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points, rvtTransform);
                Autodesk.Revit.DB.XYZ normal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                array[i] = base.AddContinuousRebar(points2, normal, rebar, hookStart, hookEnd, barNorm, barShape, bend, addLapInfo);
            }
            simpleRebarGroups.Add(array);
            return simpleRebarGroups.Count - 1;
        }
        /// <summary>
        /// XYZArray continuous bars with a local vector that is transformed per entry alongside the
        /// normal.
        /// </summary>
        public override int AddContinuousRebar(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, RebarModel.BarSet rebar, PlainUnitModel.RebarHook hookStart, PlainUnitModel.RebarHook hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, GroupedUnitModel.RebarBend bend, Autodesk.Revit.DB.XYZ localVector, string addLapInfo)
        {
            int[] array = new int[elementSource.GetEntryCount()];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.XYZArray points2 = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points, rvtTransform);
                Autodesk.Revit.DB.XYZ normal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                Autodesk.Revit.DB.XYZ local = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(localVector, rvtTransform);
                array[i] = base.AddContinuousRebar(points2, normal, rebar, hookStart, hookEnd, barNorm, barShape, bend, local, addLapInfo);
            }
            simpleRebarGroups.Add(array);
            return simpleRebarGroups.Count - 1;
        }
        /// <summary>
        /// Places a bar series for every id of a path group, one per selector entry. It stops and
        /// returns false at the first base failure, so earlier entries keep their series and later
        /// ones are left untouched. It returns true when every entry succeeds, including when the
        /// selector has no entries.
        /// </summary>
        public bool CheckPathGroup(int groupIndex, double firstDistance, double secondDistance, int option)
        {
            // groupIndex must come from one of the path-group Add methods. An index past the list
            // end makes the List indexer throw ArgumentOutOfRangeException.
            int[] array = pathRebarGroups[groupIndex];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                if (showProgress)
                {
                    progress.Step();
                }
                // Arc entries use the element's stored radius and its center in global
                // coordinates. sideOrient chooses bdOutside when true and bdInside when false.
                if (element.typeCurveObj == REX.Common.Revit.Geometry.REXCurveType.ctArc)
                {
                    REX.Common.Revit.Geometry.REXElementArc rEXElementArc = element as REX.Common.Revit.Geometry.REXElementArc;
                    double radius = rEXElementArc.radius;
                    Autodesk.Revit.DB.XYZ centerPoint = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rEXElementArc.rvtCenterPoint, rvtTransform);
                    App.Toggles.ToggleState barDir = ((!rEXElementArc.sideOrient) ? App.Toggles.ToggleState.bdInside : App.Toggles.ToggleState.bdOutside);
                    if (!base.AddBarSeriesAt(array[i], familyInst, centerPoint, radius, firstDistance, secondDistance, option, barDir))
                    {
                        return false;
                    }
                }
                else if (!base.AddBarSeries(array[i], familyInst, firstDistance, secondDistance, option))
                {
                    return false;
                }
                // Raised after each entry's success, so handlers see one call per processed entry.
                RaiseRebarCreated();
            }
            return true;
        }

        /// <summary>
        /// Same walk as CheckPathGroup, but it calls the base update methods for existing standard
        /// rebar: the curve form for arc entries and the plain form otherwise.
        /// </summary>
        public bool CheckPathGroupVariant(int groupIndex, double firstDistance, double secondDistance, int option)
        {
            int[] array = pathRebarGroups[groupIndex];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                if (showProgress)
                {
                    progress.Step();
                }
                if (element.typeCurveObj == REX.Common.Revit.Geometry.REXCurveType.ctArc)
                {
                    REX.Common.Revit.Geometry.REXElementArc rEXElementArc = element as REX.Common.Revit.Geometry.REXElementArc;
                    double radius = rEXElementArc.radius;
                    Autodesk.Revit.DB.XYZ centerPoint = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rEXElementArc.rvtCenterPoint, rvtTransform);
                    App.Toggles.ToggleState barDir = ((!rEXElementArc.sideOrient) ? App.Toggles.ToggleState.bdInside : App.Toggles.ToggleState.bdOutside);
                    if (!base.UpdateStandardRebarCurve(array[i], familyInst, centerPoint, radius, firstDistance, secondDistance, option, barDir))
                    {
                        return false;
                    }
                }
                else if (!base.UpdateStandardRebar(array[i], familyInst, firstDistance, secondDistance, option))
                {
                    return false;
                }
                RaiseRebarCreated();
            }
            return true;
        }

        /// <summary>
        /// Like CheckPathGroup, except that hosts can replace each entry's host instance by
        /// position before the series is added.
        /// </summary>
        public bool CheckPathGroupWithElements(int groupIndex, double firstDistance, double secondDistance, int option, List<Autodesk.Revit.DB.Element> hosts)
        {
            int[] array = pathRebarGroups[groupIndex];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                // Hosts are matched by position. Entries beyond hosts.Count keep their own
                // instance: with three entries and two hosts, the third entry uses
                // element.familyInst.
                if (hosts.Count > i)
                {
                    familyInst = hosts[i];
                }
                if (showProgress)
                {
                    progress.Step();
                }
                if (element.typeCurveObj == REX.Common.Revit.Geometry.REXCurveType.ctArc)
                {
                    REX.Common.Revit.Geometry.REXElementArc rEXElementArc = element as REX.Common.Revit.Geometry.REXElementArc;
                    double radius = rEXElementArc.radius;
                    Autodesk.Revit.DB.XYZ centerPoint = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rEXElementArc.rvtCenterPoint, rvtTransform);
                    App.Toggles.ToggleState barDir = ((!rEXElementArc.sideOrient) ? App.Toggles.ToggleState.bdInside : App.Toggles.ToggleState.bdOutside);
                    if (!base.AddBarSeriesAt(array[i], familyInst, centerPoint, radius, firstDistance, secondDistance, option, barDir))
                    {
                        return false;
                    }
                }
                else if (!base.AddBarSeries(array[i], familyInst, firstDistance, secondDistance, option))
                {
                    return false;
                }
                RaiseRebarCreated();
            }
            return true;
        }

        /// <summary>
        /// Update variant with per-position host replacement. It calls UpdateStandardRebarCurve for
        /// arc entries and UpdateStandardRebar otherwise, and stops at the first failure.
        /// </summary>
        public bool CheckPathGroupWithElementsVariant(int groupIndex, double firstDistance, double secondDistance, int option, List<Autodesk.Revit.DB.Element> hosts)
        {
            int[] array = pathRebarGroups[groupIndex];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                if (hosts.Count > i)
                {
                    familyInst = hosts[i];
                }
                if (showProgress)
                {
                    progress.Step();
                }
                if (element.typeCurveObj == REX.Common.Revit.Geometry.REXCurveType.ctArc)
                {
                    REX.Common.Revit.Geometry.REXElementArc rEXElementArc = element as REX.Common.Revit.Geometry.REXElementArc;
                    double radius = rEXElementArc.radius;
                    Autodesk.Revit.DB.XYZ centerPoint = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rEXElementArc.rvtCenterPoint, rvtTransform);
                    App.Toggles.ToggleState barDir = ((!rEXElementArc.sideOrient) ? App.Toggles.ToggleState.bdInside : App.Toggles.ToggleState.bdOutside);
                    if (!base.UpdateStandardRebarCurve(array[i], familyInst, centerPoint, radius, firstDistance, secondDistance, option, barDir))
                    {
                        return false;
                    }
                }
                else if (!base.UpdateStandardRebar(array[i], familyInst, firstDistance, secondDistance, option))
                {
                    return false;
                }
                RaiseRebarCreated();
            }
            return true;
        }

        /// <summary>
        /// Reads a group from simpleRebarGroups and adds simple bar series per entry. Arc entries
        /// pass center, radius and side to AddSimpleBarSeriesAt. A false from the base ends the
        /// walk at once.
        /// </summary>
        public bool CheckSimplePathGroup(int groupIndex, double firstDistance, double secondDistance, int option)
        {
            int[] array = simpleRebarGroups[groupIndex];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                if (showProgress)
                {
                    progress.Step();
                }
                if (element.typeCurveObj == REX.Common.Revit.Geometry.REXCurveType.ctArc)
                {
                    REX.Common.Revit.Geometry.REXElementArc rEXElementArc = element as REX.Common.Revit.Geometry.REXElementArc;
                    double radius = rEXElementArc.radius;
                    Autodesk.Revit.DB.XYZ centerPoint = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rEXElementArc.rvtCenterPoint, rvtTransform);
                    App.Toggles.ToggleState barDir = ((!rEXElementArc.sideOrient) ? App.Toggles.ToggleState.bdInside : App.Toggles.ToggleState.bdOutside);
                    if (!base.AddSimpleBarSeriesAt(array[i], familyInst, centerPoint, radius, firstDistance, secondDistance, option, barDir))
                    {
                        return false;
                    }
                }
                else if (!base.AddSimpleBarSeries(array[i], familyInst, firstDistance, secondDistance, option))
                {
                    return false;
                }
                RaiseRebarCreated();
            }
            return true;
        }

        /// <summary>
        /// Update walk for simple groups, calling UpdateContinuousRebarCurve for arc entries and
        /// UpdateContinuousRebar otherwise.
        /// </summary>
        public bool CheckSimplePathGroupVariant(int groupIndex, double firstDistance, double secondDistance, int option)
        {
            int[] array = simpleRebarGroups[groupIndex];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                if (showProgress)
                {
                    progress.Step();
                }
                if (element.typeCurveObj == REX.Common.Revit.Geometry.REXCurveType.ctArc)
                {
                    REX.Common.Revit.Geometry.REXElementArc rEXElementArc = element as REX.Common.Revit.Geometry.REXElementArc;
                    double radius = rEXElementArc.radius;
                    Autodesk.Revit.DB.XYZ centerPoint = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rEXElementArc.rvtCenterPoint, rvtTransform);
                    App.Toggles.ToggleState barDir = ((!rEXElementArc.sideOrient) ? App.Toggles.ToggleState.bdInside : App.Toggles.ToggleState.bdOutside);
                    if (!base.UpdateContinuousRebarCurve(array[i], familyInst, centerPoint, radius, firstDistance, secondDistance, option, barDir))
                    {
                        return false;
                    }
                }
                else if (!base.UpdateContinuousRebar(array[i], familyInst, firstDistance, secondDistance, option))
                {
                    return false;
                }
                RaiseRebarCreated();
            }
            return true;
        }

        /// <summary>
        /// Simple-group series with host replacement by position. A shorter hosts list leaves the
        /// remaining entries on their own instances.
        /// </summary>
        public bool CheckSimplePathGroupWithElements(int groupIndex, double firstDistance, double secondDistance, int option, List<Autodesk.Revit.DB.Element> hosts)
        {
            int[] array = simpleRebarGroups[groupIndex];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                if (hosts.Count > i)
                {
                    familyInst = hosts[i];
                }
                if (showProgress)
                {
                    progress.Step();
                }
                if (element.typeCurveObj == REX.Common.Revit.Geometry.REXCurveType.ctArc)
                {
                    REX.Common.Revit.Geometry.REXElementArc rEXElementArc = element as REX.Common.Revit.Geometry.REXElementArc;
                    double radius = rEXElementArc.radius;
                    Autodesk.Revit.DB.XYZ centerPoint = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rEXElementArc.rvtCenterPoint, rvtTransform);
                    App.Toggles.ToggleState barDir = ((!rEXElementArc.sideOrient) ? App.Toggles.ToggleState.bdInside : App.Toggles.ToggleState.bdOutside);
                    if (!base.AddSimpleBarSeriesAt(array[i], familyInst, centerPoint, radius, firstDistance, secondDistance, option, barDir))
                    {
                        return false;
                    }
                }
                else if (!base.AddSimpleBarSeries(array[i], familyInst, firstDistance, secondDistance, option))
                {
                    return false;
                }
                RaiseRebarCreated();
            }
            return true;
        }

        /// <summary>
        /// Simple-group update with host replacement. The index must come from simpleRebarGroups,
        /// and each entry's id is read by its position in the selector.
        /// </summary>
        public bool CheckSimplePathGroupWithElementsVariant(int groupIndex, double firstDistance, double secondDistance, int option, List<Autodesk.Revit.DB.Element> hosts)
        {
            int[] array = simpleRebarGroups[groupIndex];
            for (int i = 0; i < elementSource.GetEntryCount(); i++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(i);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                if (hosts.Count > i)
                {
                    familyInst = hosts[i];
                }
                if (showProgress)
                {
                    progress.Step();
                }
                if (element.typeCurveObj == REX.Common.Revit.Geometry.REXCurveType.ctArc)
                {
                    REX.Common.Revit.Geometry.REXElementArc rEXElementArc = element as REX.Common.Revit.Geometry.REXElementArc;
                    double radius = rEXElementArc.radius;
                    Autodesk.Revit.DB.XYZ centerPoint = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rEXElementArc.rvtCenterPoint, rvtTransform);
                    App.Toggles.ToggleState barDir = ((!rEXElementArc.sideOrient) ? App.Toggles.ToggleState.bdInside : App.Toggles.ToggleState.bdOutside);
                    if (!base.UpdateContinuousRebarCurve(array[i], familyInst, centerPoint, radius, firstDistance, secondDistance, option, barDir))
                    {
                        return false;
                    }
                }
                else if (!base.UpdateContinuousRebar(array[i], familyInst, firstDistance, secondDistance, option))
                {
                    return false;
                }
                RaiseRebarCreated();
            }
            return true;
        }
        /// <summary>
        /// Converts the flat arrays to XYZ arrays, keeps only the first normal vector, and hands
        /// over to CheckBarPathSegments.
        /// </summary>
        public bool CheckBarPath(double[] points, double[] normalVector, double offset, Autodesk.Revit.DB.Structure.RebarBarType barType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape)
        {
            Autodesk.Revit.DB.XYZArray xYZPoints = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(points);
            Autodesk.Revit.DB.XYZArray xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(normalVector);
            return CheckBarPathSegments(xYZPoints, xYZArray[0], offset, barType, hookStart, hookEnd, barNorm, barShape);
        }
        /// <summary>
        /// Flat-array entry point for the bar-set and bend form. It forwards to
        /// CheckBarPathSegmentsWithLayout.
        /// </summary>
        public bool CheckBarPathWithLayout(double[] points, double[] normalVector, double offset, RebarModel.BarSet rebar, PlainUnitModel.RebarHook hookStart, PlainUnitModel.RebarHook hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, GroupedUnitModel.RebarBend bend, string addLapInfo)
        {
            Autodesk.Revit.DB.XYZArray xYZPoints = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(points);
            Autodesk.Revit.DB.XYZArray xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(normalVector);
            return CheckBarPathSegmentsWithLayout(xYZPoints, xYZArray[0], offset, rebar, hookStart, hookEnd, barNorm, barShape, bend, addLapInfo);
        }
        /// <summary>
        /// Flat-array entry point with host replacement, forwarding to
        /// CheckBarPathSegmentsWithElements.
        /// </summary>
        public bool CheckBarPathWithElements(double[] points, double[] normalVector, double offset, Autodesk.Revit.DB.Structure.RebarBarType barType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, List<Autodesk.Revit.DB.Element> hosts)
        {
            Autodesk.Revit.DB.XYZArray xYZPoints = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(points);
            Autodesk.Revit.DB.XYZArray xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(normalVector);
            return CheckBarPathSegmentsWithElements(xYZPoints, xYZArray[0], offset, barType, hookStart, hookEnd, barNorm, barShape, hosts);
        }
        /// <summary>
        /// Flat-array entry point combining hosts with the bar-set form, forwarding to
        /// CheckBarPathSegmentsWithElementsAndLayout.
        /// </summary>
        public bool CheckBarPathWithElementsAndLayout(double[] points, double[] normalVector, double offset, RebarModel.BarSet rebar, PlainUnitModel.RebarHook hookStart, PlainUnitModel.RebarHook hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, List<Autodesk.Revit.DB.Element> hosts, GroupedUnitModel.RebarBend bend, string addLapInfo)
        {
            Autodesk.Revit.DB.XYZArray xYZPoints = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(points);
            Autodesk.Revit.DB.XYZArray xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(normalVector);
            return CheckBarPathSegmentsWithElementsAndLayout(xYZPoints, xYZArray[0], offset, rebar, hookStart, hookEnd, barNorm, barShape, hosts, bend, addLapInfo);
        }
        /// <summary>
        /// Creates one bar per selector entry directly, without a stored group. An arc entry builds
        /// a circular bar from the path's end points and the element's arc geometry. For other
        /// entries, globally transformed points become a polyline bar, or a circle if they fit a
        /// nonzero radius. The method returns false at the first failure.
        /// </summary>
        public bool CheckBarPathSegments(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, double offset, Autodesk.Revit.DB.Structure.RebarBarType barType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape)
        {
            // Fewer than two points returns false before any entry is touched or progress is
            // stepped.
            if (points.Size < 2)
            {
                return false;
            }
            for (int j = 0; j < elementSource.GetEntryCount(); j++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(j);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                Autodesk.Revit.DB.XYZArray globalPoints = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points, rvtTransform);
                Autodesk.Revit.DB.XYZ globalNormal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                if (showProgress)
                {
                    progress.Step();
                }
                // For arc entries only the first and last local points matter; the points between
                // them are not read.
                if (element.typeCurveObj == REX.Common.Revit.Geometry.REXCurveType.ctArc)
                {
                    REX.Common.Revit.Geometry.REXElementArc rEXElementArc = element as REX.Common.Revit.Geometry.REXElementArc;
                    double radius = rEXElementArc.radius;
                    Autodesk.Revit.DB.XYZ centerPoint = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rEXElementArc.rvtCenterPoint, rvtTransform);
                    App.Toggles.ToggleState barDir = ((!rEXElementArc.sideOrient) ? App.Toggles.ToggleState.bdInside : App.Toggles.ToggleState.bdOutside);
                    double barDiameter = GetBarDiameter(barType);
                    Autodesk.Revit.DB.XYZ xYZ = new Autodesk.Revit.DB.XYZ(points[0].X, points[0].Y, points[0].Z);
                    Autodesk.Revit.DB.XYZ xYZ2 = new Autodesk.Revit.DB.XYZ(points[points.Size - 1].X, points[points.Size - 1].Y, points[points.Size - 1].Z);
                    // Each end is pulled half a bar diameter toward the other only when that end
                    // has a hook. The second call aims at the already-moved start, which lies on
                    // the same line. For example, ends (0,0,0) and (10,0,0) with a 0.02 bar and a
                    // start hook give a start of (0.01,0,0).
                    xYZ = OffsetEndPoint(xYZ, xYZ2, hookStart, barDiameter);
                    xYZ2 = OffsetEndPoint(xYZ2, xYZ, hookEnd, barDiameter);
                    // Chords are local X minus the offset. For the end, this entry's length is
                    // subtracted as well. With offset 0.5, length 6, start X 1.5 and end X 6.2,
                    // the chords are 1.0 and -0.3, and the negative one turns the end angle back.
                    double startChord = xYZ.X - offset;
                    double endChord = xYZ2.X - (offset + elementSource.GetLength(j));
                    xYZ = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(xYZ, rvtTransform);
                    centerPoint = new Autodesk.Revit.DB.XYZ(centerPoint.X, centerPoint.Y, xYZ.Z);
                    // The radius passed to the base is the distance from the adjusted start to the
                    // center at equal Z, not the element's stored radius.
                    double length = REX.Common.Revit.Geometry.REXGeomUtility.GetLength(xYZ, centerPoint);
                    double startAngle = GetArcStartAngle(element);
                    double endAngle = GetArcEndAngle(element);
                    startAngle = startAngle + ChordAngle(startChord, length);
                    endAngle += ChordAngle(endChord, length);
                    if (!base.CreateCircularRebar(familyInst, centerPoint, globalNormal, length, startAngle, endAngle, barDir, barType, hookStart, hookEnd, barNorm, barShape))
                    {
                        return false;
                    }
                }
                else if (!IsCircular(globalPoints))
                {
                    if (!base.CreateRebar(familyInst, globalPoints, globalNormal, barType, hookStart, hookEnd, barNorm, barShape))
                    {
                        return false;
                    }
                }
                else
                {
                    double radius2 = REX.Common.Revit.Geometry.REXGeomUtility.GetRadius(globalPoints);
                    Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(globalPoints);
                    Autodesk.Revit.DB.XYZ rvtCenter = new Autodesk.Revit.DB.XYZ(boundaryBox[0].X + (boundaryBox[1].X - boundaryBox[0].X) / 2.0, boundaryBox[0].Y + (boundaryBox[1].Y - boundaryBox[0].Y) / 2.0, boundaryBox[0].Z + (boundaryBox[1].Z - boundaryBox[0].Z) / 2.0);
                    if (!base.CreateRebar(familyInst, rvtCenter, radius2, globalNormal, barType, hookStart, hookEnd, barNorm, barShape))
                    {
                        return false;
                    }
                }
                // Runs only after a successful creation for this entry.
                RaiseRebarCreated();
            }
            return true;
        }
        /// <summary>
        /// Bar-set form of CheckBarPathSegments. Arc ends go through ExtendEndPoint with the model
        /// hooks and the bar set diameter, then AddArcRebar, which receives the bend but not
        /// addLapInfo. Polyline and circle cases go to AddRebarToHost with both.
        /// </summary>
        public bool CheckBarPathSegmentsWithLayout(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, double offset, RebarModel.BarSet rebar, PlainUnitModel.RebarHook hookStart, PlainUnitModel.RebarHook hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, GroupedUnitModel.RebarBend bend, string addLapInfo)
        {
            if (points.Size < 2)
            {
                return false;
            }
            for (int j = 0; j < elementSource.GetEntryCount(); j++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(j);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                Autodesk.Revit.DB.XYZArray globalPoints = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points, rvtTransform);
                Autodesk.Revit.DB.XYZ globalNormal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                if (showProgress)
                {
                    progress.Step();
                }
                if (element.typeCurveObj == REX.Common.Revit.Geometry.REXCurveType.ctArc)
                {
                    REX.Common.Revit.Geometry.REXElementArc rEXElementArc = element as REX.Common.Revit.Geometry.REXElementArc;
                    double radius = rEXElementArc.radius;
                    Autodesk.Revit.DB.XYZ centerPoint = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rEXElementArc.rvtCenterPoint, rvtTransform);
                    App.Toggles.ToggleState barDir = ((!rEXElementArc.sideOrient) ? App.Toggles.ToggleState.bdInside : App.Toggles.ToggleState.bdOutside);
                    double barDiameter = rebar.Diameter();
                    Autodesk.Revit.DB.XYZ xYZ = new Autodesk.Revit.DB.XYZ(points[0].X, points[0].Y, points[0].Z);
                    Autodesk.Revit.DB.XYZ endPoint = new Autodesk.Revit.DB.XYZ(points[points.Size - 1].X, points[points.Size - 1].Y, points[points.Size - 1].Z);
                    // The end is computed from the already-adjusted start, in the same order as in
                    // the Revit-type form.
                    xYZ = ExtendEndPoint(xYZ, endPoint, hookStart, barDiameter);
                    endPoint = ExtendEndPoint(endPoint, xYZ, hookEnd, barDiameter);
                    double startChord = xYZ.X - offset;
                    double endChord = endPoint.X - (offset + elementSource.GetLength(j));
                    xYZ = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(xYZ, rvtTransform);
                    centerPoint = new Autodesk.Revit.DB.XYZ(centerPoint.X, centerPoint.Y, xYZ.Z);
                    double length = REX.Common.Revit.Geometry.REXGeomUtility.GetLength(xYZ, centerPoint);
                    double startAngle = GetArcStartAngle(element);
                    double endAngle = GetArcEndAngle(element);
                    startAngle = startAngle + ChordAngle(startChord, length);
                    endAngle += ChordAngle(endChord, length);
                    if (!base.AddArcRebar(familyInst, centerPoint, globalNormal, length, startAngle, endAngle, barDir, rebar, hookStart, hookEnd, barNorm, barShape, bend))
                    {
                        return false;
                    }
                }
                else if (!IsCircular(globalPoints))
                {
                    if (!base.AddRebarToHost(familyInst, globalPoints, globalNormal, rebar, hookStart, hookEnd, barNorm, barShape, bend, addLapInfo))
                    {
                        return false;
                    }
                }
                else
                {
                    double radius2 = REX.Common.Revit.Geometry.REXGeomUtility.GetRadius(globalPoints);
                    Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(globalPoints);
                    Autodesk.Revit.DB.XYZ rvtCenter = new Autodesk.Revit.DB.XYZ(boundaryBox[0].X + (boundaryBox[1].X - boundaryBox[0].X) / 2.0, boundaryBox[0].Y + (boundaryBox[1].Y - boundaryBox[0].Y) / 2.0, boundaryBox[0].Z + (boundaryBox[1].Z - boundaryBox[0].Z) / 2.0);
                    if (!base.AddRebarToHost(familyInst, rvtCenter, radius2, globalNormal, rebar, hookStart, hookEnd, barNorm, barShape, bend, addLapInfo))
                    {
                        return false;
                    }
                }
                RaiseRebarCreated();
            }
            return true;
        }
        /// <summary>
        /// Revit-type direct creation with host replacement by position. Geometry handling matches
        /// CheckBarPathSegments, including the half-diameter pull only at hooked ends.
        /// </summary>
        public bool CheckBarPathSegmentsWithElements(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, double offset, Autodesk.Revit.DB.Structure.RebarBarType barType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, List<Autodesk.Revit.DB.Element> hosts)
        {
            if (points.Size < 2)
            {
                return false;
            }
            for (int j = 0; j < elementSource.GetEntryCount(); j++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(j);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                if (hosts.Count > j)
                {
                    familyInst = hosts[j];
                }
                Autodesk.Revit.DB.XYZArray globalPoints = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points, rvtTransform);
                Autodesk.Revit.DB.XYZ globalNormal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                if (showProgress)
                {
                    progress.Step();
                }
                if (element.typeCurveObj == REX.Common.Revit.Geometry.REXCurveType.ctArc)
                {
                    REX.Common.Revit.Geometry.REXElementArc rEXElementArc = element as REX.Common.Revit.Geometry.REXElementArc;
                    double radius = rEXElementArc.radius;
                    Autodesk.Revit.DB.XYZ centerPoint = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rEXElementArc.rvtCenterPoint, rvtTransform);
                    App.Toggles.ToggleState barDir = ((!rEXElementArc.sideOrient) ? App.Toggles.ToggleState.bdInside : App.Toggles.ToggleState.bdOutside);
                    double barDiameter = GetBarDiameter(barType);
                    Autodesk.Revit.DB.XYZ xYZ = new Autodesk.Revit.DB.XYZ(points[0].X, points[0].Y, points[0].Z);
                    Autodesk.Revit.DB.XYZ xYZ2 = new Autodesk.Revit.DB.XYZ(points[points.Size - 1].X, points[points.Size - 1].Y, points[points.Size - 1].Z);
                    xYZ = OffsetEndPoint(xYZ, xYZ2, hookStart, barDiameter);
                    xYZ2 = OffsetEndPoint(xYZ2, xYZ, hookEnd, barDiameter);
                    double startChord = xYZ.X - offset;
                    double endChord = xYZ2.X - (offset + elementSource.GetLength(j));
                    xYZ = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(xYZ, rvtTransform);
                    centerPoint = new Autodesk.Revit.DB.XYZ(centerPoint.X, centerPoint.Y, xYZ.Z);
                    double length = REX.Common.Revit.Geometry.REXGeomUtility.GetLength(xYZ, centerPoint);
                    double startAngle = GetArcStartAngle(element);
                    double endAngle = GetArcEndAngle(element);
                    startAngle = startAngle + ChordAngle(startChord, length);
                    endAngle += ChordAngle(endChord, length);
                    if (!base.CreateCircularRebar(familyInst, centerPoint, globalNormal, length, startAngle, endAngle, barDir, barType, hookStart, hookEnd, barNorm, barShape))
                    {
                        return false;
                    }
                }
                else if (!IsCircular(globalPoints))
                {
                    if (!base.CreateRebar(familyInst, globalPoints, globalNormal, barType, hookStart, hookEnd, barNorm, barShape))
                    {
                        return false;
                    }
                }
                else
                {
                    double radius2 = REX.Common.Revit.Geometry.REXGeomUtility.GetRadius(globalPoints);
                    Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(globalPoints);
                    Autodesk.Revit.DB.XYZ rvtCenter = new Autodesk.Revit.DB.XYZ(boundaryBox[0].X + (boundaryBox[1].X - boundaryBox[0].X) / 2.0, boundaryBox[0].Y + (boundaryBox[1].Y - boundaryBox[0].Y) / 2.0, boundaryBox[0].Z + (boundaryBox[1].Z - boundaryBox[0].Z) / 2.0);
                    if (!base.CreateRebar(familyInst, rvtCenter, radius2, globalNormal, barType, hookStart, hookEnd, barNorm, barShape))
                    {
                        return false;
                    }
                }
                RaiseRebarCreated();
            }
            return true;
        }
        /// <summary>
        /// Bar-set direct creation with host replacement. Arc entries use ExtendEndPoint and
        /// AddArcRebar; others use the AddRebarToHost overloads for points or circle.
        /// </summary>
        public bool CheckBarPathSegmentsWithElementsAndLayout(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, double offset, RebarModel.BarSet rebar, PlainUnitModel.RebarHook hookStart, PlainUnitModel.RebarHook hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, List<Autodesk.Revit.DB.Element> hosts, GroupedUnitModel.RebarBend bend, string addLapInfo)
        {
            if (points.Size < 2)
            {
                return false;
            }
            for (int j = 0; j < elementSource.GetEntryCount(); j++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(j);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                if (hosts.Count > j)
                {
                    familyInst = hosts[j];
                }
                Autodesk.Revit.DB.XYZArray globalPoints = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points, rvtTransform);
                Autodesk.Revit.DB.XYZ globalNormal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                if (showProgress)
                {
                    progress.Step();
                }
                if (element.typeCurveObj == REX.Common.Revit.Geometry.REXCurveType.ctArc)
                {
                    REX.Common.Revit.Geometry.REXElementArc rEXElementArc = element as REX.Common.Revit.Geometry.REXElementArc;
                    double radius = rEXElementArc.radius;
                    Autodesk.Revit.DB.XYZ centerPoint = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rEXElementArc.rvtCenterPoint, rvtTransform);
                    App.Toggles.ToggleState barDir = ((!rEXElementArc.sideOrient) ? App.Toggles.ToggleState.bdInside : App.Toggles.ToggleState.bdOutside);
                    double barDiameter = rebar.Diameter();
                    Autodesk.Revit.DB.XYZ xYZ = new Autodesk.Revit.DB.XYZ(points[0].X, points[0].Y, points[0].Z);
                    Autodesk.Revit.DB.XYZ endPoint = new Autodesk.Revit.DB.XYZ(points[points.Size - 1].X, points[points.Size - 1].Y, points[points.Size - 1].Z);
                    xYZ = ExtendEndPoint(xYZ, endPoint, hookStart, barDiameter);
                    endPoint = ExtendEndPoint(endPoint, xYZ, hookEnd, barDiameter);
                    double startChord = xYZ.X - offset;
                    double endChord = endPoint.X - (offset + elementSource.GetLength(j));
                    xYZ = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(xYZ, rvtTransform);
                    centerPoint = new Autodesk.Revit.DB.XYZ(centerPoint.X, centerPoint.Y, xYZ.Z);
                    double length = REX.Common.Revit.Geometry.REXGeomUtility.GetLength(xYZ, centerPoint);
                    double startAngle = GetArcStartAngle(element);
                    double endAngle = GetArcEndAngle(element);
                    startAngle = startAngle + ChordAngle(startChord, length);
                    endAngle += ChordAngle(endChord, length);
                    if (!base.AddArcRebar(familyInst, centerPoint, globalNormal, length, startAngle, endAngle, barDir, rebar, hookStart, hookEnd, barNorm, barShape, bend))
                    {
                        return false;
                    }
                }
                else if (!IsCircular(globalPoints))
                {
                    if (!base.AddRebarToHost(familyInst, globalPoints, globalNormal, rebar, hookStart, hookEnd, barNorm, barShape, bend, addLapInfo))
                    {
                        return false;
                    }
                }
                else
                {
                    double radius2 = REX.Common.Revit.Geometry.REXGeomUtility.GetRadius(globalPoints);
                    Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(globalPoints);
                    Autodesk.Revit.DB.XYZ rvtCenter = new Autodesk.Revit.DB.XYZ(boundaryBox[0].X + (boundaryBox[1].X - boundaryBox[0].X) / 2.0, boundaryBox[0].Y + (boundaryBox[1].Y - boundaryBox[0].Y) / 2.0, boundaryBox[0].Z + (boundaryBox[1].Z - boundaryBox[0].Z) / 2.0);
                    if (!base.AddRebarToHost(familyInst, rvtCenter, radius2, globalNormal, rebar, hookStart, hookEnd, barNorm, barShape, bend, addLapInfo))
                    {
                        return false;
                    }
                }
                RaiseRebarCreated();
            }
            return true;
        }
        /// <summary>
        /// Creates one spiral bar per entry, with no arc or polyline branch. The radius and
        /// bounding-box center are always taken from the globally transformed points and passed
        /// with the two parameters to CreateSpiralRebar. Hosts replace entries by position.
        /// </summary>
        public bool CheckCurvedBarPath(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, double startParameter, double endParameter, Autodesk.Revit.DB.Structure.RebarBarType barType, Autodesk.Revit.DB.Structure.RebarHookType hookStart, Autodesk.Revit.DB.Structure.RebarHookType hookEnd, App.ItemKinds.ItemKind barNorm, App.ItemKinds.ItemKind barShape, List<Autodesk.Revit.DB.Element> hosts)
        {
            if (points.Size < 2)
            {
                return false;
            }
            for (int j = 0; j < elementSource.GetEntryCount(); j++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(j);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                if (hosts.Count > j)
                {
                    familyInst = hosts[j];
                }
                Autodesk.Revit.DB.XYZArray globalPoints = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points, rvtTransform);
                Autodesk.Revit.DB.XYZ xYZ = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                if (showProgress)
                {
                    progress.Step();
                }
                // Computed on the global points, so the center is already in global coordinates.
                double radius = REX.Common.Revit.Geometry.REXGeomUtility.GetRadius(globalPoints);
                Autodesk.Revit.DB.XYZArray boundaryBox = REX.Common.Revit.Geometry.REXGeomUtility.GetBoundaryBox(globalPoints);
                Autodesk.Revit.DB.XYZ rvtCenter = new Autodesk.Revit.DB.XYZ(boundaryBox[0].X + (boundaryBox[1].X - boundaryBox[0].X) / 2.0, boundaryBox[0].Y + (boundaryBox[1].Y - boundaryBox[0].Y) / 2.0, boundaryBox[0].Z + (boundaryBox[1].Z - boundaryBox[0].Z) / 2.0);
                if (!base.CreateSpiralRebar(familyInst, rvtCenter, radius, startParameter, endParameter, xYZ, barType, hookStart, hookEnd, barNorm, barShape))
                {
                    return false;
                }
                RaiseRebarCreated();
            }
            return true;
        }
        /// <summary>
        /// Converts the flat arrays for the area-reinforcement path and forwards to
        /// CheckBarSegments with the first normal vector.
        /// </summary>
        public bool CheckBarSegmentPath(double[] points, double[] normalVector, double firstSpacing, double secondSpacing, Autodesk.Revit.DB.Structure.RebarBarType majorBarType, Autodesk.Revit.DB.Structure.RebarBarType minorBarType, Autodesk.Revit.DB.Structure.RebarHookType majorHook, Autodesk.Revit.DB.Structure.RebarHookType minorHook, int layout)
        {
            Autodesk.Revit.DB.XYZArray xYZPoints = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(points);
            Autodesk.Revit.DB.XYZArray xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(normalVector);
            return CheckBarSegments(xYZPoints, xYZArray[0], firstSpacing, secondSpacing, majorBarType, minorBarType, majorHook, minorHook, layout);
        }
        /// <summary>
        /// Flat-array form with hosts, forwarding to CheckBarSegmentsWithElements.
        /// </summary>
        public bool CheckBarSegmentPathWithElements(double[] points, double[] normalVector, double firstSpacing, double secondSpacing, Autodesk.Revit.DB.Structure.RebarBarType majorBarType, Autodesk.Revit.DB.Structure.RebarBarType minorBarType, Autodesk.Revit.DB.Structure.RebarHookType majorHook, Autodesk.Revit.DB.Structure.RebarHookType minorHook, int layout, List<Autodesk.Revit.DB.Element> hosts)
        {
            Autodesk.Revit.DB.XYZArray xYZPoints = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(points);
            Autodesk.Revit.DB.XYZArray xYZArray = REX.Common.Revit.Geometry.REXGeomUtility.XYZArrayConvert(normalVector);
            return CheckBarSegmentsWithElements(xYZPoints, xYZArray[0], firstSpacing, secondSpacing, majorBarType, minorBarType, majorHook, minorHook, layout, hosts);
        }
        /// <summary>
        /// Creates area reinforcement per entry from the global boundary points. The two spacings,
        /// major and minor bar types and hooks, and layout pass through unchanged. It needs at
        /// least two points and stops at the first failure.
        /// </summary>
        public bool CheckBarSegments(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, double firstSpacing, double secondSpacing, Autodesk.Revit.DB.Structure.RebarBarType majorBarType, Autodesk.Revit.DB.Structure.RebarBarType minorBarType, Autodesk.Revit.DB.Structure.RebarHookType majorHook, Autodesk.Revit.DB.Structure.RebarHookType minorHook, int layout)
        {
            if (points.Size < 2)
            {
                return false;
            }
            for (int j = 0; j < elementSource.GetEntryCount(); j++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(j);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                Autodesk.Revit.DB.XYZArray globalPoints = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points, rvtTransform);
                Autodesk.Revit.DB.XYZ globalNormal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                if (showProgress)
                {
                    progress.Step();
                }
                if (!base.CreateAreaReinforcement(familyInst, globalPoints, globalNormal, firstSpacing, secondSpacing, majorBarType, minorBarType, majorHook, minorHook, layout))
                {
                    return false;
                }
                RaiseRebarCreated();
            }
            return true;
        }
        /// <summary>
        /// Area reinforcement with host replacement by position; otherwise identical to
        /// CheckBarSegments.
        /// </summary>
        public bool CheckBarSegmentsWithElements(Autodesk.Revit.DB.XYZArray points, Autodesk.Revit.DB.XYZ normalVector, double firstSpacing, double secondSpacing, Autodesk.Revit.DB.Structure.RebarBarType majorBarType, Autodesk.Revit.DB.Structure.RebarBarType minorBarType, Autodesk.Revit.DB.Structure.RebarHookType majorHook, Autodesk.Revit.DB.Structure.RebarHookType minorHook, int layout, List<Autodesk.Revit.DB.Element> hosts)
        {
            if (points.Size < 2)
            {
                return false;
            }
            for (int j = 0; j < elementSource.GetEntryCount(); j++)
            {
                REX.Common.Revit.Geometry.REXElement element = elementSource.GetEntryElement(j);
                REX.Common.Revit.Geometry.TransformRvt rvtTransform = element.rvtTransform;
                Autodesk.Revit.DB.Element familyInst = element.familyInst;
                if (hosts.Count > j)
                {
                    familyInst = hosts[j];
                }
                Autodesk.Revit.DB.XYZArray globalPoints = REX.Common.Revit.Geometry.REXGeomUtility.TransformManyPt2Global(points, rvtTransform);
                Autodesk.Revit.DB.XYZ globalNormal = REX.Common.Revit.Geometry.REXGeomUtility.TransformVector2Global(normalVector, rvtTransform);
                if (showProgress)
                {
                    progress.Step();
                }
                if (!base.CreateAreaReinforcement(familyInst, globalPoints, globalNormal, firstSpacing, secondSpacing, majorBarType, minorBarType, majorHook, minorHook, layout))
                {
                    return false;
                }
                RaiseRebarCreated();
            }
            return true;
        }
        /// <summary>
        /// Reads the base Rebars collection and passes its last bar to the handlers. Nothing is
        /// raised when the collection is empty or there are no handlers.
        /// </summary>
        private void RaiseRebarCreated()
        {
            System.Collections.ObjectModel.ReadOnlyCollection<Autodesk.Revit.DB.Structure.Rebar> rebars = Rebars;
            if (rebars.Count > 0 && rebarCreated != null)
            {
                rebarCreated(rebars[rebars.Count - 1]);
            }
        }
        /// <summary>
        /// A path counts as closed when its first and last points coincide within Tolerance. A
        /// single point compares with itself and is closed.
        /// </summary>
        protected bool IsClosedPath(Autodesk.Revit.DB.XYZArray points)
        {
            int last = points.Size - 1;
            Autodesk.Revit.DB.XYZ p1 = points[0];
            Autodesk.Revit.DB.XYZ p2 = points[last];
            if (!ArePointsCoincident(p1, p2))
            {
                return false;
            }
            return true;
        }
        /// <summary>
        /// Every axis must be within the tolerance. Points that differ by less than Tolerance on
        /// two axes but exceed it on the third are not coincident.
        /// </summary>
        protected bool ArePointsCoincident(Autodesk.Revit.DB.XYZ first, Autodesk.Revit.DB.XYZ second)
		{
			bool result;
			if (Math.Abs(first.X - second.X) < Tolerance && Math.Abs(first.Y - second.Y) < Tolerance && Math.Abs(first.Z - second.Z) < Tolerance)
			{
				result = true;
			}
			else
			{
				result = false;
			}
			return result;
		}
        /// <summary>
        /// Returns point moved half a bar diameter toward other when a hook is given. With no hook,
        /// the original point is returned.
        /// </summary>
        private Autodesk.Revit.DB.XYZ OffsetEndPoint(Autodesk.Revit.DB.XYZ point, Autodesk.Revit.DB.XYZ other, Autodesk.Revit.DB.Structure.RebarHookType hook, double barDiameter)
        {
            Autodesk.Revit.DB.XYZ xYZ = REX.Common.Revit.Geometry.REXGeomUtility.SubXYZ(other, point);
            xYZ = REX.Common.Revit.Geometry.REXGeomUtility.UnitVector(xYZ);
            xYZ = REX.Common.Revit.Geometry.REXGeomUtility.MultiplyVector(xYZ, barDiameter / 2.0);
            if (hook != null)
            {
                Autodesk.Revit.DB.XYZ result = new Autodesk.Revit.DB.XYZ(point.X + xYZ.X, point.Y + xYZ.Y, point.Z + xYZ.Z);
                return result;
            }
            return point;
        }
        /// <summary>
        /// Central angle subtended by a chord: 2 * asin(chord / 2 / radius). Chord 2 with radius 2
        /// gives asin(0.5) = pi/6, so pi/3. A zero radius yields 0, and a chord longer than the
        /// diameter makes Math.Asin return NaN.
        /// </summary>
        private double ChordAngle(double chord, double radius)
        {
            double ratio = 0.0;
            if (radius != 0.0)
            {
                ratio = chord / 2.0 / radius;
            }
            return Math.Asin(ratio) * 2.0;
        }
        /// <summary>
        /// Hook length as the arc over the hook angle at radius bendDiameter/2, plus multiplier
        /// times bar diameter, minus half the bend diameter, plus half the bar diameter. If
        /// GetHookAngle returns pi/2, with bendDiameter 4, barDiameter 1 and multiplier 6, the
        /// length is -2 + 3.14 + 6 + 0.5, about 7.64. A null hook gives 0.
        /// </summary>
        private double CalculateHookLength(Autodesk.Revit.DB.Structure.RebarHookType hook, double bendDiameter, double barDiameter)
        {
            double length = 0.0;
            if (hook != null)
            {
                double angle = GetHookAngle(hook);
                length -= bendDiameter / 2.0;
                length += angle * 2.0 * Math.PI * (bendDiameter / 2.0) / (2.0 * Math.PI);
                length += GetHookMultiplier(hook) * barDiameter;
                length += barDiameter / 2.0;
            }
            return length;
        }
        /// <summary>
        /// Any nonzero radius from GetRadius counts as circular. The comparison is exact, with no
        /// tolerance.
        /// </summary>
        private bool IsCircular(Autodesk.Revit.DB.XYZArray points)
        {
            double radius = REX.Common.Revit.Geometry.REXGeomUtility.GetRadius(points);
            if (radius != 0.0)
            {
                return true;
            }
            return false;
        }
        /// <summary>
        /// Returns the global angle of the arc's start point around its center, or of its end point
        /// when sideOrient is true. Non-arc elements give 0.
        /// </summary>
        private double GetArcStartAngle(REX.Common.Revit.Geometry.REXElement element)
        {
            REX.Common.Revit.Geometry.REXElementArc rEXElementArc = element as REX.Common.Revit.Geometry.REXElementArc;
            if (rEXElementArc != null)
            {
                Autodesk.Revit.DB.XYZ p = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(((REX.Common.Revit.Geometry.REXElement)rEXElementArc).rvtStartPoint, ((REX.Common.Revit.Geometry.REXElement)rEXElementArc).rvtTransform);
                Autodesk.Revit.DB.XYZ end = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(((REX.Common.Revit.Geometry.REXElement)rEXElementArc).rvtEndPoint, ((REX.Common.Revit.Geometry.REXElement)rEXElementArc).rvtTransform);
                Autodesk.Revit.DB.XYZ xYZ = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rEXElementArc.rvtCenterPoint, ((REX.Common.Revit.Geometry.REXElement)rEXElementArc).rvtTransform);
                double rotStart = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(xYZ, p);
                double rotEnd = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(xYZ, end);
                if (rEXElementArc.sideOrient)
                {
                    return rotEnd;
                }
                return rotStart;
            }
            return 0.0;
        }
        /// <summary>
        /// Mirror of GetArcStartAngle: it returns the end point's angle, or the start point's angle
        /// when sideOrient is true. Callers therefore sweep the arc in the opposite direction for
        /// elements with that flag.
        /// </summary>
        private double GetArcEndAngle(REX.Common.Revit.Geometry.REXElement element)
        {
            REX.Common.Revit.Geometry.REXElementArc rEXElementArc = element as REX.Common.Revit.Geometry.REXElementArc;
            if (rEXElementArc != null)
            {
                Autodesk.Revit.DB.XYZ p = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(((REX.Common.Revit.Geometry.REXElement)rEXElementArc).rvtStartPoint, ((REX.Common.Revit.Geometry.REXElement)rEXElementArc).rvtTransform);
                Autodesk.Revit.DB.XYZ end = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(((REX.Common.Revit.Geometry.REXElement)rEXElementArc).rvtEndPoint, ((REX.Common.Revit.Geometry.REXElement)rEXElementArc).rvtTransform);
                Autodesk.Revit.DB.XYZ xYZ = REX.Common.Revit.Geometry.REXGeomUtility.TransformSinglePt2Global(rEXElementArc.rvtCenterPoint, ((REX.Common.Revit.Geometry.REXElement)rEXElementArc).rvtTransform);
                double rotStart = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(xYZ, p);
                double rotEnd = REX.Common.Revit.Geometry.REXGeomUtility.AngleAlpha(xYZ, end);
                if (rEXElementArc.sideOrient)
                {
                    return rotStart;
                }
                return rotEnd;
            }
            return 0.0;
        }
    }
}
