/*
 * Defines a bar that is drawn as a copy of a host shape and then moved ("pulled") to one side of a
 * border, with a description tablet attached. The constructor builds the description data from the
 * bar's Id and the given position, and starts the border as a copy of the bar's own boundary. Draw
 * first runs the base drawing. It then writes the description attributes in the editor and closes
 * it. Next it computes the offset from Side, Distance, Border and Boundary, moves the object by
 * that offset, and finally calls Update and SetBoundary. When segments are written, Offset is also
 * added to the local coordinate origin, and a closed stirrup with ShiftEnd set has its last
 * segment turned before the base writes it.
 */
using System;
using Autodesk.SOLRADEX.Reinforcement;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Types;

namespace SOLRADEX.RbcrCommon.Structures
{
    public class RbcrRnfPullBar : RbcrRnfBar
    {
        /// <summary>
        /// Bar type as it stood right after the base constructor ran; DrawSetSegmentsAndCovers
        /// checks it for Stirrup before calling ShiftEndStirrup.
        /// </summary>
        protected ERbcrBar ObjShapeBarType;
        /// <summary>
        /// Description settings; ShapeId is this bar's Id and is written as the pulled-shape host
        /// pointer in DrawSetDescription.
        /// </summary>
        protected RbcrRnfDescriptionData ObjDescData;
        /// <summary>
        /// Side used by CalculateDescriptionInsertPoint; it starts as Bottom, and every value other
        /// than Right, Top and Left is placed like Bottom.
        /// </summary>
        protected ERbcrSide ObjDescPos;

        /// <summary>
        /// Move vector filled by CalculateOffset during Draw; it stays Zero while Side is Null.
        /// </summary>
        protected RbcrVector ObjOffset;
        protected bool ObjShiftEnd;

        /// <summary>
        /// Direction of the move; Null means DrawOffset leaves the bar where it is.
        /// </summary>
        protected ERbcrSide ObjPullSide;
        protected double ObjPullDistance;
        protected RbcrBoundary ObjBorder;

