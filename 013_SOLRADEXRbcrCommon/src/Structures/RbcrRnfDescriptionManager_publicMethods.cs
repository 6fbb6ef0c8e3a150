/*
 * Builds and configures the description manager: its constructors, the stacking distances between
 * tablets, the two tablet lines, the corner-moving steps, and the start points for round bars and
 * distributions. Every description type ends in the shared chain builder with an arrow length
 * derived from Scale. TabletShift and the corner properties feed the per-side collections kept by
 * the other part of the class. The constructor throws when initialization fails, rather than
 * returning a half-built object.
 */
using System;

using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;

namespace SOLRADEX.RbcrCommon.Structures {
	public partial class RbcrRnfDescriptionManager : RbcrBaseEntity {
		public RbcrRnfDescriptionManager() : this(null) { }
		public RbcrRnfDescriptionManager(RbcrBoundary bnd) {
			if(!this.Initialize(bnd)) {
				// Initialize reports failure through RbcrError.Code, which is passed into the
				// exception.
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), RbcrTxt.CanNotBuildObject, RbcrError.Code);
			}
		}

		public double GetLinesDistance(ERbcrRnfDescriptionType type) {
			// Passes index -1 through to the indexed distribution preferences.
			return this.GetLinesDistance(type, -1);
		}
		/// <summary>
		/// The height of one description line is the largest of tablet, shape and text height,
		/// times Scale. Example: tablet 5, shape 4 plus two 2-unit texts = 8, text 2 + gap 1 = 3,
		/// giving 8 at scale 1.
		/// </summary>
		public double GetLinesDistance(ERbcrRnfDescriptionType type, int index) {
			try {
				double dTablet = 0;
				double dShape = 0;
				double dText = 0;
				if(type == ERbcrRnfDescriptionType.Bar) {
					dTablet = RbcrPref.Style.ShapeDescription.TabletSize;
					if(RbcrPref.Style.ShapeDescription.isShape) {
						dShape = RbcrPref.Style.ShapeDescription.ShapeSize;
						if(RbcrPref.Style.ShapeDescription.isShapeDim) {
							dShape = dShape + 2 * RbcrPref.Style.ShapeDescription.TextSize;
						}
					}
					dText = RbcrPref.Style.ShapeDescription.TextSize + RbcrPref.Style.ShapeDescription.TextDistance;
				} else {
					dTablet = RbcrPref.Style.DistributionDescription.TabletSize(index);
					dText = RbcrPref.Style.DistributionDescription.TextSize(index) + RbcrPref.Style.DistributionDescription.TextDistance(index);
				}
				return this.Scale * Math.Max(Math.Max(dShape, dTablet), dText);
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
		private bool _GetTabletLine(RbcrRnfDescription desc, out RbcrLine dLine) {
			dLine = null;
			if(null == desc) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try {
				ERbcrSide side = desc.DataShape.Placement;

				RbcrPoint p;
				if(this._GetPosition(side, out p)) {
					// The vertical line through the corner, which _GetIntersectPoint uses as the
					// horizontal limit of a chain.
					dLine = new RbcrLine(p, RbcrVector.VersorY);
				}

				return null != dLine;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
		private bool _GetTabletLine(RbcrPoint dp, ERbcrSide side, ERbcrRnfDescriptionType type, int index, out RbcrLine dLine) {
			dLine = null;
			if(null == dp) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try {
				// Moves the corner before building the line, so every call changes the manager's
				// state even when it is used only to obtain the line.
				if(!this._SetPosition(side, dp, type, index)) {
					return false;
				}

				RbcrPoint p;
				if(this._GetPosition(side, out p)) {
					dLine = new RbcrLine(p, RbcrVector.VersorX);
				}

				return null != dLine;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
		private bool _SetPosition(ERbcrSide side, ERbcrRnfDescriptionType type, int index) {
			try {
				RbcrPoint p;
				if(this._GetPosition(side, out p)) {
					// Passes the current corner as the minimum, so for non-negative spacing the
					// clamp below never applies and the corner simply moves one half step on.
					return this._SetPosition(side, this.fDescrCorners[side], type, index);
				}

				return false;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
		private bool _SetPosition(ERbcrSide side, RbcrPoint dp, ERbcrRnfDescriptionType type, int index) {
			if(null == dp) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try {
				RbcrPoint p;
				if(!this._GetPosition(side, out p)) {
					return false;
				}

				// get description distance
				double dWidthDescription = this.GetLinesDistance(type, index);

				// Top corners move up and bottom corners move down by half the space plus half the
				// description height. Example: corner Y 100, space 4, height 6, first tablet gives
				// 100 + 2 + 5 = 107. _Add then moves it to 112, so the next tablet's line is at
				// 117.
				if(side == ERbcrSide.TopLeft || side == ERbcrSide.TopRight) {
					if(!this._HasAlignedPosition(side)) {
						p.Y = p.Y + 0.5 * this.TabletSpace;
					}
					p.Y = p.Y + 0.5 * (this.TabletSpace + dWidthDescription);

					// check if tablet height is greater than pipe height
					if(dp.Y > p.Y) {
						p.Y = dp.Y;
					}
				} else {
					if(!this._HasAlignedPosition(side)) {
						p.Y = p.Y - 0.5 * this.TabletSpace;
					}
					p.Y = p.Y - 0.5 * (this.TabletSpace + dWidthDescription);

					if(dp.Y < p.Y) {
						p.Y = dp.Y;
					}
				}

				return this._SetPosition(side, p);
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}

		private bool _GetPointsOnCircle(RbcrRnfDescription desc, RbcrRnfBarData barData, out RbcrPointArray pta) {
			pta = null;
			if(null == desc || null == barData) {
				RbcrError.Code = ERbcrErrorCode.ParameterNull;
				return false;
			}

			try {
				double angle = desc.DataShape.AngleOnSegment;

				RbcrPoint p0;
				if(!barData.GetOnCirclePosition(angle, out p0)) {
					return false;
				}

				// Radial unit direction at the angle, e.g. angle 0 gives (1, 0, 0).
				RbcrVector d = new RbcrVector(Math.Cos(angle), Math.Sin(angle), 0);

				if(desc.DataShape.ReverseSide) {
					// When reversed, the start moves back across the section by the diameter and
					// the arrow then points inward instead of outward.
					p0 = p0 - barData.Diameter * d;
				}

				RbcrPoint p1 = p0 + (desc.DataShape.ReverseSide ? -1 : +1) * this._GetDescriptionArrowSide(desc) * d;

				if(this._GetPoints(p0, p1, desc, ERbcrRnfDescriptionType.Bar, ref pta)) {
					return this._Add(desc.DataShape, ERbcrRnfDescriptionType.Bar);
				}

				return false;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}

		private bool _GetPointsDistribution(RbcrRnfDescription desc, out RbcrPointArray pta) {
			pta = null;
			try {
				// The points type is tested before the general distribution type, so a description
				// matching both takes the points path.
				if(desc is RbcrRnfDescriptionDistributionPoints) {
					return this._GetPointsDistributionPoints(desc, out pta);
				}
				if(desc is RbcrRnfDescriptionDistribution) {
					return this._GetPointsDistributionLinear(desc, out pta);
				}
				return false;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
		private bool _GetPointsDistributionLinear(RbcrRnfDescription desc, out RbcrPointArray pta) {
			pta = null;

			try {
				RbcrRnfDistributionLinearData distributionData = new RbcrRnfDistributionLinearData(desc.Data.ShapeId);
				if(null == distributionData) {
					RbcrError.Code = ERbcrErrorCode.CanNotReadObjectData;
					return false;
				}

				RbcrVector d;
				distributionData.GetVector(out d);

				// The start point sits FirstDistance off the line along the XY normal, on the side
				// chosen by ReverseSide, unless an explicit FirstPoint is given.
				RbcrVector v = (desc.DataShape.ReverseSide ? +1 : -1) * desc.DataShape.FirstDistance * d.NormalOnPlane(RbcrPlane.XY);
				RbcrPoint p = null;
				if(null == desc.DataShape.FirstPoint) {
					distributionData.GetOnLinePosition(desc.DataShape.PositionOnSegment, out p);
					p = p + v;
				} else {
					p = new RbcrPoint(desc.DataShape.FirstPoint);
				}

				pta = new RbcrPointArray();
				pta.Add(p);

				// A first length below EpsylonPoint is replaced by 1 mm in work units and written
				// back into the description, so later calls see the new value.
				if(desc.DataShape.FirstLength < RbcrGeom.EpsylonPoint) {
					desc.DataShape.FirstLength = RbcrConvert.FromTo(1.0, ERbcrUnit.MM, RbcrPref.Units.Work);
				}
				v = (desc.DataShape.ReverseSide ? +1 : -1) * desc.DataShape.FirstLength * d.NormalOnPlane(RbcrPlane.XY);
				RbcrPoint p1 = p + v;

				if(this._GetPoints(p, p1, desc, ERbcrRnfDescriptionType.Distribution, ref pta)) {
					return this._Add(desc.DataShape, ERbcrRnfDescriptionType.Distribution);
				}

				return false;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}
		private bool _GetPointsDistributionPoints(RbcrRnfDescription desc, out RbcrPointArray pta) {
			pta = null;
			try {
				// get distribution data of shape
				RbcrRnfDistributionPointData pointData = new RbcrRnfDistributionPointData(desc.Data.ShapeId);
				if(null == pointData) {
					RbcrError.Code = ERbcrErrorCode.CanNotReadObjectData;
					return false;
				}

				RbcrVector v = null;
				if(null == desc.DataShape.FirstVector) {
					// Without a given vector, the direction comes from the placement side; the
					// result is scaled by FirstLength, which is not defaulted here, so a zero
					// length makes p1 equal p.
					v = RbcrVector.dirXY(desc.DataShape.Placement);
				} else {
					v = desc.DataShape.FirstVector.Unit();
				}
				v = v * ((desc.DataShape.ReverseSide ? -1 : +1) * desc.DataShape.FirstLength);

				RbcrPoint p = null;
				if(null == desc.DataShape.FirstPoint) {
					p = pointData.Points.Center();
				} else {
					p = new RbcrPoint(desc.DataShape.FirstPoint);
				}

				pta = new RbcrPointArray();
				pta.Add(p);

				RbcrPoint p1 = p + v;

				if(this._GetPoints(p, p1, desc, ERbcrRnfDescriptionType.Distribution, ref pta)) {
					return this._Add(desc.DataShape, ERbcrRnfDescriptionType.Distribution);
				}

				return false;
			}
			catch(Exception ex) {
				throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), ex);
			}
		}

		private double _GetDescriptionArrowSide(RbcrRnfDescription desc) {
			try {
				// Example: Scale 1, multiplier 2, base size 3 gives 6; any exception while reading
				// these values yields 0.
				return this.Scale * desc.DataShape.ArrowMultiplier * this.fArrowSize;
			}
			catch {
				return 0;
			}
		}

		public double TabletSpace {
			get {
				return this.fTableDist;
			}
			set {
				this.fTableDist = value;
			}
		}
		public double TabletShift {
			get {
				return this.fTabletShift;
			}
			set {
				// Recomputes the shifted position of every corner present, so a new shift applies
				// at once to the stored positions.
				this.fTabletShift = value;

				for(int i = 0; i < this.fDescrCorners.Keys.Count; i++) {
					this._SetPositionSides(this.fDescrCorners.Keys[i]);
				}
			}
		}
		public double Scale {
			get {
				return this.fScale;
			}
			set {
				this.fScale = value;
			}
		}

		public RbcrPoint CornerBottomLeft {
			get {
				RbcrPoint rs;
				// Returns null when this corner was never set, for example after building without
				// a boundary.
				this._GetPosition(ERbcrSide.BottomLeft, out rs);
				return rs;
			}
			set {
				// A null value only sets the error code and keeps the old corner; the result is
				// not reported.
				this._SetPosition(ERbcrSide.BottomLeft, value);
			}
		}
		public RbcrPoint CornerBottomRight {
			get {
				RbcrPoint rs;
				this._GetPosition(ERbcrSide.BottomRight, out rs);
				return rs;
			}
			set {
				this._SetPosition(ERbcrSide.BottomRight, value);
			}
		}
		public RbcrPoint CornerTopLeft {
			get {
				RbcrPoint rs;
				this._GetPosition(ERbcrSide.TopLeft, out rs);
				return rs;
			}
			set {
				this._SetPosition(ERbcrSide.TopLeft, value);
			}
		}
		public RbcrPoint CornerTopRight {
			get {
				RbcrPoint rs;
				this._GetPosition(ERbcrSide.TopRight, out rs);
				return rs;
			}
			set {
				this._SetPosition(ERbcrSide.TopRight, value);
			}
		}
	}
}
