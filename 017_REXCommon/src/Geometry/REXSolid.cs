using System.Collections.Generic;

namespace REX.Common.Geometry
{
    using Math = System.Math;

    /// <summary>
    /// A segment of a contour, in the contour's local coordinates.
    /// </summary>
    public abstract class ContourElem
    {
        public EContElemType ElemType;
        public REXxyz Start;
        public REXxyz End;

        /// <summary>
        /// The points of the segment in order: its start, for an arc the point on it, and with
        /// WithEnd its end.
        /// </summary>
        public virtual List<REXxyz> GetPointList(bool WithEnd)
        {
            List<REXxyz> points = new List<REXxyz>();
            points.Add(new REXxyz(Start));
            if (WithEnd && End != null)
                points.Add(new REXxyz(End));
            return points;
        }
    }

    public class ContourLine : ContourElem
    {
        public ContourLine(REXxyz Start, REXxyz End)
        {
            ElemType = EContElemType.Line;
            this.Start = Start;
            this.End = End;
        }
    }

    /// <summary>An arc through three points.</summary>
    public class ContourArc : ContourElem
    {
        public REXxyz PointOnArc;

        public ContourArc(REXxyz Start, REXxyz End, REXxyz PointOnArc)
        {
            ElemType = EContElemType.Arc;
            this.Start = Start;
            this.End = End;
            this.PointOnArc = PointOnArc;
        }

        /// <summary>
        /// The point of the arc halfway between its ends (in the contour's plane).
        /// </summary>
        public override List<REXxyz> GetPointList(bool WithEnd)
        {
            List<REXxyz> points = new List<REXxyz>();
            points.Add(new REXxyz(Start));
            points.Add(new REXxyz(PointOnArc));
            if (WithEnd)
                points.Add(new REXxyz(End));
            return points;
        }

        public REXxyz GetMiddlePoint()
        {
            // Centre of the circle through the three points, in the XY plane of the contour.
            double ax = Start.x, ay = Start.y, bx = PointOnArc.x, by = PointOnArc.y, cx = End.x, cy = End.y;
            double d = 2 * (ax * (by - cy) + bx * (cy - ay) + cx * (ay - by));
            if (Math.Abs(d) < 1e-12)
                return PointOnArc;
            double ux = ((ax * ax + ay * ay) * (by - cy) + (bx * bx + by * by) * (cy - ay) + (cx * cx + cy * cy) * (ay - by)) / d;
            double uy = ((ax * ax + ay * ay) * (cx - bx) + (bx * bx + by * by) * (ax - cx) + (cx * cx + cy * cy) * (bx - ax)) / d;
            double r = Math.Sqrt((ax - ux) * (ax - ux) + (ay - uy) * (ay - uy));
            double a0 = Math.Atan2(ay - uy, ax - ux);
            double a1 = Math.Atan2(by - uy, bx - ux);
            double a2 = Math.Atan2(cy - uy, cx - ux);
            // Sweep from start to end that passes the point on the arc.
            double sweep = Normalize(a2 - a0);
            if (Normalize(a1 - a0) > sweep)
                sweep -= 2 * Math.PI;
            double mid = a0 + sweep / 2;
            return new REXxyz(ux + r * Math.Cos(mid), uy + r * Math.Sin(mid), (Start.z + End.z) / 2);
        }

        private static double Normalize(double angle)
        {
            while (angle < 0) angle += 2 * Math.PI;
            while (angle >= 2 * Math.PI) angle -= 2 * Math.PI;
            return angle;
        }
    }

    /// <summary>A full circle around Start.</summary>
    public class ContourCircle : ContourElem
    {
        public double R;

        public ContourCircle(REXxyz Centre, double R)
        {
            ElemType = EContElemType.Circle;
            Start = Centre;
            End = Centre;
            this.R = R;
        }
    }

