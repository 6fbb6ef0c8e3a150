/*
 * Builds point chains that lead from a described bar or distribution to a tablet stacked beside
 * one of four corners of a boundary. Each side keeps a corner point in fDescrCorners, plus a copy
 * in fDescrPositions moved sideways by TabletShift. Placing a description first pushes that side's
 * corner vertically outward, then builds the chain to a horizontal line at the corner's new
 * height, then pushes the corner again so the next description on that side stacks beyond it. Bar
 * and distribution starts differ, but all of them go through the same chain builder.
 */
using System;
using System.Collections.Generic;

using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;

namespace SOLRADEX.RbcrCommon.Structures {
	public partial class RbcrRnfDescriptionManager : RbcrBaseEntity {
		/// <summary>
		/// Scale is stored here and read back by the Scale getter, which every scaled length below
		/// uses; Initialize sets it to 1.
		/// </summary>
		private double fScale = 0;
		/// <summary>
		/// Backs TabletSpace: the vertical gap between stacked tablets, half of which is also added
		/// once before a side's first tablet.
		/// </summary>
		private double fTableDist = 0;
		/// <summary>
		/// Backs TabletShift: how far each stored position sits horizontally outside its corner, to
		/// the left for left sides and to the right for right sides.
		/// </summary>
		private double fTabletShift = 0;
		/// <summary>
		/// Base arrow length from style preferences, multiplied by Scale and each description's
		/// ArrowMultiplier in _GetDescriptionArrowSide.
		/// </summary>
		private double fArrowSize = 0;

		/// <summary>
		/// Current corner point per side; every placed description moves its side's entry further
		/// up (top sides) or down (bottom sides).
		/// </summary>
		private SortedList<ERbcrSide, RbcrPoint> fDescrCorners = null;
		/// <summary>
		/// Corner points shifted horizontally by TabletShift; _GetAlignedTablet takes its default
		/// chain end from here.
		/// </summary>
		private SortedList<ERbcrSide, RbcrPoint> fDescrPositions = null;
		/// <summary>
		/// Sides that already hold at least one description; a side not in this list gets an extra
		/// half TabletSpace before its first tablet.
		/// </summary>
		private List<ERbcrSide> fAlignedPositionSide = null;

		/// <summary>
		/// The collections are created before the corners are assigned, because the corner setters
		/// write into them; with a null boundary all four corners stay unset and every later
		/// placement returns false.
		/// </summary>
		private bool Initialize(RbcrBoundary bnd) {
			try {
				this.Scale = 1.0;
				this.fArrowSize = RbcrPref.Style.ShapeDescription.ArrowSize;

				this.fDescrCorners = new SortedList<ERbcrSide, RbcrPoint>();
				this.fDescrPositions = new SortedList<ERbcrSide, RbcrPoint>();
				this.fAlignedPositionSide = new List<ERbcrSide>();
				if(null != bnd) {
					// Bottom corners sit at the boundary's Y minimum and top corners at its Y
					// maximum, e.g. Min (0,0) and Max (10,5) give TopLeft (0,5) and BottomRight
					// (10,0).
					this.CornerBottomLeft = bnd.Min;
					this.CornerTopLeft = bnd.Min + new RbcrVector(0, bnd.Dim.Y, 0);
					this.CornerTopRight = bnd.Max;
					this.CornerBottomRight = bnd.Max - new RbcrVector(0, bnd.Dim.Y, 0);
				}
				return true;
			}
			catch {
				RbcrError.Code = ERbcrErrorCode.CanNotCreateObject;
				return false;
			}
		}

