namespace GeometryModels
{
    /// <summary>
    /// The beam geometry handed to the reinforcement calculator and the drawers: spans, supports,
    /// section outline and flags. Plain data filled by the host handlers. The calculator, the
    /// drawers and the analysis-program handler use the fields, the BIM-host and detailing-host
    /// handlers the properties; where two names stand for the same value (the two writers fill the
    /// one the calculator reads), the property is over the field.
    /// </summary>
    internal struct GeometryParams // a value: its callers start it as default(GeometryParams) and fill it through ref
    {
        public int spanCount;
        public double[] outline;
        public double[] supportWidths;
        public double[] supportPositions;
        public int[] cornerIndices;
        public int SpanCount { get { return spanCount; } set { spanCount = value; } }
        public bool[] spanFlags;
        public int bottomSide;
        public REX.DReinfBeam.eBeamSection section;
        public int topSide;
        public double width;
        public double[] SupportWidths { get { return supportWidths; } set { supportWidths = value; } }
        public double height;
        public REX.DReinfBeam.eBeamSupport[] SupportTypes { get { return supportTypes; } set { supportTypes = value; } }
        public double[] LevelElevations { get { return supportPositions; } set { supportPositions = value; } }
        public double Width { get { return width; } set { width = value; } }
        public bool formworkOnly;
        public double LeftFlange { get { return leftFlange; } set { leftFlange = value; } }
        public double RightFlange { get { return rightFlange; } set { rightFlange = value; } }
        public REX.DReinfBeam.eBeamSection Section { get { return section; } set { section = value; } }
        public double[] SupportPositions { get { return supportPositions; } set { supportPositions = value; } }
        public double leftFlange;
        public double rightFlange;
        public object supportConnections;
        public int[] EdgeIndexes { get { return cornerIndices; } set { cornerIndices = value; } }
        public double Height { get { return height; } set { height = value; } }
        public int LevelCount { get { return spanCount; } set { spanCount = value; } }
        public double flangeHeight;
        public int StartIndex;
        public bool outlineInOrder; // false: the calculator reverses the outline (and its side indexes) first
        public double[] Outline { get { return outline; } set { outline = value; } }
        public double[] OutlineContour;
        public double[] Points { get { return outline; } set { outline = value; } }
        public REX.DReinfBeam.eBeamSupport[] supportTypes;
        public bool[] SpanFlags { get { return spanFlags; } set { spanFlags = value; } }
        public REX.DReinfBeam.TypeSupportConnect[] SupportConnections { get { return (REX.DReinfBeam.TypeSupportConnect[])supportConnections; } set { supportConnections = value; } }
        public int BottomIndex { get { return bottomSide; } set { bottomSide = value; } }
        public double[] Contour { get { return outline; } set { outline = value; } }
        public int[] CornerIndices { get { return cornerIndices; } set { cornerIndices = value; } }
        public int FirstEdge { get { return bottomSide; } set { bottomSide = value; } }
        public double FlangeHeight { get { return flangeHeight; } set { flangeHeight = value; } }
        public bool FormworkOnly { get { return formworkOnly; } set { formworkOnly = value; } }
        public bool IsClosed { get { return outlineInOrder; } set { outlineInOrder = value; } }
        public bool IsFormwork { get { return formworkOnly; } set { formworkOnly = value; } }
        public bool IsShifted;
        public bool Orientation { get { return outlineInOrder; } set { outlineInOrder = value; } }
        public int SecondEdge { get { return topSide; } set { topSide = value; } }
        public double[] SectionHeights;
        public double[] SectionWidths;
        public double[] SpanLengths;
        public object SupportFlags { get { return supportConnections; } set { supportConnections = value; } }
        public int TopIndex { get { return topSide; } set { topSide = value; } }
    }
}