    /// <summary>
    /// A planar contour: its local system (Location, DirX, DirY, Normal) and its segments, drawn
    /// from a current point.
    /// </summary>
    public class REXContour
    {
        public REXxyz Location = new REXxyz(0, 0, 0);
        public REXxyz DirX = new REXxyz(1, 0, 0);
        public REXxyz DirY = new REXxyz(0, 1, 0);
        public REXxyz Normal = new REXxyz(0, 0, 1);
        public List<ContourElem> ElemList = new List<ContourElem>();
        /// <summary>The point the next segment starts at (local).</summary>
        public REXxyz Current = new REXxyz(0, 0, 0);

        /// <summary>
        /// Scales the location and the segments (the axes stay unit vectors).
        /// </summary>
        public void Scale(double Factor)
        {
            Location = Location * Factor;
            Current = Current * Factor;
            foreach (ContourElem elem in ElemList)
            {
                elem.Start = elem.Start * Factor;
                elem.End = elem.End * Factor;
                ContourArc arc = elem as ContourArc;
                if (arc != null)
                    arc.PointOnArc = arc.PointOnArc * Factor;
                ContourCircle circle = elem as ContourCircle;
                if (circle != null)
                    circle.R *= Factor;
            }
        }

        /// <summary>
        /// A local point in global coordinates.
        /// </summary>
        public REXxyz GetGlobalPoint(REXxyz Local)
        {
            return new REXxyz(
                Location.x + Local.x * DirX.x + Local.y * DirY.x + Local.z * Normal.x,
                Location.y + Local.x * DirX.y + Local.y * DirY.y + Local.z * Normal.y,
                Location.z + Local.x * DirX.z + Local.y * DirY.z + Local.z * Normal.z);
        }
    }

    /// <summary>
    /// Description of a solid, built contour by contour (StartContour, then LineTo, ArcTo,
    /// Circle ...), to be made into a host element later.
    /// </summary>
    public abstract class REXSolid
    {
        public string Name = "";
        public string Material = "";
        /// <summary>Whether the solid is cut from its parent instead of added.</summary>
        public bool Hole;
        /// <summary>The compound this solid belongs to.</summary>
        public REXSolid Parent;
        /// <summary>The host element made from the description.</summary>
        public object Element;

        public abstract ESolidType SolidType { get; }

        /// <summary>Sets the material of the solid (and of the solids of a compound).</summary>
        public virtual void SetMaterial(string Material)
        {
            this.Material = Material ?? "";
        }

        /// <summary>
        /// Scales the description by a factor (e.g. a unit change): contour locations, points and
        /// radii, and the sizes of derived solids.
        /// </summary>
        public virtual void Recalculate(double Scale)
        {
            foreach (REXContour contour in Contours)
                contour.Scale(Scale);
        }

        /// <summary>The contours the solid is made of.</summary>
        protected abstract IEnumerable<REXContour> Contours { get; }

        /// <summary>The contour that drawing calls go to.</summary>
        protected abstract REXContour CurrentContour { get; set; }

        /// <summary>
        /// Starts the current contour at Location in the plane of Normal; its axes are any
        /// orthogonal pair of that plane.
        /// </summary>
        public void StartContour(REXxyz Location, REXxyz Normal)
        {
            TransformDbl axes = REXGeomUtilityBase.GetAnyTransformOfPlane(Location.getDblArray(), REXGeomUtilityBase.UnitVector(Normal.getDblArray()));
            StartContour(Location, new REXxyz(0, 0, 0), new REXxyz(axes.BasisX), new REXxyz(axes.BasisY), new REXxyz(axes.BasisZ));
        }

        /// <summary>
        /// Starts the current contour at Location, first point Start (local), in the plane of
        /// Normal.
        /// </summary>
        public void StartContour(REXxyz Location, REXxyz Start, REXxyz Normal)
        {
            TransformDbl axes = REXGeomUtilityBase.GetAnyTransformOfPlane(Location.getDblArray(), REXGeomUtilityBase.UnitVector(Normal.getDblArray()));
            StartContour(Location, Start, new REXxyz(axes.BasisX), new REXxyz(axes.BasisY), new REXxyz(axes.BasisZ));
        }