        /// <summary>
        /// pos goes into Description.Position; if initialization fails, the constructor throws
        /// RbcrException carrying RbcrError.Code.
        /// </summary>
        public RbcrRnfPullBar(Int32 barid, Int32 pos)
            : base(barid)
        {
            if (!InitializeProperties(pos)) { throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), RbcrTxt.CouldNotBeInitialized(), RbcrError.Code); }
        }
        /// <summary>
        /// Any exception sets CanNotCreateObject and returns false, which makes the constructor
        /// throw.
        /// </summary>
        private Boolean InitializeProperties(Int32 pos)
        {
            try
            {
                ObjShapeBarType = ObjBarType;
                ObjRnfType = eRBCR_OBJ.eRBCR_OBJ_RBCR_SHAPE_PULLED_BAR;
                ObjDescData = new RbcrRnfDescriptionData();
                ObjDescData.ShapeId = Id;
                ObjDescData.Position = pos;
                ObjDescData.PositionCount = false;
                ObjDescData.HaveSegmentDescription = true;

                ObjDescPos = ERbcrSide.Bottom;
                ObjOffset = RbcrVector.Zero;
                ObjShiftEnd = false;

                ObjPullSide = ERbcrSide.Null;
                ObjPullDistance = 0.0;
                // Until Border is set, the border equals the bar's own extents. For example, with
                // Side Right and Distance 10, the X offset is 10 plus the bar's width, which lands
                // the bar 10 units to the right of where it started.
                ObjBorder = new RbcrBoundary(base.Boundary.Min, base.Boundary.Max);
                return true;
            }
            catch
            { RbcrError.Code = ERbcrErrorCode.CanNotCreateObject; return false; }
        }

        static RbcrRnfPullBar() { }
        #region Draw

        /// <summary>
        /// Each step is combined with &amp;=, so a failing step does not stop the later ones but
        /// makes the result false. If the base Draw fails or the editor does not open, nothing is
        /// moved and false is returned.
        /// </summary>
        public override bool Draw()
        {
            IRbcrDotDbEditor ed = null;
            try
            {
                Boolean ret = true;
                if (base.Draw() && OpenInRbcrEd(out ed, ObjRnfType, Id, true))
                {
                    ret &= DrawSetDescription(ed, ed.GetData());
                    ret &= ed.RefreshObject();
                    ret &= ed.RefreshEntity();
                    // The editor is closed before DrawOffset moves the object by Id through
                    // RbcrSys.Move.
                    ed.Close(); ret &= DrawOffset();
                    Update();
                    ret &= SetBoundary();
                }
                else { ret = false; }
                if (null != ed) { ed.Close(); }
                return ret;
            }
            catch (Exception e) { if (null != ed) { ed.Close(); } throw new RbcrException(System.Reflection.MethodBase.GetCurrentMethod(), e, RbcrError.Code); }
        }



        /// <summary>
        /// A Null side returns true with ObjOffset untouched; any exception while computing or
        /// moving yields false.
        /// </summary>
        private Boolean DrawOffset()
        {
            if (ERbcrSide.Null == Side) { return true; }
            try
            {
                if (!CalculateOffset(out ObjOffset)) { return false; }
                return RbcrSys.Move.MoveObject(Id, Offset);
            }
            catch { return false; }
        }

        /// <summary>
        /// For each of the eight sides, the outward component is Distance plus the span from the
        /// bar's near edge to the border's far edge. Example for Bottom: Distance 20,
        /// Boundary.Max.Y 500 and Border.Min.Y 0 give Y = -(20 + 500 - 0) = -520, so the bar's top
        /// ends 20 below the border. The diagonal sides combine both axis terms, Z is always 0, and
        /// any other side returns false with Zero.
        /// </summary>
        private Boolean CalculateOffset(out RbcrVector ov)
        {
            ov = RbcrVector.Zero;
            // Need border and shape boundaries
            if (Side == ERbcrSide.Bottom)
            { ov = new RbcrVector(0.0, -(Distance + Boundary.Max.Y - Border.Min.Y), 0.0); }
            else if (Side == ERbcrSide.BottomRight)
            { ov = new RbcrVector(Distance + Border.Max.X - Boundary.Min.X, -(Distance + Boundary.Max.Y - Border.Min.Y), 0.0); }
            else if (Side == ERbcrSide.Right)
            { ov = new RbcrVector(Distance + Border.Max.X - Boundary.Min.X, 0.0, 0.0); }
            else if (Side == ERbcrSide.TopRight)
            { ov = new RbcrVector(Distance + Border.Max.X - Boundary.Min.X, Distance + Border.Max.Y - Boundary.Min.Y, 0.0); }
            else if (Side == ERbcrSide.Top)
            { ov = new RbcrVector(0.0, Distance + Border.Max.Y - Boundary.Min.Y, 0.0); }
            else if (Side == ERbcrSide.TopLeft)
            { ov = new RbcrVector(-(Distance + Boundary.Max.X - Border.Min.X), Distance + Border.Max.Y - Boundary.Min.Y, 0.0); }
            else if (Side == ERbcrSide.Left)
            { ov = new RbcrVector(-(Distance + Boundary.Max.X - Border.Min.X), 0.0, 0.0); }
            else if (Side == ERbcrSide.BottomLeft)
            { ov = new RbcrVector(-(Distance + Boundary.Max.X - Border.Min.X), -(Distance + Boundary.Max.Y - Border.Min.Y), 0.0); }
            else { return false; }

            return null != ov;
        }

        /// <summary>
        /// The segment-description flag, the host pointer and the description flag are written
        /// first. When HaveDescription is false, the method stops there and returns their combined
        /// result. Otherwise the tablet and text point are placed when an insert point can be
        /// computed, and the description data is written in either case.
        /// </summary>
        private Boolean DrawSetDescription(IRbcrDotDbEditor ed, IRbcrDotData data)
        {
            if (null == ed ||
                null == data)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
                Boolean ret = ED_SetDescriptionBySegment(data, Description.HaveSegmentDescription);
                ret &= ED_SetHardPointer(data, eRBCR_ATT.eRBCR_ATT_PULLED_SHAPE_HOST_ID, Description.ShapeId);
                ret &= ED_SetDescription(data, Description.HaveDescription);
                if (!Description.HaveDescription) { return ret; }

                RbcrPoint drawpt;
                if (CalculateDescriptionInsertPoint(out drawpt))
                {
                    ret &= ED_SetDescriptionTablet(data, drawpt);
                    ret &= ED_SetDescriptionTabletPosition(data, Description.TextPlacementIndex, Description.TabletAngle);
                    // The text point lies 0.75 tablet sizes from the tablet along TabletAngle; for
                    // example, TabletSize 10 and angle 0 put it 7.5 units along +X.
                    drawpt = drawpt + 0.75 * RbcrPref.Style.PulledShapeDescription.TabletSize * new RbcrVector(System.Math.Cos(Description.TabletAngle), System.Math.Sin(Description.TabletAngle), 0.0);
                    ret &= ED_SetDescriptionPoint(data, drawpt, Description.TabletAngle);
                }
                ret &= ED_SetDescriptionData(data, Description);
                return ret;
            }
            catch { return false; }

        }
        /// <summary>
        /// The tablet size is at least 1.5 times the text size; for example, TabletSize 3 and
        /// TextSize 2.5 give max(3, 3.75) = 3.75. Right and Top move the point out by the tablet
        /// plus the text size and distance, while Left and the default (Bottom) move it by the
        /// tablet size only. Z is taken from Mid for Right and Left, from Max for Top, and from Min
        /// otherwise.
        /// </summary>
        private Boolean CalculateDescriptionInsertPoint(out RbcrPoint insert)
        {
            insert = RbcrPoint.Zero;
            try
            {
                double tabletsiz = System.Math.Max(RbcrPref.Style.PulledShapeDescription.TabletSize, 1.50 * RbcrPref.Style.PulledShapeDescription.TextSize);
                double textsiz = RbcrPref.Style.PulledShapeDescription.TextSize + RbcrPref.Style.PulledShapeDescription.TextDistance;

                switch (DescriptionPosition)
                {
                    case ERbcrSide.Right:
                        insert = new RbcrPoint(Boundary.Max.X + tabletsiz + textsiz, Boundary.Mid.Y, Boundary.Mid.Z);
                        break;
                    case ERbcrSide.Top:
                        insert = new RbcrPoint(Boundary.Mid.X, Boundary.Max.Y + tabletsiz + textsiz, Boundary.Max.Z);
                        break;
                    case ERbcrSide.Left:
                        insert = new RbcrPoint(Boundary.Min.X - tabletsiz, Boundary.Mid.Y, Boundary.Mid.Z);
                        break;
                    default:
                        insert = new RbcrPoint(Boundary.Mid.X, Boundary.Min.Y - tabletsiz, Boundary.Min.Z);
                        break;
                }
                return null != insert;
            }
            catch { return false; }
        }
        #endregion
        #region Properties
        public RbcrVector Offset
        {
            get { return ObjOffset; }
            // A null value is ignored; otherwise a new vector is built from the value.
            set
            {
                if (null != value)
                {
                    ObjOffset = new RbcrVector(value);
                }
            }
        }


        public Boolean ShiftEnd
        {
            get { return ObjShiftEnd; }
            set { ObjShiftEnd = value; }
        }
        public ERbcrSide Side
        {
            get { return ObjPullSide; }
            set { ObjPullSide = value; }
        }

        public Double Distance
        {
            get { return ObjPullDistance; }
            set { ObjPullDistance = value; }
        }

        public RbcrBoundary Border
        {
            get { return ObjBorder; }
            // A null value is ignored; otherwise a new boundary is built from the value's Min and
            // Max.
            set
            {
                if (null != value)
                {
                    ObjBorder = new RbcrBoundary(value.Min, value.Max);
                }
            }
        }

        public RbcrRnfDescriptionData Description
        {
            get { return ObjDescData; }
            set { ObjDescData = value; }
        }

        public ERbcrSide DescriptionPosition
        {
            get { return ObjDescPos; }
            set { ObjDescPos = value; }
        }
        #endregion
        #region Draw

        /// <summary>
        /// Replaces the inherited step with a plain argument check: a null editor or data sets
        /// ParameterNull.
        /// </summary>
        protected override Boolean DrawBarInitialize(IRbcrDotDbEditor ed, IRbcrDotData data)
        {
            if (null == ed || null == data) { RbcrError.Code = ERbcrErrorCode.ParameterNull; return false; }
            return true;
        }
        /// <summary>
        /// After the base finalize, the entity display is written to the entity data and both
        /// object and entity are refreshed; all results are combined.
        /// </summary>
        protected override Boolean DrawBarFinalize(IRbcrDotDbEditor ed, IRbcrDotData data)
        {
            Boolean ret = base.DrawBarFinalize(ed, data);
            IRbcrDotData edata = ed.GetEntityData();
            ret &= ED_SetEntityDisplay(edata);
            ret &= ed.RefreshObject();
            ret &= ed.RefreshEntity();
            return ret;
        }

        /// <summary>
        /// TransformPoints(false) runs before the segment writes and TransformPoints(true) after
        /// them, so the points are bracketed by the pair. The LCS origin is shifted by Offset. A
        /// round bar writes its round points with the first cover flag; any other bar may have its
        /// end shifted before the base writes its segments.
        /// </summary>
        protected override Boolean DrawSetSegmentsAndCovers(IRbcrDotDbEditor ed, IRbcrDotData data)
        {
            if (null == data)
            {
                RbcrError.Code = ERbcrErrorCode.ParameterNull;
                return false;
            }
            try
            {
                Boolean ret = ED_SetBarLcs(data, ObjLcsOrigin + Offset, ObjLcsVector);
                ret &= TransformPoints(false);
                if (IsRound)
                {
                    ret &= ED_SetStirrupType(data, ERbcrStirrup.Round);
                    ret &= ED_SetStirrupRoundPoints(data, Points, ObjCover, ObjHaveCoverSegment[0]);
                    ED_SetStirrupRoundLap(data, ObjLap);
                }
                else
                {
                    if (ObjShapeBarType == ERbcrBar.Stirrup && ShiftEnd)
                    { ShiftEndStirrup(); }
                    ret &= base.DrawSetSegmentsAndCovers(ed, data);
                }
                ret &= TransformPoints(true);
                return ret;
            }
            catch { return false; }

        }
        /// <summary>
        /// Acts only on a closed point list whose last segment, from Points[Count-2] to
        /// Points[Count-1], has non-zero length. That segment's end is turned about its start
        /// around Z by an angle taken from the 135 hook length for this steel and diameter.
        /// Exceptions are swallowed.
        /// </summary>
        private void ShiftEndStirrup()
        {
            try
            {
                // The list counts as closed when its first and last points lie within EpsylonPoint
                // of each other.
                if ((Points[0].DistTo(Points[Points.Count - 1] as RbcrPoint) > RbcrGeom.EpsylonPoint))
                { return; }

                // With 5 points, size is 3 and the segment runs from point 3 to point 4.
                Int32 size = Points.Count - 2;
                RbcrSegment ss = new RbcrSegment(Points[size], Points[size + 1]);
                if (ss.Len < RbcrGeom.EpsylonPoint)
                { return; }
                double hook = 0.0;
                if (RbcrData.Bars.GetHookLength(Steel, DiameterLabel, "135", true, out hook))
                {
                    // The last segment is turned by asin(3 * hook / length). For example, hook 50
                    // and length 300 give asin(0.5), about 0.524 rad. When 3 * hook is longer than
                    // the segment, the angle is NaN and the segment is left as it is.
                    double ang = System.Math.Asin(3.0 * hook / ss.Len);
                    if (double.IsNaN(ang)) { return; }
                    ss.Rotate(ERbcrAxis.Z, ss.Start, ang);
                    ObjPoints[size + 1] = ss.End;
                    // For an arc segment, the arc point stored under key size is turned by the
                    // same angle and stored again under that key.
                    if (IsArcwise(size))
                    {
                        ss = new RbcrSegment(Points[size], ObjPointsArc[size]);
                        ss.Rotate(ERbcrAxis.Z, ss.Start, ang);
                        ObjPointsArc.Remove(size);
                        ObjPointsArc.Add(size, ss.End);
                    }
                }
            }
            catch { }
        }
        #endregion
    }
}
