/*
 * Groups a section's type with count and array pairs for its parts, its cells as point arrays, and
 * its nodes and edges as point patterns.
 */
using REX.Common.Geometry;


namespace SectionModels
{
    internal struct SectionData
    {
        public REXSectionType SectionType;
        public int PartCount;
        public GeometryModel.GeometryState[] Parts;
        public int CellCount;
        public Primitives.ProfilePoint[][] Cells;
        public int NodeCount;
        public RebarGeometry.PointPattern[] Nodes;
        public int EdgeCount;
        public RebarGeometry.PointPattern[] Edges;
    }
}