        /// <summary>
        /// Starts the current contour with its own axes; Start is the first point (local).
        /// </summary>
        public void StartContour(REXxyz Location, REXxyz Start, REXxyz DirX, REXxyz DirY, REXxyz Normal)
        {
            REXContour contour = new REXContour();
            contour.Location = new REXxyz(Location);
            contour.DirX = new REXxyz(DirX);
            contour.DirY = new REXxyz(DirY);
            contour.Normal = new REXxyz(Normal);
            contour.Current = new REXxyz(Start);
            CurrentContour = contour;
        }

        /// <summary>
        /// Starts the current contour at Location in the plane of Normal, both given in the system
        /// of the current contour of Relative (global when it has none).
        /// </summary>
        public void StartContour(REXxyz Location, REXSolid Relative, REXxyz Normal)
        {
            REXContour system = Relative == null ? null : Relative.CurrentContour;
            StartContour(ToGlobalPoint(system, Location), ToGlobalDirection(system, Normal));
        }

        /// <summary>
        /// Starts the current contour with its own axes, its location and axes given in the system
        /// of the current contour of Relative (global when it has none); Start is the first point
        /// (local).
        /// </summary>
        public void StartContour(REXxyz Location, REXxyz Start, REXSolid Relative, REXxyz DirX, REXxyz DirY, REXxyz Normal)
        {
            REXContour system = Relative == null ? null : Relative.CurrentContour;
            StartContour(ToGlobalPoint(system, Location), Start, ToGlobalDirection(system, DirX), ToGlobalDirection(system, DirY), ToGlobalDirection(system, Normal));
        }

        private static REXxyz ToGlobalPoint(REXContour System, REXxyz Local)
        {
            return System == null ? new REXxyz(Local) : System.GetGlobalPoint(Local);
        }

        private static REXxyz ToGlobalDirection(REXContour System, REXxyz Local)
        {
            if (System == null)
                return new REXxyz(Local);
            return System.DirX * Local.x + System.DirY * Local.y + System.Normal * Local.z;
        }

        private REXContour Contour
        {
            get
            {
                if (CurrentContour == null)
                    CurrentContour = new REXContour();
                return CurrentContour;
            }
        }

        /// <summary>A line from the current point to Point (local).</summary>
        public void LineTo(REXxyz Point)
        {
            REXContour contour = Contour;
            contour.ElemList.Add(new ContourLine(new REXxyz(contour.Current), new REXxyz(Point)));
            contour.Current = new REXxyz(Point);
        }

        /// <summary>A line to Point, or by Point from the current point when Relative.</summary>
        public void LineTo(REXxyz Point, bool Relative)
        {
            if (!Relative)
            {
                LineTo(Point);
                return;
            }
            REXxyz c = Contour.Current;
            LineTo(new REXxyz(c.x + Point.x, c.y + Point.y, c.z + Point.z));
        }

        public void LineToX(double Dx)
        {
            REXxyz c = Contour.Current;
            LineTo(new REXxyz(c.x + Dx, c.y, c.z));
        }

        public void LineToY(double Dy)
        {
            REXxyz c = Contour.Current;
            LineTo(new REXxyz(c.x, c.y + Dy, c.z));
        }

        public void LineToZ(double Dz)
        {
            REXxyz c = Contour.Current;
            LineTo(new REXxyz(c.x, c.y, c.z + Dz));
        }

        /// <summary>An arc from the current point to End through PointOnArc (local).</summary>
        public void ArcTo(REXxyz End, REXxyz PointOnArc)
        {
            REXContour contour = Contour;
            contour.ElemList.Add(new ContourArc(new REXxyz(contour.Current), new REXxyz(End), new REXxyz(PointOnArc)));
            contour.Current = new REXxyz(End);
        }

