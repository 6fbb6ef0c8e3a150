// Stand-in for the civil-design host's alignment entities (Autodesk.Civil.DatabaseServices), as far as 006's road builder
// reads them: lines, arcs and spirals, alone or grouped (spiral-curve-spiral and the like), as data holders.
// Lines and arcs work out their length (and an arc its radius) from their points.
using System;
using System.Collections.Generic;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.Civil.DatabaseServices
{
    public enum AlignmentEntityType
    {
        Line,
        Arc,
        Spiral,
        Cs,
        Scs,
        Scscs,
        Scssc,
        Sts,
        SSCSS,
        SSPSS,
        SPPC,
        SpSpPC,
        Parabola,
        Polyline,
        Error,
        UNK
    }

    /// <summary>Plane geometry shared by the line and arc entities.</summary>
    internal static class AlignmentGeometry
    {
        internal static double Distance(Point2d a, Point2d b)
        {
            double dx = b.X - a.X, dy = b.Y - a.Y;
            return Math.Sqrt(dx * dx + dy * dy);
        }

        /// <summary>Length of the arc from start to end around center, turning clockwise or counter-clockwise.</summary>
        internal static double ArcLength(Point2d start, Point2d end, Point2d center, bool clockwise)
        {
            double radius = Distance(start, center);
            double a0 = Math.Atan2(start.Y - center.Y, start.X - center.X);
            double a1 = Math.Atan2(end.Y - center.Y, end.X - center.X);
            double sweep = clockwise ? a0 - a1 : a1 - a0;
            while (sweep < 0)
                sweep += 2 * Math.PI;
            return radius * sweep;
        }
    }

    /// <summary>One entity of an alignment, linked to the one before and after it (0 where there is none).</summary>
    public abstract class AlignmentEntity
    {
        protected AlignmentEntity(AlignmentEntityType type)
        {
            EntityType = type;
        }

        public AlignmentEntityType EntityType { get; private set; }

        public int EntityId { get; internal set; }

        public int EntityBefore { get; internal set; }

        public int EntityAfter { get; internal set; }
    }

    /// <summary>The entities of an alignment in their order along it.</summary>
    public class AlignmentEntityCollection
    {
        private readonly List<AlignmentEntity> m_Entities = new List<AlignmentEntity>();

        public int Count
        {
            get { return m_Entities.Count; }
        }

        /// <summary>Id of the first entity, 0 when there is none.</summary>
        public int FirstEntity
        {
            get { return m_Entities.Count > 0 ? m_Entities[0].EntityId : 0; }
        }

        /// <summary>Appends the entity at the end of the alignment and gives it the next id.</summary>
        public void Add(AlignmentEntity entity)
        {
            entity.EntityId = m_Entities.Count + 1;
            entity.EntityAfter = 0;
            if (m_Entities.Count > 0)
            {
                AlignmentEntity last = m_Entities[m_Entities.Count - 1];
                last.EntityAfter = entity.EntityId;
                entity.EntityBefore = last.EntityId;
            }
            m_Entities.Add(entity);
        }

        public AlignmentEntity EntityAtId(int id)
        {
            foreach (AlignmentEntity e in m_Entities)
            {
                if (e.EntityId == id)
                    return e;
            }
            throw new EntityNotFoundException("No alignment entity has the id " + id + ".");
        }

        /// <summary>Sum of the lengths of the line, arc and spiral parts.</summary>
        public double Length
        {
            get
            {
                double length = 0;
                foreach (AlignmentEntity e in m_Entities)
                    length += LengthOf(e);
                return length;
            }
        }

        private static double LengthOf(AlignmentEntity e)
        {
            AlignmentLine line = e as AlignmentLine;
            if (line != null) return line.Length;
            AlignmentArc arc = e as AlignmentArc;
            if (arc != null) return arc.Length;
            AlignmentSpiral spiral = e as AlignmentSpiral;
            if (spiral != null) return spiral.Length;
            AlignmentGroup group = e as AlignmentGroup;
            if (group != null) return group.Length;
            return 0;
        }
    }

    public class AlignmentLine : AlignmentEntity
    {
        /// <summary>
        /// In this stub, user code builds line, arc, spiral and grouped entities through public
        /// constructors, unlike the civil program, where alignment entities come only from the
        /// entity collection's add methods.
        /// </summary>
        public AlignmentLine(Point2d startPoint, Point2d endPoint)
            : base(AlignmentEntityType.Line)
        {
            StartPoint = startPoint;
            EndPoint = endPoint;
        }

        public Point2d StartPoint { get; private set; }

        public Point2d EndPoint { get; private set; }

        public double Length
        {
            get { return AlignmentGeometry.Distance(StartPoint, EndPoint); }
        }
    }

    public class AlignmentArc : AlignmentEntity
    {
        public AlignmentArc(Point2d startPoint, Point2d endPoint, Point2d centerPoint, bool clockwise)
            : base(AlignmentEntityType.Arc)
        {
            StartPoint = startPoint;
            EndPoint = endPoint;
            CenterPoint = centerPoint;
            Clockwise = clockwise;
        }

        public Point2d StartPoint { get; private set; }

        public Point2d EndPoint { get; private set; }

        public Point2d CenterPoint { get; private set; }

        public bool Clockwise { get; private set; }

        public double Radius
        {
            get { return AlignmentGeometry.Distance(StartPoint, CenterPoint); }
        }

        public double Length
        {
            get { return AlignmentGeometry.ArcLength(StartPoint, EndPoint, CenterPoint, Clockwise); }
        }
    }

    /// <summary>A transition spiral; its values are given as they are (no spiral is computed).</summary>
    public class AlignmentSpiral : AlignmentEntity
    {
        /// <summary>
        /// The length, radii, tangents, totals and SPI point are stored as given and never checked
        /// against the start and end points, unlike the civil program, where they follow from the
        /// spiral's actual geometry.
        /// </summary>
        public AlignmentSpiral(Point2d startPoint, Point2d endPoint, double length, double radiusIn, double radiusOut)
            : base(AlignmentEntityType.Spiral)
        {
            StartPoint = startPoint;
            EndPoint = endPoint;
            Length = length;
            RadiusIn = radiusIn;
            RadiusOut = radiusOut;
        }

        public Point2d StartPoint { get; private set; }

        public Point2d EndPoint { get; private set; }

        public double Length { get; private set; }

        /// <summary>Radius at the start (infinite on the tangent side).</summary>
        public double RadiusIn { get; private set; }

        public double RadiusOut { get; private set; }

        public double ShortTangent { get; set; }

        public double LongTangent { get; set; }

        public double TotalX { get; set; }

        public double TotalY { get; set; }

        /// <summary>Intersection point of the spiral's end tangents.</summary>
        public Point2d SPIPoint { get; set; }
    }

    /// <summary>Base of the grouped entities (spiral-curve-spiral and the like): the sum of their parts.</summary>
    public abstract class AlignmentGroup : AlignmentEntity
    {
        protected AlignmentGroup(AlignmentEntityType type)
            : base(type)
        {
        }

        protected abstract IEnumerable<AlignmentSubEntity> Parts { get; }

        public double Length
        {
            get
            {
                double length = 0;
                foreach (AlignmentSubEntity part in Parts)
                    length += part.Length;
                return length;
            }
        }
    }

    public abstract class AlignmentSubEntity
    {
        public abstract double Length { get; }
    }

    public class AlignmentSubEntityLine : AlignmentSubEntity
    {
        public AlignmentSubEntityLine(Point2d startPoint, Point2d endPoint)
        {
            StartPoint = startPoint;
            EndPoint = endPoint;
        }

        public Point2d StartPoint { get; private set; }

        public Point2d EndPoint { get; private set; }

        public override double Length
        {
            get { return AlignmentGeometry.Distance(StartPoint, EndPoint); }
        }
    }

    public class AlignmentSubEntityArc : AlignmentSubEntity
    {
        public AlignmentSubEntityArc(Point2d startPoint, Point2d endPoint, Point2d centerPoint, bool clockwise)
        {
            StartPoint = startPoint;
            EndPoint = endPoint;
            CenterPoint = centerPoint;
            Clockwise = clockwise;
        }

        public Point2d StartPoint { get; private set; }

        public Point2d EndPoint { get; private set; }

        public Point2d CenterPoint { get; private set; }

        public bool Clockwise { get; private set; }

        public double Radius
        {
            get { return AlignmentGeometry.Distance(StartPoint, CenterPoint); }
        }

        public override double Length
        {
            get { return AlignmentGeometry.ArcLength(StartPoint, EndPoint, CenterPoint, Clockwise); }
        }
    }

    /// <summary>A spiral part of a grouped entity; its values are given as they are.</summary>
    public class AlignmentSubEntitySpiral : AlignmentSubEntity
    {
        private readonly double m_Length;

        public AlignmentSubEntitySpiral(Point2d startPoint, Point2d endPoint, double length, double radiusIn, double radiusOut)
        {
            StartPoint = startPoint;
            EndPoint = endPoint;
            m_Length = length;
            RadiusIn = radiusIn;
            RadiusOut = radiusOut;
        }

        public Point2d StartPoint { get; private set; }

        public Point2d EndPoint { get; private set; }

        public override double Length
        {
            get { return m_Length; }
        }

        public double RadiusIn { get; private set; }

        public double RadiusOut { get; private set; }

        public double ShortTangent { get; set; }

        public double LongTangent { get; set; }

        public double TotalX { get; set; }

        public double TotalY { get; set; }

        public Point2d SPIPoint { get; set; }
    }

    /// <summary>Spiral, arc, spiral.</summary>
    public class AlignmentSCS : AlignmentGroup
    {
        public AlignmentSCS(AlignmentSubEntitySpiral spiralIn, AlignmentSubEntityArc arc, AlignmentSubEntitySpiral spiralOut)
            : base(AlignmentEntityType.Scs)
        {
            SpiralIn = spiralIn;
            Arc = arc;
            SpiralOut = spiralOut;
        }

        public AlignmentSubEntitySpiral SpiralIn { get; private set; }

        public AlignmentSubEntityArc Arc { get; private set; }

        public AlignmentSubEntitySpiral SpiralOut { get; private set; }

        protected override IEnumerable<AlignmentSubEntity> Parts
        {
            get { return new AlignmentSubEntity[] { SpiralIn, Arc, SpiralOut }; }
        }
    }

    /// <summary>Spiral, arc, spiral, arc, spiral.</summary>
    public class AlignmentSCSCS : AlignmentGroup
    {
        public AlignmentSCSCS(AlignmentSubEntitySpiral spiral1, AlignmentSubEntityArc arc1, AlignmentSubEntitySpiral spiral2,
            AlignmentSubEntityArc arc2, AlignmentSubEntitySpiral spiral3)
            : base(AlignmentEntityType.Scscs)
        {
            Spiral1 = spiral1;
            Arc1 = arc1;
            Spiral2 = spiral2;
            Arc2 = arc2;
            Spiral3 = spiral3;
        }

        public AlignmentSubEntitySpiral Spiral1 { get; private set; }

        public AlignmentSubEntityArc Arc1 { get; private set; }

        public AlignmentSubEntitySpiral Spiral2 { get; private set; }

        public AlignmentSubEntityArc Arc2 { get; private set; }

        public AlignmentSubEntitySpiral Spiral3 { get; private set; }

        protected override IEnumerable<AlignmentSubEntity> Parts
        {
            get { return new AlignmentSubEntity[] { Spiral1, Arc1, Spiral2, Arc2, Spiral3 }; }
        }
    }

    /// <summary>Spiral, arc, spiral, spiral, arc, spiral.</summary>
    public class AlignmentSCSSCS : AlignmentGroup
    {
        public AlignmentSCSSCS(AlignmentSubEntitySpiral spiral1, AlignmentSubEntityArc arc1, AlignmentSubEntitySpiral spiral2,
            AlignmentSubEntitySpiral spiral3, AlignmentSubEntityArc arc2, AlignmentSubEntitySpiral spiral4)
            : base(AlignmentEntityType.Scssc)
        {
            Spiral1 = spiral1;
            Arc1 = arc1;
            Spiral2 = spiral2;
            Spiral3 = spiral3;
            Arc2 = arc2;
            Spiral4 = spiral4;
        }

        public AlignmentSubEntitySpiral Spiral1 { get; private set; }

        public AlignmentSubEntityArc Arc1 { get; private set; }

        public AlignmentSubEntitySpiral Spiral2 { get; private set; }

        public AlignmentSubEntitySpiral Spiral3 { get; private set; }

        public AlignmentSubEntityArc Arc2 { get; private set; }

        public AlignmentSubEntitySpiral Spiral4 { get; private set; }

        protected override IEnumerable<AlignmentSubEntity> Parts
        {
            get { return new AlignmentSubEntity[] { Spiral1, Arc1, Spiral2, Spiral3, Arc2, Spiral4 }; }
        }
    }

    /// <summary>Spiral, tangent, spiral.</summary>
    public class AlignmentSTS : AlignmentGroup
    {
        public AlignmentSTS(AlignmentSubEntitySpiral spiralIn, AlignmentSubEntityLine tangent, AlignmentSubEntitySpiral spiralOut)
            : base(AlignmentEntityType.Sts)
        {
            SpiralIn = spiralIn;
            Tangent = tangent;
            SpiralOut = spiralOut;
        }

        public AlignmentSubEntitySpiral SpiralIn { get; private set; }

        public AlignmentSubEntityLine Tangent { get; private set; }

        public AlignmentSubEntitySpiral SpiralOut { get; private set; }

        protected override IEnumerable<AlignmentSubEntity> Parts
        {
            get { return new AlignmentSubEntity[] { SpiralIn, Tangent, SpiralOut }; }
        }
    }

    /// <summary>Spiral, spiral, arc, spiral, spiral.</summary>
    public class AlignmentSSCSS : AlignmentGroup
    {
        public AlignmentSSCSS(AlignmentSubEntitySpiral spiral1, AlignmentSubEntitySpiral spiral2, AlignmentSubEntityArc arc,
            AlignmentSubEntitySpiral spiral3, AlignmentSubEntitySpiral spiral4)
            : base(AlignmentEntityType.SSCSS)
        {
            Spiral1 = spiral1;
            Spiral2 = spiral2;
            Arc = arc;
            Spiral3 = spiral3;
            Spiral4 = spiral4;
        }

        public AlignmentSubEntitySpiral Spiral1 { get; private set; }

        public AlignmentSubEntitySpiral Spiral2 { get; private set; }

        public AlignmentSubEntityArc Arc { get; private set; }

        public AlignmentSubEntitySpiral Spiral3 { get; private set; }

        public AlignmentSubEntitySpiral Spiral4 { get; private set; }

        protected override IEnumerable<AlignmentSubEntity> Parts
        {
            get { return new AlignmentSubEntity[] { Spiral1, Spiral2, Arc, Spiral3, Spiral4 }; }
        }
    }
}
