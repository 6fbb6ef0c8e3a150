/*
 * Converts closed outlines between the formwork contour form (2D line and arc segments) and lists
 * of sync curves, and moves single curve descriptions in and out of formwork attribute data.
 * Contour conversion treats the outline as a loop: each curve's closing end point is taken from
 * the next curve's start, with the last curve wrapping to the first. Attribute writing stores a
 * segment type plus 2D points per curve, and reading rebuilds a curve from the same parameters.
 * Further helpers drop near-zero-length segments, apply a matrix or its inverse to points and
 * curves, and bring angles into one turn.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using REX.ModelSynch.Data;
using REX.Common.Geometry;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Formwork;
using Autodesk.SOLRADEX.Root;

namespace Formwork.Contours
{
    /// <summary>
    /// Every member is static and no fields are kept, so methods can be called in any order.
    /// </summary>
    internal class ContourSync
    {
		/// <summary>
		/// Builds one curve per contour segment in order and returns false with a null list if any
		/// segment is neither a line nor an arc.
		/// </summary>
		internal static bool ContourToCurves(UnitConverter converter, Autodesk.SOLRADEX.Formwork.Geometry.Contour contour, out List<SynCurve> curves)
		{
			bool ret = true;
			curves = new List<SynCurve>();
			// Only start points, plus the middle point for arcs, are read from each segment; the
			// far end of every curve is filled in by the linking loop below.
			foreach (Autodesk.SOLRADEX.Common.RbctDotPartSegment2d seg in contour)
			{
				if (seg is Autodesk.SOLRADEX.Common.RbctDotPartLineSeg2d)
				{
					Autodesk.SOLRADEX.Common.RbctDotPartLineSeg2d lineSeg = (Autodesk.SOLRADEX.Common.RbctDotPartLineSeg2d)seg;
					SynLine line = new SynLine();
					line.FirstPoint = converter.Point3dToXyz(lineSeg.Start.ToRbctDotPoint3d);
					curves.Add(line);
				}
				else if (seg is Autodesk.SOLRADEX.Common.RbctDotPartCircArc2d)
				{
					Autodesk.SOLRADEX.Common.RbctDotPartCircArc2d arcSeg = (Autodesk.SOLRADEX.Common.RbctDotPartCircArc2d)seg;
					SynArc arc = new SynArc();
					arc.FirstPoint = converter.Point3dToXyz(arcSeg.Start.ToRbctDotPoint3d);
					arc.MidPoint = converter.Point3dToXyz(arcSeg.Middle.ToRbctDotPoint3d);
					curves.Add(arc);
				}
				else
				{
					// The loop keeps going after an unsupported segment, but the partial list is
					// thrown away below.
					ret = false;
				}
			}

			if (!ret)
			{
				curves = null;
				return ret;
			}

			// Closes the loop: with three curves, curve 0 ends where curve 1 starts, curve 1 where
			// curve 2 starts, and curve 2 where curve 0 starts. An empty contour gives a count of
			// zero, so the modulo never runs.
			int nCount = curves.Count;
			for (int i = 0; i < nCount; i++)
			{
				curves[i].EndPoint[1] = curves[(i + 1) % nCount].EndPoint[0];
			}
			
			return ret;
		}
    
		/// <summary>
		/// Rebuilds a 2D contour from curves, using each curve's first point (and the middle point
		/// for arcs) as segment starts.
		/// </summary>
		internal static bool CurvesToContour(UnitConverter converter, char projection, List<SynCurve> curves, out Autodesk.SOLRADEX.Formwork.Geometry.Contour contour)
		{
			bool ret = true;
		
			int nCount = curves.Count;
			// Compares each curve's end with the next curve's start, wrapping at the end, to see
			// whether the curves form a closed chain.
			for (int i = 0; i < nCount; i++)
			{
				REXxyz pt1 = curves[i].EndPoint[1];
				REXxyz pt2 = curves[(i + 1) % nCount].EndPoint[0];
				if (converter.XyzToPoint3d(pt1) != converter.XyzToPoint3d(pt2))
					ret = false;  //Continuous
			}

			// The contour is still built when the chain check failed, so a caller can get a filled
			// contour together with false.
			contour = new Autodesk.SOLRADEX.Formwork.Geometry.Contour();
			foreach (SynCurve synCurve in curves)
			{
				if (synCurve is SynLine)
				{
					SynLine line = (SynLine)synCurve;
					Autodesk.SOLRADEX.Common.RbctDotPoint3d pt3d = converter.XyzToPoint3d(line.FirstPoint);
					Autodesk.SOLRADEX.Common.RbctDotPartLineSeg2d lineSeg2d = new Autodesk.SOLRADEX.Common.RbctDotPartLineSeg2d();
					// Projection 'Y' keeps x and puts z into the 2D y; any other character keeps x
					// and y.
					if (projection == 'Y')
					{
						lineSeg2d.Start.x = pt3d.x;
						lineSeg2d.Start.y = pt3d.z;
					}
					else
					{
						lineSeg2d.Start.x = pt3d.x;
						lineSeg2d.Start.y = pt3d.y;
					}
					contour.Add(lineSeg2d);
				}
				else if (synCurve is SynArc)
				{
					SynArc arc = (SynArc)synCurve;
					Autodesk.SOLRADEX.Common.RbctDotPoint3d pt3d = converter.XyzToPoint3d(arc.FirstPoint);
					Autodesk.SOLRADEX.Common.RbctDotPoint3d midPt3d = converter.XyzToPoint3d(arc.MidPoint);
					Autodesk.SOLRADEX.Common.RbctDotPartCircArc2d arcSeg2d = new Autodesk.SOLRADEX.Common.RbctDotPartCircArc2d();
					if (projection == 'Y')
					{
						arcSeg2d.Start.x = pt3d.x;
						arcSeg2d.Start.y = pt3d.z;
						arcSeg2d.Middle.x = midPt3d.x;
						arcSeg2d.Middle.y = midPt3d.z;
					}
					else
					{
						arcSeg2d.Start.x = pt3d.x;
						arcSeg2d.Start.y = pt3d.y;
						arcSeg2d.Middle.x = midPt3d.x;
						arcSeg2d.Middle.y = midPt3d.y;
					}
					contour.Add(arcSeg2d);
				}
				else
				{
					// Curves of other types are left out of the contour and make the result false.
					ret = false;
				}
			}
			
			return ret;
		}
    
		/// <summary>
		/// Writes the curve count and then one attribute per curve, in list order, into the
		/// curve-list attribute of the data object.
		/// </summary>
		internal static bool WriteCurveAttributes(UnitConverter converter, List<SynCurve> curves, ref Autodesk.SOLRADEX.Formwork.IRbcxDotData dotData)
		{
			bool ret = true;
			bool isSucceeded = true;

			// The list size is set before the lookups below, which ask for indices 0 to Count-1.
			isSucceeded &= dotData.SetAttributeNumber(
				Autodesk.SOLRADEX.Formwork.Enums.eRBCX_ATT.eRbcxAttSynCurveList,
				curves.Count);

			int ipar = 0;
			foreach (SynCurve synCurve in curves)
			{
				Autodesk.SOLRADEX.Formwork.IRbcxDotAttribute dataAtt = dotData.GetAttribute(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_ATT.eRbcxAttSynCurveList, ipar);
				// A missing attribute stops at once with false; entries already written for
				// earlier curves stay as they are.
				if (dataAtt == null)
					return false;
				// The non-short-circuit &= lets later curves still be written after one fails,
				// while the failure is kept in the result.
				isSucceeded &= SetCurveAttribute(converter, synCurve, ref dataAtt);
				ipar++;
			}

			ret &= isSucceeded;
			return ret;
		}
    
		/// <summary>
		/// Copies the contour but skips each segment whose start lies within the global point
		/// tolerance of the next segment's start, wrapping from the last segment to the first.
		/// </summary>
		internal static bool RemoveDegenerateSegments(Autodesk.SOLRADEX.Formwork.Geometry.Contour source, out Autodesk.SOLRADEX.Formwork.Geometry.Contour result)
		{
			bool ret = true;
			//for the error of 'A segment of small length inside the polygon'
			if (source == null)
			{
				result = null;
				return true;
			}

			// Null or single-segment input gives a null result but still returns true, so callers
			// must handle a null contour.
			if (source.Count < 2)
			{
				result = null;
				return true;
			}
			result = new Autodesk.SOLRADEX.Formwork.Geometry.Contour();
			int nPoints = source.Count;
			for (int i = 0; i < source.Count; i++)
			{
				Autodesk.SOLRADEX.Common.RbctDotPartSegment2d seg1 = source[i];
				Autodesk.SOLRADEX.Common.RbctDotPartSegment2d seg2 = source[(i + 1) % nPoints];

				double x = seg1.Start.x - seg2.Start.x;
				double y = seg1.Start.y - seg2.Start.y;
				double sqrOfLen = x * x + y * y;
				double len = System.Math.Sqrt(sqrOfLen);
				// With starts (0,0), (0,0), (5,0): segment 0 is dropped (distance 0 to segment 1),
				// segment 1 is kept (distance 5) and segment 2 is kept (distance 5 back to segment
				// 0), leaving two segments.
				if (len <= Autodesk.SOLRADEX.Common.Geometry.Tolerance.Global.EqualPoint)
					continue;

				Autodesk.SOLRADEX.Common.RbctDotPartSegment2d seg = seg1;
				result.Add(seg);
			}
			// The result is true on every path.
			return ret;
		}

		/// <summary>
		/// Stores a curve's segment type and its 2D points under the start, middle (arcs only) and
		/// end parameters; curves other than lines and arcs give false without writing.
		/// </summary>
		internal static bool SetCurveAttribute(UnitConverter converter, SynCurve curve, ref Autodesk.SOLRADEX.Formwork.IRbcxDotAttribute attribute)
		{
			if (attribute == null)
				return false;
			bool ret = true;
			bool isSucceeded = true;

			Autodesk.SOLRADEX.Formwork.IRbcxDotAttribute dataAtt = attribute;
			if (curve is SynLine)
			{
				Autodesk.SOLRADEX.Root.RbctGe.ESegment segType = Autodesk.SOLRADEX.Root.RbctGe.ESegment.Line;

				SynLine line = (SynLine)curve;
				Autodesk.SOLRADEX.Common.RbctDotPoint2d startPt = converter.XyzToPoint2d(line.FirstPoint);
				Autodesk.SOLRADEX.Common.RbctDotPoint2d endPt = converter.XyzToPoint2d(line.LastPoint);

				isSucceeded &= dataAtt.SetEnumValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParSegmentType,
					(System.Enum)segType);
				isSucceeded &= dataAtt.SetPoint2dValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParStartPoint, startPt);
				isSucceeded &= dataAtt.SetPoint2dValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParEndPoint, endPt);
			}
			else if (curve is SynArc)
			{
				Autodesk.SOLRADEX.Root.RbctGe.ESegment segType = Autodesk.SOLRADEX.Root.RbctGe.ESegment.Circle;

				SynArc arc = (SynArc)curve;
				Autodesk.SOLRADEX.Common.RbctDotPoint2d startPt = converter.XyzToPoint2d(arc.FirstPoint);
				Autodesk.SOLRADEX.Common.RbctDotPoint2d middlePt = converter.XyzToPoint2d(arc.MidPoint);
				Autodesk.SOLRADEX.Common.RbctDotPoint2d endPt = converter.XyzToPoint2d(arc.LastPoint);

				isSucceeded &= dataAtt.SetEnumValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParSegmentType,
					(System.Enum)segType);
				isSucceeded &= dataAtt.SetPoint2dValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParStartPoint, startPt);
				isSucceeded &= dataAtt.SetPoint2dValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParMiddlePoint, middlePt);
				isSucceeded &= dataAtt.SetPoint2dValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParEndPoint, endPt);
			}
			else
			{
				return false;
			}

			ret &= isSucceeded;
			return ret;
		}
    
		/// <summary>
		/// Like SetCurveAttribute, except a line's end point goes under the LastPoint parameter,
		/// which is the one ReadCurveGeometry reads back.
		/// </summary>
		internal static bool WriteCurveEndpoints(UnitConverter converter, SynCurve curve, ref Autodesk.SOLRADEX.Formwork.IRbcxDotAttribute attribute)
		{
			if (attribute == null)
				return false;
			bool ret = true;
			bool isSucceeded = true;

			Autodesk.SOLRADEX.Formwork.IRbcxDotAttribute dataAtt = attribute;
			if (curve is SynLine)
			{
				Autodesk.SOLRADEX.Root.RbctGe.ESegment segType = Autodesk.SOLRADEX.Root.RbctGe.ESegment.Line;

				SynLine line = (SynLine)curve;
				Autodesk.SOLRADEX.Common.RbctDotPoint2d startPt = converter.XyzToPoint2d(line.FirstPoint);
				Autodesk.SOLRADEX.Common.RbctDotPoint2d endPt = converter.XyzToPoint2d(line.LastPoint);

				isSucceeded &= dataAtt.SetEnumValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParSegmentType,
					(System.Enum)segType);
				isSucceeded &= dataAtt.SetPoint2dValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParStartPoint, startPt);
				isSucceeded &= dataAtt.SetPoint2dValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParLastPoint, endPt);
			}
			else if (curve is SynArc)
			{
				Autodesk.SOLRADEX.Root.RbctGe.ESegment segType = Autodesk.SOLRADEX.Root.RbctGe.ESegment.Circle;

				SynArc arc = (SynArc)curve;
				Autodesk.SOLRADEX.Common.RbctDotPoint2d startPt = converter.XyzToPoint2d(arc.FirstPoint);
				Autodesk.SOLRADEX.Common.RbctDotPoint2d middlePt = converter.XyzToPoint2d(arc.MidPoint);
				Autodesk.SOLRADEX.Common.RbctDotPoint2d endPt = converter.XyzToPoint2d(arc.LastPoint);

				isSucceeded &= dataAtt.SetEnumValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParSegmentType,
					(System.Enum)segType);
				isSucceeded &= dataAtt.SetPoint2dValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParStartPoint, startPt);
				isSucceeded &= dataAtt.SetPoint2dValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParMiddlePoint, middlePt);
				isSucceeded &= dataAtt.SetPoint2dValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParEndPoint, endPt);

				return true;
			}
			else
			{
				return false;
			}

			ret &= isSucceeded;
			return ret;
		}
    
		/// <summary>
		/// Rebuilds a curve from an attribute by first reading the stored segment type as an
		/// integer.
		/// </summary>
		internal static bool ReadCurveGeometry(UnitConverter converter, Autodesk.SOLRADEX.Formwork.IRbcxDotAttribute attribute, out SynCurve curve)
		{
			curve = null;
			if (attribute == null) return false;
			bool ret = true;
			bool isSucceeded = true;

			Autodesk.SOLRADEX.Formwork.IRbcxDotAttribute dataAtt = attribute;

			Autodesk.SOLRADEX.Root.RbctGe.ESegment segType = Autodesk.SOLRADEX.Root.RbctGe.ESegment.Line;
			int intSegType = 0;

			isSucceeded &= dataAtt.GetEnumValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParSegmentType,
				ref intSegType);
			// The integer is cast straight to the segment enum, so an unknown value falls through
			// to the last branch.
			segType = (Autodesk.SOLRADEX.Root.RbctGe.ESegment)intSegType;

			// Only lines are rebuilt, from the start and LastPoint parameters converted back to
			// 3D.
			if (segType == Autodesk.SOLRADEX.Root.RbctGe.ESegment.Line)
			{
				curve = new SynLine();

				Autodesk.SOLRADEX.Common.RbctDotPoint2d startPt = new Autodesk.SOLRADEX.Common.RbctDotPoint2d();
				Autodesk.SOLRADEX.Common.RbctDotPoint2d endPt = new Autodesk.SOLRADEX.Common.RbctDotPoint2d();
				isSucceeded &= dataAtt.GetPoint2dValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParStartPoint,
					ref startPt);
				isSucceeded &= dataAtt.GetPoint2dValue(Autodesk.SOLRADEX.Formwork.Enums.eRBCX_PAR.eRbcxParLastPoint,
					ref endPt);

				((SynLine)curve).FirstPoint = converter.Point2dToXyz(startPt);
				((SynLine)curve).LastPoint = converter.Point2dToXyz(endPt);
			}
			else if (segType == Autodesk.SOLRADEX.Root.RbctGe.ESegment.Circle)
			{
                // For circle segments the method returns false and the out curve stays null.
                return false;
            }
			else
			{
				return false;
			}

			ret &= isSucceeded;
			return ret;
		}

        public static REXxyz ResolveXyz(REXxyz first, REXxyz second, REXxyz third)
        {
			return null;
        }
    
        /// <summary>
        /// Converts a 2D line or arc segment into a matching sync curve with all end points set;
        /// null input or any other segment type gives null.
        /// </summary>
        public static SynCurve SegmentToCurve(UnitConverter converter, RbctDotSegment2d segment)
        {
			if (segment == null)
				return null;

			if (segment is RbctDotLineSeg2d)
			{
				RbctDotLineSeg2d dotLine = (RbctDotLineSeg2d)segment;
				SynLine synLine = new SynLine();
				synLine.FirstPoint = converter.Point2dToXyz(dotLine.Start);
				synLine.LastPoint = converter.Point2dToXyz(dotLine.End);
				return synLine;
			}
            else if (segment is RbctDotCircArc2d)
            {
                RbctDotCircArc2d dotArc = (RbctDotCircArc2d)segment;
                SynArc synArc = new SynArc();
                synArc.FirstPoint = converter.Point2dToXyz(dotArc.Start);
                synArc.MidPoint = converter.Point2dToXyz(dotArc.Middle);
                synArc.LastPoint = converter.Point2dToXyz(dotArc.End);
                return synArc;
            }
            return null;
        }
    
        /// <summary>
        /// Applies the inverse of the given matrix, so a point the matrix would produce is mapped
        /// back to the matrix's input frame.
        /// </summary>
        public static RbctDotPoint3d PointToLocal(IRbcxDotService service, RbctDotMatrix3d matrix, RbctDotPoint3d point)
        {
			Autodesk.SOLRADEX.Formwork.IRbcxDotObsoleteService dotObsoleteService = service.GetObsoleteService();

			Autodesk.SOLRADEX.Common.RbctDotMatrix3d matrixInv;
			matrixInv = dotObsoleteService.GetInverseMatrix(matrix);

			return point.TransformBy(matrixInv);
        }
    
        /// <summary>
        /// Inverts the matrix once and applies the inverse to every curve, so the output has the
        /// same count and order as the input.
        /// </summary>
        public static List<SynCurve> TransformCurves(IRbcxDotService service, UnitConverter converter, RbctDotMatrix3d matrix, List<SynCurve> curves)
        {
			Autodesk.SOLRADEX.Formwork.IRbcxDotObsoleteService dotObsoleteService = service.GetObsoleteService();

			Autodesk.SOLRADEX.Common.RbctDotMatrix3d matrixInv;
			matrixInv = dotObsoleteService.GetInverseMatrix(matrix);

			// An unsupported curve type becomes a null entry rather than being skipped, keeping
			// indices aligned with the input list.
			List<SynCurve> outCurveList = new List<SynCurve>(curves.Count);
			foreach (SynCurve cur in curves)
			{
				SynCurve synCur = TransformCurve(converter, matrixInv, cur);
				outCurveList.Add(synCur);
			}

			return outCurveList;
        }
    
        /// <summary>
        /// Unlike PointToLocal, this applies the matrix itself, not its inverse.
        /// </summary>
        public static RbctDotPoint3d TransformPoint(RbctDotMatrix3d matrix, RbctDotPoint3d point)
        {
			return point.TransformBy(matrix);
        }
    
        /// <summary>
        /// Each defining point is converted to 3D, transformed and converted back into a new curve,
        /// so the input curve's point properties are not reassigned.
        /// </summary>
        public static SynCurve TransformCurve(UnitConverter converter, RbctDotMatrix3d matrix, SynCurve curve)
        {
			SynCurve outCurve = null;

			if (curve is SynLine)
			{
				SynLine line = (SynLine)curve;

				Autodesk.SOLRADEX.Common.RbctDotPoint3d ptFirst = converter.XyzToPoint3d(line.FirstPoint);
				Autodesk.SOLRADEX.Common.RbctDotPoint3d ptLast = converter.XyzToPoint3d(line.LastPoint);

				Autodesk.SOLRADEX.Common.RbctDotPoint3d ptOutFirst = ptFirst.TransformBy(matrix);
				Autodesk.SOLRADEX.Common.RbctDotPoint3d ptOutLast = ptLast.TransformBy(matrix);

				SynLine outLine = new SynLine();
				outLine.FirstPoint = converter.Point3dToXyz(ptOutFirst);
				outLine.LastPoint = converter.Point3dToXyz(ptOutLast);
				outCurve = outLine;
			}
			else if (curve is SynArc)
			{
				SynArc arc = (SynArc)curve;

				Autodesk.SOLRADEX.Common.RbctDotPoint3d ptFirst = converter.XyzToPoint3d(arc.FirstPoint);
				Autodesk.SOLRADEX.Common.RbctDotPoint3d ptMiddle = converter.XyzToPoint3d(arc.MidPoint);
				Autodesk.SOLRADEX.Common.RbctDotPoint3d ptLast = converter.XyzToPoint3d(arc.LastPoint);

				Autodesk.SOLRADEX.Common.RbctDotPoint3d ptOutFirst = ptFirst.TransformBy(matrix);
				Autodesk.SOLRADEX.Common.RbctDotPoint3d ptOutMiddle = ptMiddle.TransformBy(matrix);
				Autodesk.SOLRADEX.Common.RbctDotPoint3d ptOutLast = ptLast.TransformBy(matrix);

				SynArc outArc = new SynArc();
				outArc.FirstPoint = converter.Point3dToXyz(ptOutFirst);
				outArc.MidPoint = converter.Point3dToXyz(ptOutMiddle);
				outArc.LastPoint = converter.Point3dToXyz(ptOutLast);
				outCurve = outArc;
			}
			else
			{
				// Curves other than lines and arcs give null.
				return null;
			}

			return outCurve;
        }
    
        /// <summary>
        /// C# remainder keeps the sign of the dividend: -450 % 360 is -90, which the adjustment
        /// below turns into 270, and 720 becomes 0.
        /// </summary>
        public static int NormalizeAngle(int angle)
        {
			//Make sure angle is in range of [0,360) degrees.
			int nResult = angle % 360;
			if (nResult < 0)
				nResult = nResult + 360;
			return nResult;
        }
    }
}