        /// <summary>A circle of radius R around the current point.</summary>
        public void Circle(double R)
        {
            REXContour contour = Contour;
            contour.ElemList.Add(new ContourCircle(new REXxyz(contour.Current), R));
        }
    }

    /// <summary>A contour extruded along its normal by Thickness.</summary>
    public class REXExtrusion : REXSolid
    {
        private REXContour contour;
        public double Thickness;

        public REXExtrusion(double Thickness)
            : this(Thickness, false)
        {
        }

        public REXExtrusion(double Thickness, bool Hole)
        {
            this.Thickness = Thickness;
            this.Hole = Hole;
        }

        public override ESolidType SolidType { get { return ESolidType.Extrusion; } }

        protected override REXContour CurrentContour
        {
            get { return contour; }
            set { contour = value; }
        }

        public REXContour GetContour()
        {
            return contour;
        }

        protected override IEnumerable<REXContour> Contours
        {
            get { if (contour != null) yield return contour; }
        }

        public override void Recalculate(double Scale)
        {
            base.Recalculate(Scale);
            Thickness *= Scale;
        }
    }

    /// <summary>A solid between two sections; CurrentSection says which one is drawn.</summary>
    public class REXBlend : REXSolid
    {
        private readonly REXContour[] sections = new REXContour[2];
        public ESectionPosition CurrentSection = ESectionPosition.Start;

        public REXBlend(bool Hole)
        {
            this.Hole = Hole;
        }

        public override ESolidType SolidType { get { return ESolidType.Blend; } }

        protected override REXContour CurrentContour
        {
            get { return sections[(int)CurrentSection]; }
            set { sections[(int)CurrentSection] = value; }
        }

        public REXContour GetContour(ESectionPosition Position)
        {
            return sections[(int)Position];
        }

        protected override IEnumerable<REXContour> Contours
        {
            get { foreach (REXContour c in sections) if (c != null) yield return c; }
        }
    }

    /// <summary>A profile swept along a path; CurrentElem says which one is drawn.</summary>
    public class REXSweep : REXSolid
    {
        private readonly REXContour[] contours = new REXContour[2];
        public ESweepElem CurrentElem = ESweepElem.Profile;

        public REXSweep(bool Hole)
        {
            this.Hole = Hole;
        }

        public override ESolidType SolidType { get { return ESolidType.Sweep; } }

        protected override REXContour CurrentContour
        {
            get { return contours[(int)CurrentElem]; }
            set { contours[(int)CurrentElem] = value; }
        }

        public REXContour GetContour(ESweepElem Elem)
        {
            return contours[(int)Elem];
        }

        protected override IEnumerable<REXContour> Contours
        {
            get { foreach (REXContour c in contours) if (c != null) yield return c; }
        }
    }

    /// <summary>Solids made into one element.</summary>
    public class REXCompoundSolid : REXSolid
    {
        public List<REXSolid> Solids = new List<REXSolid>();
        private REXContour contour;

        public override ESolidType SolidType { get { return ESolidType.CompoundSolid; } }

        protected override REXContour CurrentContour
        {
            get { return contour; }
            set { contour = value; }
        }

        protected override IEnumerable<REXContour> Contours
        {
            get { if (contour != null) yield return contour; }
        }

        public override void SetMaterial(string Material)
        {
            base.SetMaterial(Material);
            foreach (REXSolid solid in Solids)
                solid.SetMaterial(Material);
        }

        public override void Recalculate(double Scale)
        {
            base.Recalculate(Scale);
            foreach (REXSolid solid in Solids)
                solid.Recalculate(Scale);
        }

        public void AddSolid(REXSolid Solid)
        {
            if (Solid == null)
                return;
            Solid.Parent = this;
            Solids.Add(Solid);
        }
    }
}
