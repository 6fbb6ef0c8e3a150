// REX.ContentGenerator (the program's own content generator): the kinds that a family request names.
// The parts spell the same kind differently; every spelling is kept, with equal values where they mean
// the same kind.
namespace REX.ContentGenerator.Families
{
    /// <summary>
    /// The category of a family type: what kind of content it is and where it stands in the host.
    /// </summary>
    public enum ECategoryType
    {
        /// <summary>No particular category.</summary>
        Other = 0,
        Undefined = Other,

        /// <summary>Materials (3, as 016 asks for a material by number).</summary>
        Material = 3,
        MATERIAL = Material,
        eMaterial = Material,
        eCategoryMaterial = Material,
        eCS_MATERIAL = Material,

        /// <summary>Sections read from a section database (rolled steel profiles): loadable families.</summary>
        Section = 2,
        Sections = Section,
        FamSection = Section,
        GEOMETRIC = Section,
        eCS_PROFILE = Section,
        ColumnSection = Section,
        eCategoryFamilies = Section,
        StructConnection = Section,
        /// <summary>001 reads a section certified as a database section under this spelling (a beam's section).</summary>
        Structural_Beam = Section,
        eSTRUCTURAL_FRAMING = Section,

        /// <summary>Parametric sections (rectangle, circle, T, L ...), given by their dimensions (1, as 016 asks for them by number).</summary>
        Profile = 1,
        FamParamSection = Profile,
        /// <summary>001 reads a section certified as parametric under this spelling (a column's section).</summary>
        Structural_Column = Profile,
        eSTRUCTURAL_COLUMN = Profile,

        /// <summary>System families of the host (wall and floor types).</summary>
        eCategorySystemFamilies = 4,

        /// <summary>Rebar bar types.</summary>
        RebarBarType = 5,
        Rebar = RebarBarType,
        RebarType = RebarBarType,
        RebarBarByDimension = RebarBarType,
        Reinforcement = RebarBarType,
        Reinforcing_Bars = RebarBarType,
        Api_Category_ReinforcingBars = RebarBarType,
        CT_REBAR = RebarBarType,
        ECTRebar = RebarBarType,
        I_CT_REBAR = RebarBarType,
        REX_GENERATOR_CATEGORYTYPE_REINFORCEMENT = RebarBarType,
        e_SharedParameterOnly = RebarBarType,
        Model = RebarBarType,
        GenericModel = RebarBarType,

        /// <summary>Rebar hook types.</summary>
        CT_REBARHOOK = 6,
        RebarHook = CT_REBARHOOK,

        /// <summary>Bolts (the hole families that give the bolt diameters).</summary>
        Bolts = 7,
        HOLE = Bolts,
        HolesParametricSections = Bolts,

        /// <summary>Bolt classes (grades).</summary>
        BoltClass = 8,
        BOLT = BoltClass,

        /// <summary>Steel connection content of the host.</summary>
        ConnectionRods = 9,
        ConnectionTemplates = 10,
        NonParametricBoltedConnection = 11,
        PlateSystem = 12,
        TransomConnectionSystem = 13,

    }

    /// <summary>
    /// The material kind of a family type. The analysis-program bridge (016) casts its numbers: 1 steel,
    /// 2 timber (its shapes 100, 41, 99), 3 concrete.
    /// </summary>
    public enum EMaterial
    {
        Unknown = 0,
        Undefined = Unknown,
        IsNotKnown = Unknown,
        None = Unknown,
        NotApplicable = Unknown,
        Default = Unknown,
        DIMENSIONED = Unknown,

        Steel = 1,
        eRC_Steel = Steel,

        Concrete = 3,
        EMConcrete = Concrete,

        /// <summary>Reinforcing steel.</summary>
        Reinforcement = 4,
        Rebar = Reinforcement,
        Reinforced = Reinforcement,
        e_RebarSteel = Reinforcement,
        I_MAT_REINFORCING_STEEL = Reinforcement,
        REX_GENERATOR_MATERIAL_STEEL = Reinforcement,

        Timber = 2,
        Aluminium = 5,
        Ceramic = 6,
        Other = 7,
        Custom = Other,

        /// <summary>Reinforced concrete.</summary>
        SteelConcrete = 8,
    }

    /// <summary>
    /// The element kind that a family type is asked for.
    /// </summary>
    public enum EElementType
    {
        Undefined = 0,
        Uknown = Undefined,
        UNKNOWN = Undefined,
        Default = Undefined,
        Element = Undefined,
        FamilyInstance = Undefined,
        Single = Undefined,
        RVT = Undefined,
        Detail = Undefined,

        Beam = 1,
        BEAM = Beam,
        eBEAM = Beam,

        Column = 2,
        COLUMN = Column,
        eCOLUMN = Column,

        Rebar = 3,
        Bar = Rebar,
        ETRebar = Rebar,
        e_Rebar = Rebar,
        RebarBarType = Rebar,
        I_ET_RebarBarType = Rebar,
        REX_GENERATOR_ELEMENTTYPE_BARTYPE = Rebar,

        Material = 4,
    }

    /// <summary>
    /// The shape of a parametric section. The values are the ones the analysis-program bridge (016)
    /// casts from its numbers, so every name keeps its number.
    /// </summary>
    public enum ESectionType
    {
        Undefined = 0,
        /// <summary>Rectangular hollow section (b x h, wall t).</summary>
        Box = 1,
        /// <summary>Rectangle (b x h).</summary>
        RHS = 2,
        /// <summary>Circular hollow section (d, wall t).</summary>
        Tube = 3,
        /// <summary>Full circle (d).</summary>
        Phi = 4,
        /// <summary>I section (h, b, tw, tf).</summary>
        I = 7,
        /// <summary>Angle of a shape the converters do not draw.</summary>
        Ell = 9,
        /// <summary>T (b, h of the web, tw, tf).</summary>
        T = 10,
        /// <summary>I with unequal flanges (b1, b2, tf1, tf2, tw, h).</summary>
        IAsymmetric = 11,
        /// <summary>Angle (b, h, tw, tf).</summary>
        L = 13,
        /// <summary>Four plates (P1_L, P1_T ... P4_T).</summary>
        FourPlates = 15,
        /// <summary>Beam with rounded ends (b, h, d).</summary>
        BeamRounded = 19,
        /// <summary>Round bar of a cable.</summary>
        CableRound = 20,
    }

    /// <summary>
    /// The bend angle of a rebar hook.
    /// </summary>
    public enum EHookAngles
    {
        EHA_0 = 0,
        e_None = EHA_0,
        EHA_90 = 90,
        HA_90 = EHA_90,
        e_90 = EHA_90,
        EHA_135 = 135,
        e_135 = EHA_135,
        EHA_180 = 180,
        e_180 = EHA_180,
    }

    /// <summary>
    /// The side to which a rebar hook turns.
    /// </summary>
    public enum EHookOrient
    {
        Left = 0,
        HO_LEFT = Left,
        e_Left = Left,
        Right = 1,
        HO_RIGHT = Right,
        e_Right = Right,
    }
}
