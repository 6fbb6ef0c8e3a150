using System;
using REX.Common.Geometry;
using REX.ModelSynch.Data;

namespace REX.ModelSynch.Model
{
    /// <summary>
    /// A member placed from a section family: column, beam or brace.
    /// </summary>
    [Serializable]
    public abstract class RefFamilyInstance : RefElementBase
    {
        public EStructuralType structuralType;

        public DataFamilyTypeSection SectionFT = new DataFamilyTypeSection();

        public DataFamilyTypeMaterial MaterialFT = new DataFamilyTypeMaterial();

        /// <summary>
        /// Rotation of the section about the member axis, in radians.
        /// </summary>
        public double sectRotation;

        /// <summary>
        /// Unit vector the instance faces.
        /// </summary>
        public REXxyz FacingOrientation = new REXxyz(0, 1, 0);

        public bool isMirrored;

        protected RefFamilyInstance(EStructuralType type)
        {
            structuralType = type;
        }
    }

    /// <summary>
    /// A column from its base level to its top level: vertical (a point location) or slanted (a
    /// curve location).
    /// </summary>
    [Serializable]
    public class RefColumn : RefFamilyInstance
    {
        private readonly bool m_isSlanted;

        /// <summary>
        /// DataLocationPoint for a vertical column, DataLocationCurve for a slanted one.
        /// </summary>
        public DataLocation location;

        public DataLevel baseLevel = new DataLevel();

        public DataLevel topLevel = new DataLevel();

        /// <summary>
        /// Where the analytical model's top and bottom are projected: a level or a host setting.
        /// </summary>
        public DataParameter analModelTop = new DataParameter();

        public DataParameter analModelBottom = new DataParameter();

        public bool IsSlantedColumn()
        {
            return m_isSlanted;
        }

        public RefColumn(bool slanted)
            : base(EStructuralType.Column)
        {
            m_isSlanted = slanted;
            if (slanted)
                location = new DataLocationCurve();
            else
                location = new DataLocationPoint();
        }
    }

    /// <summary>
    /// A beam along a curve, at its reference level.
    /// </summary>
    [Serializable]
    public class RefBeam : RefFamilyInstance
    {
        public DataLocationCurve location = new DataLocationCurve();

        public DataLevel baseLevel = new DataLevel();

        /// <summary>
        /// Heights of the start and the end above the reference level.
        /// </summary>
        public double startOffset;

        public double endOffset;

        /// <summary>
        /// Lengths the member is extended by beyond its start and its end.
        /// </summary>
        public double startExt;

        public double endExt;

        /// <summary>
        /// Vertical and lateral justification of the section against the axis.
        /// </summary>
        public DataJustification justV = new DataJustification();

        public DataJustification justH = new DataJustification();

        public RefBeam()
            : base(EStructuralType.Beam)
        {
        }
    }

    /// <summary>
    /// A brace along a straight line.
    /// </summary>
    [Serializable]
    public class RefBrace : RefFamilyInstance
    {
        public DataLocation location = new DataLocationCurve();

        public DataLevel referenceLevel = new DataLevel();

        public double startExt;

        public double endExt;

        public RefBrace()
            : base(EStructuralType.Brace)
        {
        }
    }
}
