// Stand-in for the formwork module's object classes (Autodesk.SOLRADEX.Formwork.Objects, .Geometry):
// plain data holders that the formwork services keep in the drawing database.
using System.Collections.Generic;
using Autodesk.SOLRADEX.Common;
using Autodesk.SOLRADEX.Common.Units;
using Autodesk.SOLRADEX.Formwork.Enums;

namespace Autodesk.SOLRADEX.Formwork.Geometry
{
    /// <summary>A closed contour: its segments in order, each from its start to the next one's start.</summary>
    public class Contour : List<RbctDotPartSegment2d>
    {
    }
}

namespace Autodesk.SOLRADEX.Formwork.Objects
{
    public class Material
    {
        public int Id { get; set; }
        public string Name { get; set; }
        public MaterialType Type { get; set; }
        public N_per_m3 UnitWeight { get; set; }
    }

    public abstract class OpeningSection
    {
        public enum eOpeningSectionType
        {
            Rectangular,
            eOpeningSectionType_Arbitrary,
            ArbitraryWithRectangularInterior,
        }

        protected OpeningSection(eOpeningSectionType type) { SectionType = type; }

        internal eOpeningSectionType SectionType { get; private set; }
        public string Name { get; set; }

        internal abstract Geometry.Contour Body();
    }

    /// <summary>A B x H rectangle centred on the insertion point.</summary>
    public class OpeningSectionRectangular : OpeningSection
    {
        public OpeningSectionRectangular(eOpeningSectionType type) : base(type) { }

        public WorkUnits B { get; set; }
        public WorkUnits H { get; set; }

        internal override Geometry.Contour Body()
        {
            double b = B / 2.0, h = H / 2.0;
            Geometry.Contour c = new Geometry.Contour();
            foreach (double[] p in new[] { new[] { -b, -h }, new[] { b, -h }, new[] { b, h }, new[] { -b, h } })
                c.Add(new RbctDotPartLineSeg2d { Start = new RbctDotPoint2d(p[0], p[1]) });
            return c;
        }
    }

    public class OpeningSectionArbitrary : OpeningSection
    {
        public OpeningSectionArbitrary(eOpeningSectionType type) : base(type) { Contour = new Geometry.Contour(); }

        public Geometry.Contour Contour { get; set; }

        internal override Geometry.Contour Body() { return Contour; }
    }

    public class SlabOpening
    {
        public SlabOpening(int openingSectionId) { idOpeningSectionId = openingSectionId; }

        public int idOpeningSectionId { get; set; }
        public int idSlabId { get; set; }
        public RbctDotPoint2d InsertionPoint { get; set; }
        public double Rotation { get; set; }
    }

    public class WallOpening
    {
        public WallOpening(int openingSectionId, int wallId) { idOpeningSectionId = openingSectionId; idWallId = wallId; }

        public int idOpeningSectionId { get; set; }
        internal int idWallId { get; set; }
        public RbctDotPoint2d InsertionPoint { get; set; }
    }

    public class WallOpeningLinkedToWall : WallOpening
    {
        public WallOpeningLinkedToWall(int openingSectionId, int wallId) : base(openingSectionId, wallId) { }

        public Enums.Opening.LocationType LocationType { get; set; }
        public double LocationDistance { get; set; }
        public Enums.Position.HorizontalFoothold HorizontalPosition { get; set; }
    }

    /// <summary>A parametric profile section of a beam or column.</summary>
    public abstract class ProfileSectionParametric
    {
        public string Name { get; set; }
        internal abstract double Width { get; }
        internal abstract double Height { get; }
    }

    public class ProfileSectionRectangular : ProfileSectionParametric
    {
        public WorkUnits B { get; set; }
        public WorkUnits H { get; set; }
        internal override double Width { get { return B; } }
        internal override double Height { get { return H; } }
    }

    public class ProfileSectionRound : ProfileSectionParametric
    {
        public WorkUnits D { get; set; }
        internal override double Width { get { return D; } }
        internal override double Height { get { return D; } }
    }

    /// <summary>L section: outer B x H, leg thicknesses b and h.</summary>
    public class ProfileSectionL : ProfileSectionParametric
    {
        public WorkUnits B { get; set; }
        public WorkUnits H { get; set; }
        public WorkUnits b { get; set; }
        public WorkUnits h { get; set; }
        internal override double Width { get { return B; } }
        internal override double Height { get { return H; } }
    }

    /// <summary>T section: outer B x H, web b and flange h.</summary>
    public class ProfileSectionT : ProfileSectionParametric
    {
        public WorkUnits B { get; set; }
        public WorkUnits H { get; set; }
        public WorkUnits b { get; set; }
        public WorkUnits h { get; set; }
        internal override double Width { get { return B; } }
        internal override double Height { get { return H; } }
    }

    /// <summary>A section given by its outline points.</summary>
    public class ComposedSection
    {
        public ComposedSection(List<RbctDotPoint2d> points) { Points = points; }
        internal List<RbctDotPoint2d> Points { get; private set; }
    }

    public class ProfileSectionArbitrary : ProfileSectionParametric
    {
        public ComposedSection Section { get; set; }

        private double Span(bool y)
        {
            if (Section == null || Section.Points.Count == 0) return 0.0;
            double lo = double.MaxValue, hi = double.MinValue;
            foreach (RbctDotPoint2d p in Section.Points) { double v = y ? p.y : p.x; if (v < lo) lo = v; if (v > hi) hi = v; }
            return hi - lo;
        }

        internal override double Width { get { return Span(false); } }
        internal override double Height { get { return Span(true); } }
    }
}