		private bool _SetPosition(ERbcrSide side, RbcrPoint p) {
			if(null == p) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try {
				// Only the four corner sides are accepted; any other side returns false without
				// setting an error code.
				if(side != ERbcrSide.BottomLeft && side != ERbcrSide.BottomRight && side != ERbcrSide.TopLeft && side != ERbcrSide.TopRight) {
					return false;
				}

				bool rs = true;

				if(this.fDescrCorners.ContainsKey(side)) {
					rs &= this.fDescrCorners.Remove(side);
				}
				// Replaces the corner, then recomputes the shifted position so both collections
				// stay in step.
				this.fDescrCorners.Add(side, p);

				rs &= this._SetPositionSides(side);

				return rs;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
		private bool _SetPositionSides(ERbcrSide side) {
			try {
				RbcrPoint start;
				if(!this._GetPosition(side, out start)) {
					return false;
				}

				// Left sides move outward to smaller X, right sides to larger X: a corner at X 10
				// with shift 2 gives 8 on the left and 12 on the right.
				if(side == ERbcrSide.BottomLeft || side == ERbcrSide.TopLeft) {
					start.X = start.X - this.TabletShift;
				} else {
					start.X = start.X + this.TabletShift;
				}
				this.fDescrPositions[side] = start;

				return true;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
		/// <summary>
		/// Returns false with a null point when the side has no corner yet.
		/// </summary>
		private bool _GetPosition(ERbcrSide side, out RbcrPoint p) {
			p = null;
			try {
				if(this.fDescrCorners.ContainsKey(side)) {
					p = new RbcrPoint(this.fDescrCorners[side]);
				}
				return null != p;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
		private bool _SetAlignedPosition(ERbcrSide side) {
			try {
				if(side != ERbcrSide.BottomLeft && side != ERbcrSide.BottomRight && side != ERbcrSide.TopLeft && side != ERbcrSide.TopRight) {
					return false;
				}

				// Adding a side twice is a no-op, so the list holds each side at most once.
				if(this.fAlignedPositionSide.Contains(side)) {
					return true;
				} else {
					this.fAlignedPositionSide.Add(side);
				}

				return true;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
		private bool _HasAlignedPosition(ERbcrSide side) {
			try {
				return this.fAlignedPositionSide.Contains(side);
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}

		/// <summary>
		/// A description that is neither a bar nor a distribution gives false without an error
		/// code.
		/// </summary>
		public bool GetPoints(RbcrRnfDescription desc, out RbcrPointArray pta) {
			pta = null;
			if(null == desc) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try {
				if(desc is RbcrRnfDescriptionBar) {
					return this._GetPoints(desc, out pta);
				}
				if(desc is RbcrRnfDescriptionDistribution) {
					return this._GetPointsDistribution(desc, out pta);
				}
				return false;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}

		private bool _GetPoints(RbcrRnfDescription desc, out RbcrPointArray pta) {
			pta = null;
			if(null == desc) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try {
				RbcrRnfBarData barData = new RbcrRnfBarData(desc.Data.ShapeId);
				if(null == barData) {
					RbcrError.Code = ERbcrErrorCode.CanNotReadObjectData;
					return false;
				}
				if(barData.IsRound) {
					return this._GetPointsOnCircle(desc, barData, out pta);
				} else {
					return this._GetPointsOnSegment(desc, barData, out pta);
				}
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}

		private bool _GetPointsOnSegment(RbcrRnfDescription desc, RbcrRnfBarData barData, out RbcrPointArray pta) {
			pta = null;
			if(null == desc || null == barData) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try {
				RbcrPoint p0;
				if(!barData.GetOnSegmentPosition(desc.DataShape.SegmentIndex, desc.DataShape.PositionOnSegment, out p0)) {
					return false;
				}
				RbcrSegment d;
				if(!barData.GetSegment(desc.DataShape.SegmentIndex, out d)) {
					return false;
				}

				if(desc.DataShape.ReverseSide) {
					p0 = p0 + barData.DiameterReal * d.NormalOnPlane(RbcrPlane.XY);
				}

				// The arrow end lies one arrow length from p0 along the segment's XY normal:
				// against the normal normally, along it when reversed, after p0 has first been
				// moved across the bar by its real diameter.
				RbcrPoint p1 = p0 + (desc.DataShape.ReverseSide ? +1 : -1) * this._GetDescriptionArrowSide(desc) * d.NormalOnPlane(RbcrPlane.XY);

				// Only after the chain is built does _Add mark the side and push its corner on for
				// the next description.
				if(this._GetPoints(p0, p1, desc, ERbcrRnfDescriptionType.Bar, ref pta)) {
					return this._Add(desc.DataShape, ERbcrRnfDescriptionType.Bar);
				}

				return false;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
		/// <summary>
		/// The chain is p0 (skipped when BarTrace is set), then the arrow end clipped to the tablet
		/// line, an optional sideways step, a drop onto the tablet line and finally the tablet end.
		/// </summary>
		private bool _GetPoints(RbcrPoint p0, RbcrPoint p1, RbcrRnfDescription desc, ERbcrRnfDescriptionType type, ref RbcrPointArray pta) {
			if(null == p0 || null == p1 || null == desc) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try {
				ERbcrSide side = desc.DataShape.Placement;

				RbcrPointArray points = new RbcrPointArray();
				if(!desc.DataShape.BarTrace) {
					points.Add(p0);
				}

				// pipe line
				RbcrLine dLinePipe = new RbcrLine(p0, p1); // pipe line

				// tablet line
				RbcrLine dLineTablet;
				// This call also moves the side's corner outward, so the returned horizontal line
				// is the new tablet height.
				if(!this._GetTabletLine(p1, side, type, desc.DataShape.StyleIndex, out dLineTablet)) {
					return false;
				}

				// first tablet point (intersection between pipe line and tablet line)
				RbcrPoint p;
				if(RbcrGeom.Intersection(dLineTablet, dLinePipe, out p)) {
					// Its result is ignored: when clipping fails, p1 keeps the arrow end.
					this._GetIntersectPoint(p1, p, desc, out p1);
					points.Add(p1);
				}

				// not aligned tablet point
				if(this._GetNotAlignedTablet(p1, p0, p, desc, out p1)) {
					points.Add(p1);
				}

				// Drops the current end vertically onto the tablet line and adds that point only
				// if it moved by more than EpsylonPoint.
				RbcrLine arrowDirLine = new RbcrLine(p1, RbcrVector.VersorY);
				if(RbcrGeom.Intersection(dLineTablet, arrowDirLine, out p)) {
					if(p1.DistTo(p) > RbcrGeom.EpsylonPoint) {
						p1.Set(p);
						points.Add(p);
					}
				}

				// aligned tablet point
				if(this._GetAlignedTablet(p1, desc, out p1)) {
					points.Add(p1);
				}

				// Callers may pass a pta already holding a start point; the built chain is added
				// after it.
				if(null == pta) {
					pta = new RbcrPointArray();
				}
				pta.Add(points);

				return null != pta;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
		private bool _GetAlignedTablet(RbcrPoint cp, RbcrRnfDescription desc, out RbcrPoint p) {
			p = null;
			try {
				ERbcrSide side = desc.DataShape.Placement;
				// The stored shifted corner already has the tablet's height, because
				// _GetTabletLine updated the corner just before.
				p = this.fDescrPositions[side];

				if(desc.DataShape.LastLengthSet) {
					bool left = side == ERbcrSide.TopLeft || side == ERbcrSide.BottomLeft;
					// With an explicit last length, the end is measured outward from the current
					// point instead: cp.X 20, LastLength 5 gives 15 on a left side and 25 on a
					// right one.
					p.X = cp.X + (left ? -1 : +1) * desc.DataShape.LastLength;
				}

				return null != p;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
		private bool _GetNotAlignedTablet(RbcrPoint cp, RbcrPoint el, RbcrPoint p, RbcrRnfDescription desc, out RbcrPoint np) {
			np = null;
			if(null == cp) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			np = new RbcrPoint(cp);
			if(null == p) {
				return true;
			}

			try {
				ERbcrSide side = desc.DataShape.Placement;

				RbcrVector v0 = new RbcrVector(el, cp).Unit();
				RbcrVector v1 = new RbcrVector(el, p).Unit();
				double dotProduct = v0.dotProduct(v1);

				// A negative dot product means the pipe hit lies on the far side of el from cp, so
				// the chain needs a horizontal step before reaching the tablet.
				if(dotProduct < 0) {
					double dotProductY = v0.dotProduct(new RbcrVector(0, 1, 0));
					double dotProductX = v0.dotProduct(new RbcrVector(1, 0, 0));

					if(Math.Abs(dotProductY) > Math.Abs(dotProductX)) {
						// The step points outward for the side unless the arrow has a clear X
						// component; then its sign flips the direction, e.g. a left side with v0.X
						// -0.3 steps toward +X.
						int sign = (side == ERbcrSide.TopLeft || side == ERbcrSide.BottomLeft ? -1 : +1);
						if(Math.Abs(dotProductX) > RbcrGeom.EpsylonPoint) {
							sign *= Math.Sign(dotProductX);
						}

						np = np + this._GetDescriptionArrowSide(desc) * new RbcrVector(sign, 0, 0);
						this._GetIntersectPoint(np, np, desc, out np);

						return true;
					}
				}

				return false;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}

		private bool _Add(RbcrRnfDescriptionDataShape d, ERbcrRnfDescriptionType type) {
			try {
				// Marking the side first stops the second _SetPosition call from adding the
				// first-tablet half gap again.
				bool rs = this._SetAlignedPosition(d.Placement);
				rs &= this._SetPosition(d.Placement, type, d.StyleIndex);

				return rs;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
		/// <summary>
		/// Limits cp to the side's corner X: np starts as cp and becomes p or a crossing point only
		/// when a check passes; on false it stays cp.
		/// </summary>
		private bool _GetIntersectPoint(RbcrPoint cp, RbcrPoint p, RbcrRnfDescription desc, out RbcrPoint np) {
			np = null;
			if(null == cp || null == p) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			np = new RbcrPoint(cp);

			try {
				ERbcrSide side = desc.DataShape.Placement;

				RbcrPoint p0;
				if(!this._GetPosition(side, out p0)) {
					return false;
				}

				bool left = side == ERbcrSide.BottomLeft || side == ERbcrSide.TopLeft;
				// Reads as (left and p.X >= p0.X) or (not left and p.X <= p0.X), meaning p is on
				// the inner side of the corner's X.
				if(left && p.X >= p0.X || !left && p.X <= p0.X) {
					// Accepts p only when going from cp to p keeps heading toward the corner.
					if(RbcrVector.dotProduct(new RbcrVector(cp, p), new RbcrVector(p, p0)) > RbcrGeom.EpsylonPoint) {
						np.Set(p);
						return true;
					}
					return false;
				}

				RbcrLine dLine;
				if(!this._GetTabletLine(desc, out dLine)) {
					return false;
				}

				RbcrLine odLine = new RbcrLine(cp, p);

				RbcrPoint pi;
				// Otherwise the result is where the line cp–p crosses the vertical line through
				// the corner, taken only if cp also lies outside the corner's X.
				if(!RbcrGeom.Intersection(odLine, dLine, out pi)) {
					return false;
				}

				if(left && !(cp.X < p0.X)) {
					return false;
				}
				if(!left && !(cp.X > p0.X)) {
					return false;
				}

				np.Set(pi);
				return true;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
	}
}
