// Stand-in for the analysis program's steel-joint objects (RobotOM RJoint*), as the connection modules
// edit them: a joint is a plain set of stored parameters, kept by the connection server under its number.
// Members with no body here are plain stored values (what a caller writes is what it reads back);
// the members that do work are in the partial classes of the Robot.*.cs files.
using System;
using System.Collections.Generic;

namespace RobotOM
{
    /// <summary>
    /// Declares the steel-joint types that the connection modules edit, as enums and interface and
    /// class triples (IRJointX, RJointX, RJointXClass) in the library's interop pattern. The eight
    /// concrete joint kinds are the plain connection, beam to column, beam to girder, knee, fixed
    /// and pinned column bases, gusset cross and tube. Each derives from RJointConnectionBase or
    /// RJointColumnBaseBase, so the server's Create and Get and SetToRobot run through those bases.
    /// Every nested part (profiles, plates, welds, bolt groups, seats, stiffeners) is built by its
    /// property initializer, so a caller can write straight down a chain such as
    /// AngleLeft.BoltsBeam.Rows on a new joint. Bolt groups start with RJointBoltDefaults for their
    /// counts and spacings. The bolt class, name and diameter vectors start from
    /// RJointBoltDatabase.Copy.
    /// </summary>
    public enum IRJointAnchorPlateType
    {
        AnchorPlateType_Pipe = 0,
        AnchorPlateType_Rect = 1,
    }

    public enum IRJointAnchorType
    {
        AnchorType_Anchor = 0,
        AnchorType_None = 1,
        AnchorType_Rod = 2,
        AnchorType_RoundWeld = 3,
    }

    public enum IRJointAngleProfilePosition
    {
        I_JPPX_ArK = 0,
        I_JPPX_ArLs = 1,
        I_PPT_INSIDE = 2,
        I_PPT_OUTSIDE = 3,
    }

    public enum IRJointAngleUnit
    {
        ANGLE_DEGREE = 0,
        IRJAU_RADIANS = 1,
        I_J_AU_DEG = 2,
        I_J_AU_RAD = 3,
    }

    public enum IRJointBeamColumnElementType
    {
        I_BeamColumnElementType_Angle_Bracket_Flange = 0,
        I_BeamColumnElementType_Angle_Bracket_Web = 1,
        I_BeamColumnElementType_Angle_Flange = 2,
        I_BeamColumnElementType_Angle_Seat_L_Flange = 3,
        I_BeamColumnElementType_Angle_Seat_L_Web = 4,
        I_BeamColumnElementType_Angle_Seat_T_Flange = 5,
        I_BeamColumnElementType_Angle_Seat_T_Web = 6,
        I_BeamColumnElementType_Angle_Web = 7,
        I_BeamColumnElementType_Plate_Bracket_Flange = 8,
        I_BeamColumnElementType_Plate_Bracket_Web = 9,
        I_BeamColumnElementType_Plate_Flange = 10,
        I_BeamColumnElementType_Plate_Seat_L_Flange = 11,
        I_BeamColumnElementType_Plate_Seat_L_Web = 12,
        I_BeamColumnElementType_Plate_Seat_T_Flange = 13,
        I_BeamColumnElementType_Plate_Seat_T_Web = 14,
        I_BeamColumnElementType_Plate_Web = 15,
        I_BeamColumnElementType_Seat_L_Flange = 16,
        I_BeamColumnElementType_Seat_L_Web = 17,
        I_BeamColumnElementType_Seat_T_Flange = 18,
        I_BeamColumnElementType_Seat_T_Web = 19,
    }

    public enum IRJointBoltsCalculateType
    {
        cmBoltsCalculateType_Oeb = 0,
        cmBoltsCalculateType_Opb = 1,
    }

    public enum IRJointColumnBElementType
    {
        EType_BasePlate = 0,
        EType_FootPlate = 1,
        EType_UpperPlate = 2,
    }

    public enum IRJointColumnBaseCalcModelType
    {
        Model_Elastic = 0,
        Model_Plastic = 1,
    }

    public enum IRJointColumnWebCalculateType
    {
        cmColumnWebCalculateType_Cm66 = 0,
        cmColumnWebCalculateType_Cticm = 1,
    }

    public enum IRJointComponentType
    {
        I_COLUMN = 0,
        I_CT_COLUMN = 1,
        I_CT_PROFILE = 2,
        I_JCT_COLUMN = 3,
        I_JCT_CONNECTION_COLUMN_WEDGE = 4,
        I_JCT_GIRDER = 5,
        I_JCT_PURLIN = 6,
        I_JCT_STIFFENER = 7,
        I_JC_ANGLE = 8,
        RJT_LONG_CHANNEL = 9,
        RJointComponentTypeBoltPattern = 10,
        jctClip = 11,
        jctLeg = 12,
    }

    public enum IRJointConnectionDefType
    {
        I_CDT_TYPICAL = 0,
        I_JCDT_3D = 1,
        I_JCDT_Beam = 2,
        I_JCDT_CANT_COLUMN = 3,
        I_JCDT_DEF_ALL = 4,
        I_JCDT_REFERENCE = 5,
        I_JCDT_STANDARD = 6,
        I_JCDT_STRUCTURE = 7,
        I_JJCDT_NONE = 8,
        I_JJCDT_STANDARD = 9,
        I_J_D_Structure = 10,
        I_RJCDT_NONE = 11,
        I_RJCD_EDIT = 12,
        JointDefType_Bars = 13,
        JointDefType_SectionProfile = 14,
        cmConnectionDefTypeJoint = 15,
        cmConnectionDefTypeStructure = 16,
    }

    public enum IRJointConnectionType
    {
        I_JCT_NONE = 0,
        I_JJT_NONE = 1,
        JointT_Column_FixedColumnBase = 2,
        JointT_Column_PinnedColumnBase = 3,
        cmBolted = 4,
    }

    public enum IRJointConnectorsType
    {
        I_CT_BOLTED = 0,
        I_CT_WELDED = 1,
        I_JCT_BOLTS = 2,
        I_JCT_WELDS = 3,
    }

    // 020 writes its own element type (Data.ElemTypeG) into the joint by a cast and reads it back by
    // name: each name has the value of the layout that 020 reads it as.
    public enum IRJointElementType
    {
        I_ET_3_STIFF_LONG_S_RIGHT = 3,
        I_ET_3_STIFF_SHORT_S_RIGHT = 2,
        I_ET_4_STIFF_LONG_S = 9,
        I_ET_4_STIFF_LONG_S_LONG_S = 11,
        I_ET_4_STIFF_LONG_S_SHORT_S = 10,
        I_ET_4_STIFF_SHORT_S = 8,
        I_ET_5_SEAT = 5,
        I_ET_5_SEAT_ANGLE_LEFT_BOTH = 14,
        I_ET_5_SEAT_ANGLE_LEFT_RIGHT_BOTH = 15,
        I_ET_5_SEAT_ANGLE_RIGHT_BOTH = 13,
        I_ET_5_SEAT_BOTH = 12,
        I_ET_ANGLE_RIGHT = 0,
        I_ET_ANGLE_RIGHT_FOR_FLANGE = 1,
        I_ET_ANGLE_RIGHT_FOR_WEB = 7,
        I_ET_SEAT_FOR_WEB = 4,
        I_ET_T_REINFORCED_BY_STIFF_BOTH = 18,
        I_ET_T_REINFORCED_BY_STIFF_LEFT_SEAT_BOTH = 20,
        I_ET_T_REINFORCED_BY_STIFF_RIGHT_SEAT_BOTH = 21,
        I_ET_T_REINFORCED_BY_STIFF_SEAT_BOTH = 19,
        I_ET_T_RIGHT = 6,
        I_ET_T_RIGHT_REINFORCED_BY_STIFF = 17,
        I_ET_T_RIGHT_WITH_EDGE_REINFORCEMENT = 16,
    }

    public enum IRJointExtType
    {
        I_JET_NODES_AND_BARS = 0,
        I_XT_CONNECTIONS = 1,
    }

    public enum IRJointFixedColumnBaseStiffType
    {
        FixedColumnBase_ComplexStiff = 0,
        FixedColumnBase_NoStiff = 1,
        FixedColumnBase_SimpleStiff = 2,
        FixedColumnBase_TrapezoidStiff = 3,
    }

    public enum IRJointFootBoltsArrangement
    {
        FootBoltsArrangement_Both = 0,
        FootBoltsArrangement_Horiz = 1,
        FootBoltsArrangement_Vert = 2,
    }

    public enum IRJointFootPlateType
    {
        FootPlate_None = 0,
        FootPlate_TypeAngle = 1,
        FootPlate_TypeWeld = 2,
    }

    /// <summary>
    /// Has no members in this stub, unlike the library's enum, so a value can only be stored here
    /// by casting a number; a new foot stiffener's Type is 0.
    /// </summary>
    public enum IRJointFootStiffType
    {
    }

    public enum IRJointGussetCrossProfileCutting
    {
        I_J_G_CC_LOWER_LEFT = 0,
        I_J_G_CC_LOWER_RIGHT = 1,
        I_J_G_CC_UPPER_LEFT = 2,
    }

    public enum IRJointGussetDiagonalePositionType
    {
        I_J_G_DP_FLANGE = 0,
        I_J_G_DP_FLANGE_ROT = 1,
        I_J_G_DP_PLATE = 2,
        I_J_G_DP_PLATE_ROT = 3,
    }

    public enum IRJointGussetFixType
    {
        I_J_G_FT_FIX = 0,
        I_J_G_FT_HINGE = 1,
    }

    public enum IRJointKneeMaterials
    {
        mBxP = 0,
        mRibbedConnect = 1,
        mRibbedMoment = 2,
    }

    /// <summary>
    /// Has no members in this stub, unlike the library's enum, so StiffTypeLow and StiffTypeUp can
    /// only take cast numbers and start at 0 on a new knee.
    /// </summary>
    public enum IRJointKneeReinfType
    {
    }

    public enum IRJointKneeType
    {
        I_JKT_Type1 = 0,
        I_JKT_Type2 = 1,
        cmKneeBeamToBeam = 2,
        cmKneeColumnToBeam = 3,
        cmKneeUnknown = 4,
    }

    public enum IRJointPinnedColumnBaseStiffType
    {
        PinnedColumnBase_LI = 0,
        PinnedColumnBase_LRI = 1,
        PinnedColumnBase_LRdiag = 2,
        PinnedColumnBase_Ldiag = 3,
        PinnedColumnBase_NoStiff = 4,
        PinnedColumnBase_RI = 5,
        PinnedColumnBase_Rdiag = 6,
        PinnedColumnBase_SimpleStiff = 7,
        PinnedColumnBase_TrapezoidStiff = 8,
    }

    public enum IRJointTubeType
    {
        KT_Joint_tube_type = 0,
        K_Joint_tube_type = 1,
        N_Joint_tube_type = 2,
        T_Joint_tube_type = 3,
        X_Joint_tube_type = 4,
        Y_Joint_tube_type = 5,
    }

    public enum IRJointWebType
    {
        cmOneBilateralWeb = 0,
        cmTwoBilateralWeb = 1,
    }

    public enum IRJointWedgeType
    {
        WedgeType_I = 0,
        WedgeType_L = 1,
        WedgeType_None = 2,
        WedgeType_T = 3,
        WedgeType_X = 4,
    }

    public enum IRJointWeldType
    {
        I_JWT_Fillet = 0,
        I_JWT_Fully = 1,
        I_WT_BUTT = I_JWT_Fully,
        I_WT_FILLET = I_JWT_Fillet,
    }

    public enum RJointCoeffPunchingMethodType
    {
        BAEL = 0,
        CM66 = 1,
    }

    public interface IRJointConnectionServer
    {
        RJointConnectionInfo CreateInfo();
        RJointConnectionInfo GetInfo(int number);
        RJointConnection Get(int number);
        RJointConnection Create(IRJointConnectionType type);
        void Delete(int number);
        void SetExt(IRJointExtType ext);
        RobotNumbersArray GetAllNumbers();
    }

    public interface RJointConnectionServer : IRJointConnectionServer
    {
    }

    [Serializable]
    public partial class RJointConnectionServerClass : RJointConnectionServer
    {
    }

    public interface IRJointConnection
    {
        void SetToRobot(IRJointConnectionInfo info);
    }

    public interface RJointConnection : IRJointConnection
    {
    }

    [Serializable]
    public partial class RJointConnectionClass : RJointConnectionBase, RJointConnection
    {
    }

    public interface IRJointConnectionInfo
    {
        int Number { get; set; }
        string Name { get; set; }
        int Node { get; set; }
        int UniqueId { get; set; }
        IRJointConnectionType Type { get; set; }
        IRJointConnectionDefType DefType { get; set; }
        RobotNumbersArray Elements { get; set; }
    }

    public interface RJointConnectionInfo : IRJointConnectionInfo
    {
    }

    [Serializable]
    public partial class RJointConnectionInfoClass : RJointConnectionInfo
    {
        public int Number { get; set; }
        public string Name { get; set; } = "";
        public int Node { get; set; }
        public int UniqueId { get; set; }
        public IRJointConnectionType Type { get; set; }
        public IRJointConnectionDefType DefType { get; set; }
        public RobotNumbersArray Elements { get; set; } = new RobotNumbersArrayClass();
    }

    public interface IRJointProfile
    {
        int BarNumber { get; set; }
        string Section { get; set; }
        string Material { get; set; }
        double Angle { get; set; }
        void EditComponent(IRJointComponentType type);
        double get_AngleExt(IRJointAngleUnit unit);
        void set_AngleExt(IRJointAngleUnit unit, double value);
    }

    public interface RJointProfile : IRJointProfile
    {
    }

    [Serializable]
    public partial class RJointProfileClass : RJointProfile
    {
        public int BarNumber { get; set; }
        public string Section { get; set; } = "";
        public string Material { get; set; } = "";
        public double Angle { get; set; }
        public void EditComponent(IRJointComponentType type) { }
    }

    public interface IRJointWeld
    {
        double Thick { get; set; }
        IRJointWeldType Type { get; set; }
    }

    public interface RJointWeld : IRJointWeld
    {
    }

    [Serializable]
    public partial class RJointWeldClass : RJointWeld
    {
        public double Thick { get; set; }
        public IRJointWeldType Type { get; set; }
    }

    public interface IRJointPlate
    {
        int Exist { get; set; }
        double Length { get; set; }
        double Width { get; set; }
        double Thick { get; set; }
    }

    public interface RJointPlate : IRJointPlate
    {
    }

    [Serializable]
    public partial class RJointPlateClass : RJointPlate
    {
        public int Exist { get; set; }
        public double Length { get; set; }
        public double Width { get; set; }
        public double Thick { get; set; }
    }

    public interface IRJointAngle
    {
        RJointProfile Profile { get; set; }
        double DistFromUpperBeamEdge { get; set; }
        double Length { get; set; }
        IRJointAngleProfilePosition ProfilePosition { get; set; }
    }

    public interface RJointAngle : IRJointAngle
    {
    }

    [Serializable]
    public partial class RJointAngleClass : RJointAngle
    {
        public RJointProfile Profile { get; set; } = new RJointProfileClass();
        public double DistFromUpperBeamEdge { get; set; }
        public double Length { get; set; }
        public IRJointAngleProfilePosition ProfilePosition { get; set; }
    }

    public interface IRJointBeamCut
    {
        double Length { get; set; }
        double HeightLower { get; set; }
        double HeightUpper { get; set; }
    }

    public interface RJointBeamCut : IRJointBeamCut
    {
    }

    [Serializable]
    public partial class RJointBeamCutClass : RJointBeamCut
    {
        public double Length { get; set; }
        public double HeightLower { get; set; }
        public double HeightUpper { get; set; }
    }

    public interface IRJointBeamColumn : RJointConnection
    {
        RJointProfile Column { get; set; }
        RJointProfile BeamLeft { get; set; }
        RJointProfile BeamRight { get; set; }
        bool BeamLeftExist { get; set; }
        bool IsSymetric { get; set; }
        RJointBeamCut BeamLeftCutEnd { get; set; }
        RJointBeamCut BeamRightCutEnd { get; set; }
        double DistColumnToBeamLeft { get; set; }
        double DistColumnToBeamRight { get; set; }
        IRJointBeamColumnElementType ElementType { get; set; }
        RJointBeamAngle AngleLeft { get; set; }
        RJointBeamAngle AngleRight { get; set; }
        RJointBeamPlate PlateLeft { get; set; }
        RJointBeamPlate PlateRight { get; set; }
        RJointBeamColumnFlangePlate BracketLeftUp { get; set; }
        RJointBeamColumnFlangePlate BracketLeftDown { get; set; }
        RJointBeamColumnFlangePlate BracketRightUp { get; set; }
        RJointBeamColumnFlangePlate BracketRightDown { get; set; }
        RJointBeamSeatL LSeatLeftUp { get; set; }
        RJointBeamSeatL LSeatLeftDown { get; set; }
        RJointBeamSeatL LSeatRightUp { get; set; }
        RJointBeamSeatL LSeatRightDown { get; set; }
        RJointBeamSeatT TSeatLeftUp { get; set; }
        RJointBeamSeatT TSeatLeftDown { get; set; }
        RJointBeamSeatT TSeatRightUp { get; set; }
        RJointBeamSeatT TSeatRightDown { get; set; }
        RobotNamesArray BoltsClassVector { get; set; }
        RobotNamesArray BoltsDimensionNamesVector { get; set; }
        RobotValuesArray BoltsDimensionsVector { get; set; }
    }

    public interface RJointBeamColumn : IRJointBeamColumn
    {
    }

    [Serializable]
    public partial class RJointBeamColumnClass : RJointConnectionBase, RJointBeamColumn
    {
        public RJointProfile Column { get; set; } = new RJointProfileClass();
        public RJointProfile BeamLeft { get; set; } = new RJointProfileClass();
        public RJointProfile BeamRight { get; set; } = new RJointProfileClass();
        public bool BeamLeftExist { get; set; }
        public bool IsSymetric { get; set; }
        public RJointBeamCut BeamLeftCutEnd { get; set; } = new RJointBeamCutClass();
        public RJointBeamCut BeamRightCutEnd { get; set; } = new RJointBeamCutClass();
        public double DistColumnToBeamLeft { get; set; }
        public double DistColumnToBeamRight { get; set; }
        public IRJointBeamColumnElementType ElementType { get; set; }
        public RJointBeamAngle AngleLeft { get; set; } = new RJointBeamAngleClass();
        public RJointBeamAngle AngleRight { get; set; } = new RJointBeamAngleClass();
        public RJointBeamPlate PlateLeft { get; set; } = new RJointBeamPlateClass();
        public RJointBeamPlate PlateRight { get; set; } = new RJointBeamPlateClass();
        public RJointBeamColumnFlangePlate BracketLeftUp { get; set; } = new RJointBeamColumnFlangePlateClass();
        public RJointBeamColumnFlangePlate BracketLeftDown { get; set; } = new RJointBeamColumnFlangePlateClass();
        public RJointBeamColumnFlangePlate BracketRightUp { get; set; } = new RJointBeamColumnFlangePlateClass();
        public RJointBeamColumnFlangePlate BracketRightDown { get; set; } = new RJointBeamColumnFlangePlateClass();
        public RJointBeamSeatL LSeatLeftUp { get; set; } = new RJointBeamSeatLClass();
        public RJointBeamSeatL LSeatLeftDown { get; set; } = new RJointBeamSeatLClass();
        public RJointBeamSeatL LSeatRightUp { get; set; } = new RJointBeamSeatLClass();
        public RJointBeamSeatL LSeatRightDown { get; set; } = new RJointBeamSeatLClass();
        public RJointBeamSeatT TSeatLeftUp { get; set; } = new RJointBeamSeatTClass();
        public RJointBeamSeatT TSeatLeftDown { get; set; } = new RJointBeamSeatTClass();
        public RJointBeamSeatT TSeatRightUp { get; set; } = new RJointBeamSeatTClass();
        public RJointBeamSeatT TSeatRightDown { get; set; } = new RJointBeamSeatTClass();
        public RobotNamesArray BoltsClassVector { get; set; } = RJointBoltDatabase.Copy<RobotNamesArrayClass, string>(RJointBoltDatabase.Classes);
        public RobotNamesArray BoltsDimensionNamesVector { get; set; } = RJointBoltDatabase.Copy<RobotNamesArrayClass, string>(RJointBoltDatabase.Names);
        public RobotValuesArray BoltsDimensionsVector { get; set; } = RJointBoltDatabase.Copy<RobotValuesArrayClass, double>(RJointBoltDatabase.Diameters);
    }

    public interface IRJointBeamAngle
    {
        int CenterElement { get; set; }
        IRJointConnectorsType ConnectorsBeam { get; set; }
        IRJointConnectorsType ConnectorsMain { get; set; }
        RJointAngle Element { get; set; }
        RJointWeld WeldsBeam { get; set; }
        RJointWeld WeldsMain { get; set; }
        RJointBeamBolts BoltsBeam { get; set; }
        RJointMainBolts BoltsMain { get; set; }
    }

    public interface RJointBeamAngle : IRJointBeamAngle
    {
    }

    [Serializable]
    public partial class RJointBeamAngleClass : RJointBeamAngle
    {
        public int CenterElement { get; set; }
        public IRJointConnectorsType ConnectorsBeam { get; set; }
        public IRJointConnectorsType ConnectorsMain { get; set; }
        public RJointAngle Element { get; set; } = new RJointAngleClass();
        public RJointWeld WeldsBeam { get; set; } = new RJointWeldClass();
        public RJointWeld WeldsMain { get; set; } = new RJointWeldClass();
        public RJointBeamBolts BoltsBeam { get; set; } = new RJointBeamBoltsClass();
        public RJointMainBolts BoltsMain { get; set; } = new RJointMainBoltsClass();
    }

    public interface IRJointBeamBolts
    {
        int CenterElement { get; set; }
        string ClassName { get; set; }
        int Cols { get; set; }
        int Rows { get; set; }
        int Diameter { get; set; }
        string DiameterName { get; set; }
        double DistFromUpperBeamEdge { get; set; }
        double DistFromVertBeamEdge { get; set; }
        double SpacingH { get; set; }
        double SpacingV { get; set; }
    }

    public interface RJointBeamBolts : IRJointBeamBolts
    {
    }

    [Serializable]
    public partial class RJointBeamBoltsClass : RJointBeamBolts
    {
        public int CenterElement { get; set; }
        public string ClassName { get; set; } = "";
        public int Cols { get; set; } = RJointBoltDefaults.Cols;
        public int Rows { get; set; } = RJointBoltDefaults.Rows;
        public int Diameter { get; set; }
        public string DiameterName { get; set; } = "";
        public double DistFromUpperBeamEdge { get; set; }
        public double DistFromVertBeamEdge { get; set; }
        public double SpacingH { get; set; } = RJointBoltDefaults.Spacing;
        public double SpacingV { get; set; } = RJointBoltDefaults.Spacing;
    }

    public interface IRJointMainBolts
    {
        int CenterElement { get; set; }
        string ClassName { get; set; }
        int Cols { get; set; }
        int Rows { get; set; }
        int Diameter { get; set; }
        string DiameterName { get; set; }
        double DistFromUpperElementEdge { get; set; }
        double DistFromVertElementEdge { get; set; }
        double SpacingH { get; set; }
        double SpacingV { get; set; }
    }

    public interface RJointMainBolts : IRJointMainBolts
    {
    }

    [Serializable]
    public partial class RJointMainBoltsClass : RJointMainBolts
    {
        public int CenterElement { get; set; }
        public string ClassName { get; set; } = "";
        public int Cols { get; set; } = RJointBoltDefaults.Cols;
        public int Rows { get; set; } = RJointBoltDefaults.Rows;
        public int Diameter { get; set; }
        public string DiameterName { get; set; } = "";
        public double DistFromUpperElementEdge { get; set; }
        public double DistFromVertElementEdge { get; set; }
        public double SpacingH { get; set; } = RJointBoltDefaults.Spacing;
        public double SpacingV { get; set; } = RJointBoltDefaults.Spacing;
    }

    public interface IRJointBeamSeatMainBolts
    {
        int CenterElement { get; set; }
        string ClassName { get; set; }
        int Cols { get; set; }
        int Rows { get; set; }
        int Diameter { get; set; }
        string DiameterName { get; set; }
        double DistFromFlangeEdge { get; set; }
        double DistFromVertElementEdge { get; set; }
        double SpacingH { get; set; }
        double SpacingV { get; set; }
    }

    public interface RJointBeamSeatMainBolts : IRJointBeamSeatMainBolts
    {
    }

    [Serializable]
    public partial class RJointBeamSeatMainBoltsClass : RJointBeamSeatMainBolts
    {
        public int CenterElement { get; set; }
        public string ClassName { get; set; } = "";
        public int Cols { get; set; } = RJointBoltDefaults.Cols;
        public int Rows { get; set; } = RJointBoltDefaults.Rows;
        public int Diameter { get; set; }
        public string DiameterName { get; set; } = "";
        public double DistFromFlangeEdge { get; set; }
        public double DistFromVertElementEdge { get; set; }
        public double SpacingH { get; set; } = RJointBoltDefaults.Spacing;
        public double SpacingV { get; set; } = RJointBoltDefaults.Spacing;
    }

    public interface IRJointBeamPlate
    {
        int CenterElement { get; set; }
        IRJointConnectorsType ConnectorsType { get; set; }
        double DistFromUpperBeamEdge { get; set; }
        double Height { get; set; }
        double Length { get; set; }
        double Thick { get; set; }
        string Material { get; set; }
        bool OneSided { get; set; }
        RJointWeld WeldsBeam { get; set; }
        RJointWeld WeldsMain { get; set; }
        RJointBeamBolts BoltsBeam { get; set; }
        RJointMainBolts BoltsMain { get; set; }
    }

    public interface RJointBeamPlate : IRJointBeamPlate
    {
    }

    [Serializable]
    public partial class RJointBeamPlateClass : RJointBeamPlate
    {
        public int CenterElement { get; set; }
        public IRJointConnectorsType ConnectorsType { get; set; }
        public double DistFromUpperBeamEdge { get; set; }
        public double Height { get; set; }
        public double Length { get; set; }
        public double Thick { get; set; }
        public string Material { get; set; } = "";
        public bool OneSided { get; set; }
        public RJointWeld WeldsBeam { get; set; } = new RJointWeldClass();
        public RJointWeld WeldsMain { get; set; } = new RJointWeldClass();
        public RJointBeamBolts BoltsBeam { get; set; } = new RJointBeamBoltsClass();
        public RJointMainBolts BoltsMain { get; set; } = new RJointMainBoltsClass();
    }

    public interface IRJointBeamColumnFlangePlate
    {
        IRJointConnectorsType ConnectorsType { get; set; }
        double Height { get; set; }
        double Length { get; set; }
        double Thick { get; set; }
        string Material { get; set; }
        RJointWeld WeldsFlange { get; set; }
        RJointWeld WeldsMain { get; set; }
        RJointMainBolts Bolts { get; set; }
    }

    public interface RJointBeamColumnFlangePlate : IRJointBeamColumnFlangePlate
    {
    }

    [Serializable]
    public partial class RJointBeamColumnFlangePlateClass : RJointBeamColumnFlangePlate
    {
        public IRJointConnectorsType ConnectorsType { get; set; }
        public double Height { get; set; }
        public double Length { get; set; }
        public double Thick { get; set; }
        public string Material { get; set; } = "";
        public RJointWeld WeldsFlange { get; set; } = new RJointWeldClass();
        public RJointWeld WeldsMain { get; set; } = new RJointWeldClass();
        public RJointMainBolts Bolts { get; set; } = new RJointMainBoltsClass();
    }

    public interface IRJointBeamSeatL
    {
        int Exist { get; set; }
        IRJointConnectorsType ConnectorsToBeam { get; set; }
        IRJointConnectorsType ConnectorsToMain { get; set; }
        double Length { get; set; }
        string Material { get; set; }
        RJointProfile Profile { get; set; }
        IRJointAngleProfilePosition ProfilePosition { get; set; }
        RJointWeld WeldsBeam { get; set; }
        RJointWeld WeldsMain { get; set; }
        RJointMainBolts BoltsBeam { get; set; }
        RJointBeamSeatMainBolts BoltsMain { get; set; }
    }

    public interface RJointBeamSeatL : IRJointBeamSeatL
    {
    }

    [Serializable]
    public partial class RJointBeamSeatLClass : RJointBeamSeatL
    {
        public int Exist { get; set; }
        public IRJointConnectorsType ConnectorsToBeam { get; set; }
        public IRJointConnectorsType ConnectorsToMain { get; set; }
        public double Length { get; set; }
        public string Material { get { return Profile.Material; } set { Profile.Material = value; } } // the seat's material is its profile's
        public RJointProfile Profile { get; set; } = new RJointProfileClass();
        public IRJointAngleProfilePosition ProfilePosition { get; set; }
        public RJointWeld WeldsBeam { get; set; } = new RJointWeldClass();
        public RJointWeld WeldsMain { get; set; } = new RJointWeldClass();
        public RJointMainBolts BoltsBeam { get; set; } = new RJointMainBoltsClass();
        public RJointBeamSeatMainBolts BoltsMain { get; set; } = new RJointBeamSeatMainBoltsClass();
    }

    public interface IRJointBeamSeatT
    {
        int Exist { get; set; }
        IRJointConnectorsType ConnectorsToBeam { get; set; }
        IRJointConnectorsType ConnectorsToMain { get; set; }
        double Length { get; set; }
        string Material { get; set; }
        RJointProfile Profile { get; set; }
        RJointWeld WeldsBeam { get; set; }
        RJointWeld WeldsMain { get; set; }
        RJointMainBolts BoltsBeam { get; set; }
        RJointBeamSeatMainBolts BoltsMain { get; set; }
    }

    public interface RJointBeamSeatT : IRJointBeamSeatT
    {
    }

    [Serializable]
    public partial class RJointBeamSeatTClass : RJointBeamSeatT
    {
        public int Exist { get; set; }
        public IRJointConnectorsType ConnectorsToBeam { get; set; }
        public IRJointConnectorsType ConnectorsToMain { get; set; }
        public double Length { get; set; }
        public string Material { get { return Profile.Material; } set { Profile.Material = value; } } // the seat's material is its profile's
        public RJointProfile Profile { get; set; } = new RJointProfileClass();
        public RJointWeld WeldsBeam { get; set; } = new RJointWeldClass();
        public RJointWeld WeldsMain { get; set; } = new RJointWeldClass();
        public RJointMainBolts BoltsBeam { get; set; } = new RJointMainBoltsClass();
        public RJointBeamSeatMainBolts BoltsMain { get; set; } = new RJointBeamSeatMainBoltsClass();
    }

    public interface IRJointBeamGirder : RJointConnection
    {
        RJointProfile Girder { get; set; }
        RJointBeamGirderBeam BeamLeft { get; set; }
        RJointBeamGirderBeam BeamRight { get; set; }
        bool BeamLeftExist { get; set; }
        bool IsSymetric { get; set; }
        double DistGirderToBeamLeft { get; set; }
        double DistGirderToBeamRight { get; set; }
        double DistGirderFlangeToBeamFlangeLeft { get; set; }
        double DistGirderFlangeToBeamFlangeRight { get; set; }
        IRJointElementType ElementType { get; set; }
        RJointBeamGirderAngle AngleLeft { get; set; }
        RJointBeamGirderAngle AngleRight { get; set; }
        RJointBeamPlate PlateLeft { get; set; }
        RJointBeamPlate PlateRight { get; set; }
        RJointBeamGirderSeat SeatLeftUp { get; set; }
        RJointBeamGirderSeat SeatLeftDown { get; set; }
        RJointBeamGirderSeat SeatRightUp { get; set; }
        RJointBeamGirderSeat SeatRightDown { get; set; }
        RJointBeamGirderStiffener StiffenerLeft { get; set; }
        RJointBeamGirderStiffener StiffenerRight { get; set; }
        RobotNamesArray BoltsClassVector { get; set; }
        RobotNamesArray BoltsDimensionNamesVector { get; set; }
        RobotValuesArray BoltsDimensionsVector { get; set; }
    }

    public interface RJointBeamGirder : IRJointBeamGirder
    {
    }

    [Serializable]
    public partial class RJointBeamGirderClass : RJointConnectionBase, RJointBeamGirder
    {
        public RJointProfile Girder { get; set; } = new RJointProfileClass();
        public RJointBeamGirderBeam BeamLeft { get; set; } = new RJointBeamGirderBeamClass();
        public RJointBeamGirderBeam BeamRight { get; set; } = new RJointBeamGirderBeamClass();
        public bool BeamLeftExist { get; set; }
        public bool IsSymetric { get; set; }
        public double DistGirderToBeamLeft { get; set; }
        public double DistGirderToBeamRight { get; set; }
        public double DistGirderFlangeToBeamFlangeLeft { get; set; }
        public double DistGirderFlangeToBeamFlangeRight { get; set; }
        public IRJointElementType ElementType { get; set; }
        public RJointBeamGirderAngle AngleLeft { get; set; } = new RJointBeamGirderAngleClass();
        public RJointBeamGirderAngle AngleRight { get; set; } = new RJointBeamGirderAngleClass();
        public RJointBeamPlate PlateLeft { get; set; } = new RJointBeamPlateClass();
        public RJointBeamPlate PlateRight { get; set; } = new RJointBeamPlateClass();
        public RJointBeamGirderSeat SeatLeftUp { get; set; } = new RJointBeamGirderSeatClass();
        public RJointBeamGirderSeat SeatLeftDown { get; set; } = new RJointBeamGirderSeatClass();
        public RJointBeamGirderSeat SeatRightUp { get; set; } = new RJointBeamGirderSeatClass();
        public RJointBeamGirderSeat SeatRightDown { get; set; } = new RJointBeamGirderSeatClass();
        public RJointBeamGirderStiffener StiffenerLeft { get; set; } = new RJointBeamGirderStiffenerClass();
        public RJointBeamGirderStiffener StiffenerRight { get; set; } = new RJointBeamGirderStiffenerClass();
        public RobotNamesArray BoltsClassVector { get; set; } = RJointBoltDatabase.Copy<RobotNamesArrayClass, string>(RJointBoltDatabase.Classes);
        public RobotNamesArray BoltsDimensionNamesVector { get; set; } = RJointBoltDatabase.Copy<RobotNamesArrayClass, string>(RJointBoltDatabase.Names);
        public RobotValuesArray BoltsDimensionsVector { get; set; } = RJointBoltDatabase.Copy<RobotValuesArrayClass, double>(RJointBoltDatabase.Diameters);
    }

    public interface IRJointBeamGirderBeam
    {
        RJointProfile Profile { get; set; }
        RJointBeamCut CutEnd { get; set; }
    }

    public interface RJointBeamGirderBeam : IRJointBeamGirderBeam
    {
    }

    [Serializable]
    public partial class RJointBeamGirderBeamClass : RJointBeamGirderBeam
    {
        public RJointProfile Profile { get; set; } = new RJointProfileClass();
        public RJointBeamCut CutEnd { get; set; } = new RJointBeamCutClass();
    }

    public interface IRJointBeamGirderAngle
    {
        int CenterElement { get; set; }
        IRJointConnectorsType ConnectorsBeam { get; set; }
        IRJointConnectorsType ConnectorsMain { get; set; }
        RJointAngle Element { get; set; }
        RJointWeld WeldsBeam { get; set; }
        RJointWeld WeldsMain { get; set; }
        RJointBeamBolts BoltsBeam { get; set; }
        RJointMainBolts BoltsMain { get; set; }
    }

    public interface RJointBeamGirderAngle : IRJointBeamGirderAngle
    {
    }

    [Serializable]
    public partial class RJointBeamGirderAngleClass : RJointBeamGirderAngle
    {
        public int CenterElement { get; set; }
        public IRJointConnectorsType ConnectorsBeam { get; set; }
        public IRJointConnectorsType ConnectorsMain { get; set; }
        public RJointAngle Element { get; set; } = new RJointAngleClass();
        public RJointWeld WeldsBeam { get; set; } = new RJointWeldClass();
        public RJointWeld WeldsMain { get; set; } = new RJointWeldClass();
        public RJointBeamBolts BoltsBeam { get; set; } = new RJointBeamBoltsClass();
        public RJointMainBolts BoltsMain { get; set; } = new RJointMainBoltsClass();
    }

    public interface IRJointBeamGirderSeat
    {
        int Exist { get; set; }
        IRJointConnectorsType ConnectorsToBeamFlange { get; set; }
        IRJointConnectorsType ConnectorsToWebType { get; set; }
        double Length { get; set; }
        string Material { get; set; }
        RJointProfile Profile { get; set; }
        IRJointAngleProfilePosition ProfilePosition { get; set; }
        RJointWeld WeldsBeam { get; set; }
        RJointWeld WeldsGirder { get; set; }
        RJointBeamGirderSeatBolts BoltsBeam { get; set; }
        RJointBeamGirderSeatBolts BoltsGirder { get; set; }
    }

    public interface RJointBeamGirderSeat : IRJointBeamGirderSeat
    {
    }

    [Serializable]
    public partial class RJointBeamGirderSeatClass : RJointBeamGirderSeat
    {
        public int Exist { get; set; }
        public IRJointConnectorsType ConnectorsToBeamFlange { get; set; }
        public IRJointConnectorsType ConnectorsToWebType { get; set; }
        public double Length { get; set; }
        public string Material { get { return Profile.Material; } set { Profile.Material = value; } } // the seat's material is its profile's
        public RJointProfile Profile { get; set; } = new RJointProfileClass();
        public IRJointAngleProfilePosition ProfilePosition { get; set; }
        public RJointWeld WeldsBeam { get; set; } = new RJointWeldClass();
        public RJointWeld WeldsGirder { get; set; } = new RJointWeldClass();
        public RJointBeamGirderSeatBolts BoltsBeam { get; set; } = new RJointBeamGirderSeatBoltsClass();
        public RJointBeamGirderSeatBolts BoltsGirder { get; set; } = new RJointBeamGirderSeatBoltsClass();
    }

    public interface IRJointBeamGirderSeatBolts
    {
        int CenterElement { get; set; }
        string ClassName { get; set; }
        int Cols { get; set; }
        int Rows { get; set; }
        int Diameter { get; set; }
        string DiameterName { get; set; }
        double DistFromPerpendicularArmEdge { get; set; }
        double DistFromVertEdge { get; set; }
        double SpacingH { get; set; }
        double SpacingV { get; set; }
    }

    public interface RJointBeamGirderSeatBolts : IRJointBeamGirderSeatBolts
    {
    }

    [Serializable]
    public partial class RJointBeamGirderSeatBoltsClass : RJointBeamGirderSeatBolts
    {
        public int CenterElement { get; set; }
        public string ClassName { get; set; } = "";
        public int Cols { get; set; } = RJointBoltDefaults.Cols;
        public int Rows { get; set; } = RJointBoltDefaults.Rows;
        public int Diameter { get; set; }
        public string DiameterName { get; set; } = "";
        public double DistFromPerpendicularArmEdge { get; set; }
        public double DistFromVertEdge { get; set; }
        public double SpacingH { get; set; } = RJointBoltDefaults.Spacing;
        public double SpacingV { get; set; } = RJointBoltDefaults.Spacing;
    }

    public interface IRJointBeamGirderStiffener
    {
        IRJointConnectorsType ConnectorsType { get; set; }
        double CutEdge { get; set; }
        double CutHeightDown { get; set; }
        double CutHeightUp { get; set; }
        double CutLength { get; set; }
        double Length { get; set; }
        double Thick { get; set; }
        string Material { get; set; }
        RJointWeld WeldsBeam { get; set; }
        RJointBeamBolts BoltsBeam { get; set; }
    }

    public interface RJointBeamGirderStiffener : IRJointBeamGirderStiffener
    {
    }

    [Serializable]
    public partial class RJointBeamGirderStiffenerClass : RJointBeamGirderStiffener
    {
        public IRJointConnectorsType ConnectorsType { get; set; }
        public double CutEdge { get; set; }
        public double CutHeightDown { get; set; }
        public double CutHeightUp { get; set; }
        public double CutLength { get; set; }
        public double Length { get; set; }
        public double Thick { get; set; }
        public string Material { get; set; } = "";
        public RJointWeld WeldsBeam { get; set; } = new RJointWeldClass();
        public RJointBeamBolts BoltsBeam { get; set; } = new RJointBeamBoltsClass();
    }

    public interface IRJointKnee : RJointConnection
    {
        IRJointConnectionType Type { get; set; }
        IRJointKneeType KneeType { get; set; }
        int IsBolted { get; set; }
        string DefComponentMaterial { get; set; }
        int IsDefComponentMaterialSet { get; set; }
        RJointProfile Beam { get; set; }
        RJointProfile Column { get; set; }
        RJointKneeBolts Bolts { get; set; }
        RobotNamesArray BoltsClassVector { get; set; }
        RobotNamesArray BoltsDimensionNamesVector { get; set; }
        RobotValuesArray BoltsDimensionsVector { get; set; }
        RJointKneeBracket BracketLow { get; set; }
        RJointKneeBracket BracketUp { get; set; }
        IRJointKneeReinfType StiffTypeLow { get; set; }
        IRJointKneeReinfType StiffTypeUp { get; set; }
        RJointPlate VStiffLow { get; set; }
        RJointPlate VStiffUp { get; set; }
        RJointKneeCodeParamsCM66 CodeParamsCM66 { get; set; }
        RJointKneeCodeParamsEC32 CodeParamsEC32 { get; set; }
        RJointKneeCodeParamsPN90 CodeParamsPN90 { get; set; }
        RJointPlate FlanPlateLower { get; set; }
        RJointPlate FlanPlateUpper { get; set; }
        double FlanPlatePosLower { get; set; }
        double FlanPlatePosUpper { get; set; }
        RJointKneeMaterial MaterPlates { get; set; }
        RJointPlate Plate { get; set; }
        double PlatePosition { get; set; }
        double PlatePositionLow { get; set; }
        RJointKneeStiffDiag StiffDiag { get; set; }
        RJointPlate TensionPlateLow { get; set; }
        RJointPlate TensionPlateUp { get; set; }
        RJointKneeStiffener WebBeamStiffenerVLower { get; set; }
        RJointKneeStiffener WebBeamStiffenerVUpper { get; set; }
        RJointKneeStiffener WebColumnStiffenerHLower { get; set; }
        RJointKneeStiffener WebColumnStiffenerHUpper { get; set; }
        RJointKneeWebPlate WebPlate { get; set; }
        int WebStiffType { get; set; }
        RJointWeld WeldBracketDownFlange { get; set; }
        RJointWeld WeldBracketUpFlange { get; set; }
        RJointWeld WeldFlange { get; set; }
        RJointWeld WeldStiff { get; set; }
        RJointWeld WeldWeb { get; set; }
        string get_Material(IRJointKneeMaterials part);
        void set_Material(IRJointKneeMaterials part, string name);
    }

    public interface RJointKnee : IRJointKnee
    {
    }

    [Serializable]
    public partial class RJointKneeClass : RJointConnectionBase, RJointKnee
    {
        /// <summary>Bolted (cmBolted) or welded, one state with IsBolted; a new knee is bolted.</summary>
        public IRJointConnectionType Type { get { return IsBolted == 1 ? IRJointConnectionType.cmBolted : IRJointConnectionType.I_JCT_NONE; } set { IsBolted = value == IRJointConnectionType.cmBolted ? 1 : 0; } }
        public IRJointKneeType KneeType { get; set; }
        public int IsBolted { get; set; } = 1;
        public string DefComponentMaterial { get; set; } = "";
        public int IsDefComponentMaterialSet { get; set; }
        public RJointProfile Beam { get; set; } = new RJointProfileClass();
        public RJointProfile Column { get; set; } = new RJointProfileClass();
        public RJointKneeBolts Bolts { get; set; } = new RJointKneeBoltsClass();
        public RobotNamesArray BoltsClassVector { get; set; } = RJointBoltDatabase.Copy<RobotNamesArrayClass, string>(RJointBoltDatabase.Classes);
        public RobotNamesArray BoltsDimensionNamesVector { get; set; } = RJointBoltDatabase.Copy<RobotNamesArrayClass, string>(RJointBoltDatabase.Names);
        public RobotValuesArray BoltsDimensionsVector { get; set; } = RJointBoltDatabase.Copy<RobotValuesArrayClass, double>(RJointBoltDatabase.Diameters);
        public RJointKneeBracket BracketLow { get; set; } = new RJointKneeBracketClass();
        public RJointKneeBracket BracketUp { get; set; } = new RJointKneeBracketClass();
        public IRJointKneeReinfType StiffTypeLow { get; set; }
        public IRJointKneeReinfType StiffTypeUp { get; set; }
        public RJointPlate VStiffLow { get; set; } = new RJointPlateClass();
        public RJointPlate VStiffUp { get; set; } = new RJointPlateClass();
        public RJointKneeCodeParamsCM66 CodeParamsCM66 { get; set; } = new RJointKneeCodeParamsCM66Class();
        public RJointKneeCodeParamsEC32 CodeParamsEC32 { get; set; } = new RJointKneeCodeParamsEC32Class();
        public RJointKneeCodeParamsPN90 CodeParamsPN90 { get; set; } = new RJointKneeCodeParamsPN90Class();
        public RJointPlate FlanPlateLower { get; set; } = new RJointPlateClass();
        public RJointPlate FlanPlateUpper { get; set; } = new RJointPlateClass();
        public double FlanPlatePosLower { get; set; }
        public double FlanPlatePosUpper { get; set; }
        public RJointKneeMaterial MaterPlates { get; set; } = new RJointKneeMaterialClass();
        public RJointPlate Plate { get; set; } = new RJointPlateClass();
        public double PlatePosition { get; set; }
        public double PlatePositionLow { get; set; }
        public RJointKneeStiffDiag StiffDiag { get; set; } = new RJointKneeStiffDiagClass();
        public RJointPlate TensionPlateLow { get; set; } = new RJointPlateClass();
        public RJointPlate TensionPlateUp { get; set; } = new RJointPlateClass();
        public RJointKneeStiffener WebBeamStiffenerVLower { get; set; } = new RJointKneeStiffenerClass();
        public RJointKneeStiffener WebBeamStiffenerVUpper { get; set; } = new RJointKneeStiffenerClass();
        public RJointKneeStiffener WebColumnStiffenerHLower { get; set; } = new RJointKneeStiffenerClass();
        public RJointKneeStiffener WebColumnStiffenerHUpper { get; set; } = new RJointKneeStiffenerClass();
        public RJointKneeWebPlate WebPlate { get; set; } = new RJointKneeWebPlateClass();
        public int WebStiffType { get; set; }
        public RJointWeld WeldBracketDownFlange { get; set; } = new RJointWeldClass();
        public RJointWeld WeldBracketUpFlange { get; set; } = new RJointWeldClass();
        public RJointWeld WeldFlange { get; set; } = new RJointWeldClass();
        public RJointWeld WeldStiff { get; set; } = new RJointWeldClass();
        public RJointWeld WeldWeb { get; set; } = new RJointWeldClass();
    }

    public interface IRJointKneeBolts
    {
        string ClassName { get; set; }
        int Cols { get; set; }
        int Rows { get; set; }
        double Diameter { get; set; }
        string DiameterName { get; set; }
        int EqualSpac { get; set; }
        double Height1 { get; set; }
        int Symmetry { get; set; }
        RobotValuesArray QuantityH { get; set; }
        RobotValuesArray SpacingH { get; set; }
        RobotValuesArray SpacingV { get; set; }
    }

    public interface RJointKneeBolts : IRJointKneeBolts
    {
    }

    [Serializable]
    public partial class RJointKneeBoltsClass : RJointKneeBolts
    {
        public string ClassName { get; set; } = "";
        public int Cols { get; set; }
        public int Rows { get; set; }
        public double Diameter { get; set; }
        public string DiameterName { get { return diameterName; } set { diameterName = value; int i = RJointBoltDatabase.Names.IndexOf(value); if (i >= 0) Diameter = RJointBoltDatabase.Diameters[i]; } }
        public int EqualSpac { get; set; }
        public double Height1 { get; set; }
        public int Symmetry { get; set; }
        public RobotValuesArray QuantityH { get { return Filled(quantityH, Rows, Cols > 0 ? Cols : 2); } set { quantityH = value; } }
        public RobotValuesArray SpacingH { get { return Filled(spacingH, Cols / 2 + 1, RJointBoltDefaults.Spacing); } set { spacingH = value; } }
        public RobotValuesArray SpacingV { get { return Filled(spacingV, Rows - 1, RJointBoltDefaults.Spacing); } set { spacingV = value; } }
    }

    public interface IRJointKneeMaterial
    {
        string Name { get; set; }
    }

    public interface RJointKneeMaterial : IRJointKneeMaterial
    {
    }

    [Serializable]
    public partial class RJointKneeMaterialClass : RJointKneeMaterial
    {
        public string Name { get; set; } = "";
    }

    public interface IRJointKneeStiffDiag
    {
        string Material { get; set; }
        double Thick { get; set; }
        int Type { get; set; }
    }

    public interface RJointKneeStiffDiag : IRJointKneeStiffDiag
    {
    }

    [Serializable]
    public partial class RJointKneeStiffDiagClass : RJointKneeStiffDiag
    {
        public string Material { get; set; } = "";
        public double Thick { get; set; }
        public int Type { get; set; }
    }

    public interface IRJointKneeStiffener
    {
        int Exist { get; set; }
        double Length { get; set; }
        double Width { get; set; }
        double Thick { get; set; }
    }

    public interface RJointKneeStiffener : IRJointKneeStiffener
    {
    }

    [Serializable]
    public partial class RJointKneeStiffenerClass : RJointKneeStiffener
    {
        public int Exist { get; set; }
        public double Length { get; set; }
        public double Width { get; set; }
        public double Thick { get; set; }
    }

    public interface IRJointKneeWebPlate
    {
        double Height { get; set; }
        double Width { get; set; }
        double Thick { get; set; }
        string Material { get; set; }
        IRJointWebType Type { get; set; }
        RJointWeld WeldLong { get; set; }
        RJointWeld WeldTran { get; set; }
    }

    public interface RJointKneeWebPlate : IRJointKneeWebPlate
    {
    }

    [Serializable]
    public partial class RJointKneeWebPlateClass : RJointKneeWebPlate
    {
        public double Height { get; set; }
        public double Width { get; set; }
        public double Thick { get; set; }
        public string Material { get; set; } = "";
        public IRJointWebType Type { get; set; }
        public RJointWeld WeldLong { get; set; } = new RJointWeldClass();
        public RJointWeld WeldTran { get; set; } = new RJointWeldClass();
    }

    public interface IRJointKneeBracket
    {
        double Height { get; set; }
        double Length { get; set; }
        double Width { get; set; }
        double ThickFlange { get; set; }
        double ThickWeb { get; set; }
        string Material { get; set; }
        double get_AngleExt(IRJointAngleUnit unit);
        void set_AngleExt(IRJointAngleUnit unit, double value);
        int Exist { get; set; }
    }

    public interface RJointKneeBracket : IRJointKneeBracket
    {
    }

    [Serializable]
    public partial class RJointKneeBracketClass : RJointKneeBracket
    {
        public double Height { get; set; }
        public double Length { get; set; }
        public double Width { get; set; }
        public double ThickFlange { get; set; }
        public double ThickWeb { get; set; }
        public string Material { get; set; } = "";
        public int Exist { get; set; }
    }

    public interface IRJointKneeCodeParamsCM66
    {
        IRJointBoltsCalculateType BoltsCalculate { get; set; }
        IRJointColumnWebCalculateType ColumnWebCalculate { get; set; }
        double FrictionCoeff { get; set; }
    }

    public interface RJointKneeCodeParamsCM66 : IRJointKneeCodeParamsCM66
    {
    }

    [Serializable]
    public partial class RJointKneeCodeParamsCM66Class : RJointKneeCodeParamsCM66
    {
        public IRJointBoltsCalculateType BoltsCalculate { get; set; }
        public IRJointColumnWebCalculateType ColumnWebCalculate { get; set; }
        public double FrictionCoeff { get; set; }
    }

    public interface IRJointKneeCodeParamsEC32
    {
        double BeamLengthForCalc { get; set; }
        string CategoryToShear { get; set; }
        double CoeffGammaM0 { get; set; }
        double CoeffGammaM1 { get; set; }
        double CoeffGammaM2 { get; set; }
        double CoeffGammaM3 { get; set; }
        double CoeffKsi { get; set; }
        double CoeffMi { get; set; }
        int FrameType { get; set; }
        int GloblalAnalysisType { get; set; }
        double RealBeamLength { get; set; }
    }

    public interface RJointKneeCodeParamsEC32 : IRJointKneeCodeParamsEC32
    {
    }

    [Serializable]
    public partial class RJointKneeCodeParamsEC32Class : RJointKneeCodeParamsEC32
    {
        public double BeamLengthForCalc { get; set; }
        public string CategoryToShear { get; set; } = "";
        public double CoeffGammaM0 { get; set; }
        public double CoeffGammaM1 { get; set; }
        public double CoeffGammaM2 { get; set; }
        public double CoeffGammaM3 { get; set; }
        public double CoeffKsi { get; set; }
        public double CoeffMi { get; set; }
        public int FrameType { get; set; }
        public int GloblalAnalysisType { get; set; }
        public double RealBeamLength { get; set; }
    }

    public interface IRJointKneeCodeParamsPN90
    {
        int AutoCalc { get; set; }
        double Bending_wr1 { get; set; }
        double Bending_wr2 { get; set; }
        double Bending_wr3 { get; set; }
        double Bending_wr4 { get; set; }
        double Bending_wt1 { get; set; }
        double Bending_wt2 { get; set; }
        double Bending_wt3 { get; set; }
        double Bending_wt4 { get; set; }
        string Category { get; set; }
        double ConditionalFactor { get; set; }
        double FrictionCoeff { get; set; }
        int MultiVarLoad { get; set; }
        double Tension_wr1 { get; set; }
        double Tension_wr2 { get; set; }
        double Tension_wr3 { get; set; }
        double Tension_wt1 { get; set; }
        double Tension_wt2 { get; set; }
        double Tension_wt3 { get; set; }
    }

    public interface RJointKneeCodeParamsPN90 : IRJointKneeCodeParamsPN90
    {
    }

    [Serializable]
    public partial class RJointKneeCodeParamsPN90Class : RJointKneeCodeParamsPN90
    {
        public int AutoCalc { get; set; }
        public double Bending_wr1 { get; set; }
        public double Bending_wr2 { get; set; }
        public double Bending_wr3 { get; set; }
        public double Bending_wr4 { get; set; }
        public double Bending_wt1 { get; set; }
        public double Bending_wt2 { get; set; }
        public double Bending_wt3 { get; set; }
        public double Bending_wt4 { get; set; }
        public string Category { get; set; } = "";
        public double ConditionalFactor { get; set; }
        public double FrictionCoeff { get; set; }
        public int MultiVarLoad { get; set; }
        public double Tension_wr1 { get; set; }
        public double Tension_wr2 { get; set; }
        public double Tension_wr3 { get; set; }
        public double Tension_wt1 { get; set; }
        public double Tension_wt2 { get; set; }
        public double Tension_wt3 { get; set; }
    }

    public interface IRJointFixedColumnBase : RJointConnection
    {
        RJointProfile Profile { get; set; }
        RJointAnchor Anchor { get; set; }
        RJointPlate Base { get; set; }
        RJointPlate UpperPlate { get; set; }
        RJointPlate Washer { get; set; }
        double BetaCoeff { get; set; }
        double ColumnLength { get; set; }
        int IsEndFrez { get; set; }
        int IsSwayFrame { get; set; }
        IRJointColumnBaseCalcModelType ColumnBaseCalcModel { get; set; }
        RJointComplexStiff ComplexStiff { get; set; }
        RJointFootPlate FootPlate { get; set; }
        RJointFoundation Foundation { get; set; }
        RJointFootStiff SimpleStiff { get; set; }
        RJointFootStiff TrapezoidStiff { get; set; }
        IRJointFixedColumnBaseStiffType StiffType { get; set; }
        RJointWedge Wedge { get; set; }
        RJointColumnBaseWelds Welds { get; set; }
        RobotNamesArray BoltsClassVector(int index);
        RobotNamesArray BoltsDimensionNamesVector(int index);
        RobotValuesArray BoltsDimensionsVector(int index);
        string GetMaterialName(IRJointColumnBElementType element);
        void SetMaterialName(IRJointColumnBElementType element, string name);
    }

    public interface RJointFixedColumnBase : IRJointFixedColumnBase
    {
    }

    [Serializable]
    public partial class RJointFixedColumnBaseClass : RJointColumnBaseBase, RJointFixedColumnBase
    {
        public RJointProfile Profile { get; set; } = new RJointProfileClass();
        public RJointAnchor Anchor { get; set; } = new RJointAnchorClass();
        public RJointPlate Base { get; set; } = new RJointPlateClass();
        public RJointPlate UpperPlate { get; set; } = new RJointPlateClass();
        public RJointPlate Washer { get; set; } = new RJointPlateClass();
        public double BetaCoeff { get; set; }
        public double ColumnLength { get; set; }
        public int IsEndFrez { get; set; }
        public int IsSwayFrame { get; set; }
        public IRJointColumnBaseCalcModelType ColumnBaseCalcModel { get; set; }
        public RJointComplexStiff ComplexStiff { get; set; } = new RJointComplexStiffClass();
        public RJointFootPlate FootPlate { get; set; } = new RJointFootPlateClass();
        public RJointFoundation Foundation { get; set; } = new RJointFoundationClass();
        public RJointFootStiff SimpleStiff { get; set; } = new RJointFootStiffClass();
        public RJointFootStiff TrapezoidStiff { get; set; } = new RJointFootStiffClass();
        public IRJointFixedColumnBaseStiffType StiffType { get; set; }
        public RJointWedge Wedge { get; set; } = new RJointWedgeClass();
        public RJointColumnBaseWelds Welds { get; set; } = new RJointColumnBaseWeldsClass();
    }

    public interface IRJointPinnedColumnBase : RJointConnection
    {
        RJointProfile Profile { get; set; }
        RJointAnchor Anchor { get; set; }
        RJointPlate Base { get; set; }
        RJointPlate Bearing { get; set; }
        RJointBearingPlate BearingPlate { get; set; }
        RJointPlate Washer { get; set; }
        double BetaCoeff { get; set; }
        double ColumnLength { get; set; }
        int MilledEnd { get; set; }
        int IsSwayFrame { get; set; }
        RJointFootPlate FootPlate { get; set; }
        RJointFoundation Foundation { get; set; }
        RJointFootStiff SimpleStiff { get; set; }
        RJointFootStiff TrapezoidStiff { get; set; }
        RJointColumnSquare Square { get; set; }
        RJointPlate StiffHoriz { get; set; }
        RJointStiffVert StiffVert { get; set; }
        IRJointPinnedColumnBaseStiffType StiffType { get; set; }
        RJointWedge Wedge { get; set; }
        RJointColumnBaseWelds Welds { get; set; }
        RobotNamesArray BoltsClassVector(int index);
        RobotNamesArray BoltsDimensionNamesVector(int index);
        RobotValuesArray BoltsDimensionsVector(int index);
        string GetMaterialName(IRJointColumnBElementType element);
        void SetMaterialName(IRJointColumnBElementType element, string name);
    }

    public interface RJointPinnedColumnBase : IRJointPinnedColumnBase
    {
    }

    [Serializable]
    public partial class RJointPinnedColumnBaseClass : RJointColumnBaseBase, RJointPinnedColumnBase
    {
        public RJointProfile Profile { get; set; } = new RJointProfileClass();
        public RJointAnchor Anchor { get; set; } = new RJointAnchorClass();
        public RJointPlate Base { get; set; } = new RJointPlateClass();
        public RJointPlate Bearing { get; set; } = new RJointPlateClass();
        public RJointBearingPlate BearingPlate { get; set; } = new RJointBearingPlateClass();
        public RJointPlate Washer { get; set; } = new RJointPlateClass();
        public double BetaCoeff { get; set; }
        public double ColumnLength { get; set; }
        public int MilledEnd { get; set; }
        public int IsSwayFrame { get; set; }
        public RJointFootPlate FootPlate { get; set; } = new RJointFootPlateClass();
        public RJointFoundation Foundation { get; set; } = new RJointFoundationClass();
        public RJointFootStiff SimpleStiff { get; set; } = new RJointFootStiffClass();
        public RJointFootStiff TrapezoidStiff { get; set; } = new RJointFootStiffClass();
        public RJointColumnSquare Square { get; set; } = new RJointColumnSquareClass();
        public RJointPlate StiffHoriz { get; set; } = new RJointPlateClass();
        public RJointStiffVert StiffVert { get; set; } = new RJointStiffVertClass();
        public IRJointPinnedColumnBaseStiffType StiffType { get; set; }
        public RJointWedge Wedge { get; set; } = new RJointWedgeClass();
        public RJointColumnBaseWelds Welds { get; set; } = new RJointColumnBaseWeldsClass();
    }

    public interface IRJointAnchor
    {
        IRJointAnchorType Type { get; set; }
        RJointAnchorBolts Bolts { get; set; }
        RJointAnchorPlate AnchorPlate { get; set; }
        RJointAnchorTige Tige { get; set; }
    }

    public interface RJointAnchor : IRJointAnchor
    {
    }

    [Serializable]
    public partial class RJointAnchorClass : RJointAnchor
    {
        public IRJointAnchorType Type { get; set; }
        public RJointAnchorBolts Bolts { get; set; } = new RJointAnchorBoltsClass();
        public RJointAnchorPlate AnchorPlate { get; set; } = new RJointAnchorPlateClass();
        public RJointAnchorTige Tige { get; set; } = new RJointAnchorTigeClass();
    }

    public interface IRJointAnchorBolts
    {
        double Area { get; set; }
        IRJointFootBoltsArrangement Arrangement { get; set; }
        string ClassName { get; set; }
        int Cols { get; set; }
        int Rows { get; set; }
        int Diameter { get; set; }
        string DiameterName { get; set; }
        double Distance { get; set; }
        double Friction { get; set; }
        string MaterialName { get; set; }
        double SpacingH { get; set; }
        double SpacingV { get; set; }
    }

    public interface RJointAnchorBolts : IRJointAnchorBolts
    {
    }

    [Serializable]
    public partial class RJointAnchorBoltsClass : RJointAnchorBolts
    {
        public double Area { get; set; }
        public IRJointFootBoltsArrangement Arrangement { get; set; }
        public string ClassName { get; set; } = "";
        public int Cols { get; set; }
        public int Rows { get; set; }
        public int Diameter { get; set; }
        public string DiameterName { get; set; } = "";
        public double Distance { get; set; }
        public double Friction { get; set; }
        public string MaterialName { get; set; } = "";
        public double SpacingH { get; set; }
        public double SpacingV { get; set; }
    }

    public interface IRJointAnchorPlate
    {
        int Exist { get; set; }
        double Length { get; set; }
        double Width { get; set; }
        double Thick { get; set; }
        string Material { get; set; }
        IRJointAnchorPlateType Type { get; set; }
    }

    public interface RJointAnchorPlate : IRJointAnchorPlate
    {
    }

    [Serializable]
    public partial class RJointAnchorPlateClass : RJointAnchorPlate
    {
        public int Exist { get; set; }
        public double Length { get; set; }
        public double Width { get; set; }
        public double Thick { get; set; }
        public string Material { get; set; } = "";
        public IRJointAnchorPlateType Type { get; set; }
    }

    public interface IRJointAnchorTige
    {
        double Length1 { get; set; }
        double Length2 { get; set; }
        double Length3 { get; set; }
        double Length4 { get; set; }
    }

    public interface RJointAnchorTige : IRJointAnchorTige
    {
    }

    [Serializable]
    public partial class RJointAnchorTigeClass : RJointAnchorTige
    {
        public double Length1 { get; set; }
        public double Length2 { get; set; }
        public double Length3 { get; set; }
        public double Length4 { get; set; }
    }

    public interface IRJointBearingPlate
    {
        double Length { get; set; }
        double Width { get; set; }
        double Thick { get; set; }
        double ThickBearingBar { get; set; }
    }

    public interface RJointBearingPlate : IRJointBearingPlate
    {
    }

    [Serializable]
    public partial class RJointBearingPlateClass : RJointBearingPlate
    {
        public double Length { get; set; }
        public double Width { get; set; }
        public double Thick { get; set; }
        public double ThickBearingBar { get; set; }
    }

    public interface IRJointComplexStiff
    {
        double Height { get; set; }
        double Length { get; set; }
        double ThickPlateHor { get; set; }
        double ThickStiff { get; set; }
    }

    public interface RJointComplexStiff : IRJointComplexStiff
    {
    }

    [Serializable]
    public partial class RJointComplexStiffClass : RJointComplexStiff
    {
        public double Height { get; set; }
        public double Length { get; set; }
        public double ThickPlateHor { get; set; }
        public double ThickStiff { get; set; }
    }

    public interface IRJointFootPlate
    {
        int CenterAnchor { get; set; }
        double Diameter { get; set; }
        double Length { get; set; }
        double Width { get; set; }
        double Thick { get; set; }
        IRJointFootPlateType Type { get; set; }
    }

    public interface RJointFootPlate : IRJointFootPlate
    {
    }

    [Serializable]
    public partial class RJointFootPlateClass : RJointFootPlate
    {
        public int CenterAnchor { get; set; }
        public double Diameter { get; set; }
        public double Length { get; set; }
        public double Width { get; set; }
        public double Thick { get; set; }
        public IRJointFootPlateType Type { get; set; }
    }

    public interface IRJointFoundation
    {
        RJointCoeffPunchingMethodType CoeffPunchingMethod { get; set; }
        double CoeffSteelConcreteManual { get; set; }
        int IsCoeffSteelConcreteManual { get; set; }
        double GroutLayer_cfd { get; set; }
        double GroutLayer_fckg { get; set; }
        int IsCracked { get; set; }
        double Height { get; set; }
        double Length { get; set; }
        double Width { get; set; }
        double Tg { get; set; }
        string Material { get; set; }
        IRJointFoundationType Type { get; set; }
        double L1 { get; set; }
        double B1 { get; set; }
        double H1 { get; set; }
        double L2 { get; set; }
        double B2 { get; set; }
        double H2 { get; set; }
        double O1 { get; set; }
        double O2 { get; set; }
        double A1 { get; set; }
    }

    /// <summary>The shape of a column base's foundation: a block, stepped (L1 x B1 x H1 on it) or sloped (up to L2 x B2 x H2).</summary>
    public enum IRJointFoundationType
    {
        FoundationType_Rectangular = 0,
        FoundationType_Stepped = 1,
        FoundationType_Sloped = 2,
    }

    public interface RJointFoundation : IRJointFoundation
    {
    }

    [Serializable]
    public partial class RJointFoundationClass : RJointFoundation
    {
        public RJointCoeffPunchingMethodType CoeffPunchingMethod { get; set; }
        public double CoeffSteelConcreteManual { get; set; }
        public int IsCoeffSteelConcreteManual { get; set; }
        public double GroutLayer_cfd { get; set; }
        public double GroutLayer_fckg { get; set; }
        public int IsCracked { get; set; }
        public double Height { get; set; }
        public double Length { get; set; }
        public double Width { get; set; }
        public double Tg { get; set; }
        public string Material { get; set; } = "";
        public IRJointFoundationType Type { get; set; }
        public double L1 { get; set; }
        public double B1 { get; set; }
        public double H1 { get; set; }
        public double L2 { get; set; }
        public double B2 { get; set; }
        public double H2 { get; set; }
        public double O1 { get; set; }
        public double O2 { get; set; }
        public double A1 { get; set; }
    }

    public interface IRJointFootStiff
    {
        double CutHorizontal { get; set; }
        double CutVertical { get; set; }
        double Height { get; set; }
        double Length { get; set; }
        double Width { get; set; }
        double Thick { get; set; }
        IRJointFootStiffType Type { get; set; }
    }

    public interface RJointFootStiff : IRJointFootStiff
    {
    }

    [Serializable]
    public partial class RJointFootStiffClass : RJointFootStiff
    {
        public double CutHorizontal { get; set; }
        public double CutVertical { get; set; }
        public double Height { get; set; }
        public double Length { get; set; }
        public double Width { get; set; }
        public double Thick { get; set; }
        public IRJointFootStiffType Type { get; set; }
    }

    public interface IRJointStiffVert
    {
        double Length { get; set; }
        double Thick { get; set; }
        double WidthSpacing { get; set; }
    }

    public interface RJointStiffVert : IRJointStiffVert
    {
    }

    [Serializable]
    public partial class RJointStiffVertClass : RJointStiffVert
    {
        public double Length { get; set; }
        public double Thick { get; set; }
        public double WidthSpacing { get; set; }
    }

    public interface IRJointColumnSquare
    {
        string ClassName { get; set; }
        string DiameterName { get; set; }
        double Distance { get; set; }
        double Length { get; set; }
        int Number { get; set; }
        double Spacing { get; set; }
        RJointProfile Profile { get; set; }
    }

    public interface RJointColumnSquare : IRJointColumnSquare
    {
    }

    [Serializable]
    public partial class RJointColumnSquareClass : RJointColumnSquare
    {
        public string ClassName { get; set; } = "";
        public string DiameterName { get; set; } = "";
        public double Distance { get; set; }
        public double Length { get; set; }
        public int Number { get; set; }
        public double Spacing { get; set; }
        public RJointProfile Profile { get; set; } = new RJointProfileClass();
    }

    public interface IRJointWedge
    {
        double Length { get; set; }
        double Width { get; set; }
        double Thick { get; set; }
        IRJointWedgeType Type { get; set; }
        string XTypeMaterial { get; set; }
        RJointProfile Profile { get; set; }
    }

    public interface RJointWedge : IRJointWedge
    {
    }

    [Serializable]
    public partial class RJointWedgeClass : RJointWedge
    {
        public double Length { get; set; }
        public double Width { get; set; }
        public double Thick { get; set; }
        public IRJointWedgeType Type { get; set; }
        public string XTypeMaterial { get; set; } = "";
        public RJointProfile Profile { get; set; } = new RJointProfileClass();
    }

    public interface IRJointColumnBaseWelds
    {
        RJointWeld Bearing { get; set; }
        RJointWeld FootPlate { get; set; }
        RJointWeld Stiff { get; set; }
        RJointWeld Washer { get; set; }
        RJointWeld Wedge { get; set; }
    }

    public interface RJointColumnBaseWelds : IRJointColumnBaseWelds
    {
    }

    [Serializable]
    public partial class RJointColumnBaseWeldsClass : RJointColumnBaseWelds
    {
        public RJointWeld Bearing { get; set; } = new RJointWeldClass();
        public RJointWeld FootPlate { get; set; } = new RJointWeldClass();
        public RJointWeld Stiff { get; set; } = new RJointWeldClass();
        public RJointWeld Washer { get; set; } = new RJointWeldClass();
        public RJointWeld Wedge { get; set; } = new RJointWeldClass();
    }

    public interface IRJointGussetCross : RJointConnection
    {
        RJointGussetDiagonale DiagLeftLower { get; set; }
        RJointGussetDiagonale DiagLeftUpper { get; set; }
        RJointGussetDiagonale DiagRightLower { get; set; }
        RJointGussetDiagonale DiagRightUpper { get; set; }
        IRJointGussetFixType FixType_LeftLower { get; set; }
        IRJointGussetFixType FixType_LeftUpper { get; set; }
        IRJointGussetFixType FixType_RightLower { get; set; }
        IRJointGussetFixType FixType_RightUpper { get; set; }
        RJointGussetCrossPlate GussetPlate { get; set; }
        IRJointGussetCrossProfileCutting ProfileCutting { get; set; }
        RobotNamesArray BoltsClassVector { get; set; }
        RobotNamesArray BoltsDimensionNamesVector { get; set; }
        RobotValuesArray BoltsDimensionsVector { get; set; }
    }

    public interface RJointGussetCross : IRJointGussetCross
    {
    }

    [Serializable]
    public partial class RJointGussetCrossClass : RJointConnectionBase, RJointGussetCross
    {
        public RJointGussetDiagonale DiagLeftLower { get; set; } = new RJointGussetDiagonaleClass();
        public RJointGussetDiagonale DiagLeftUpper { get; set; } = new RJointGussetDiagonaleClass();
        public RJointGussetDiagonale DiagRightLower { get; set; } = new RJointGussetDiagonaleClass();
        public RJointGussetDiagonale DiagRightUpper { get; set; } = new RJointGussetDiagonaleClass();
        public IRJointGussetFixType FixType_LeftLower { get; set; }
        public IRJointGussetFixType FixType_LeftUpper { get; set; }
        public IRJointGussetFixType FixType_RightLower { get; set; }
        public IRJointGussetFixType FixType_RightUpper { get; set; }
        public RJointGussetCrossPlate GussetPlate { get; set; } = new RJointGussetCrossPlateClass();
        public IRJointGussetCrossProfileCutting ProfileCutting { get; set; }
        public RobotNamesArray BoltsClassVector { get; set; } = RJointBoltDatabase.Copy<RobotNamesArrayClass, string>(RJointBoltDatabase.Classes);
        public RobotNamesArray BoltsDimensionNamesVector { get; set; } = RJointBoltDatabase.Copy<RobotNamesArrayClass, string>(RJointBoltDatabase.Names);
        public RobotValuesArray BoltsDimensionsVector { get; set; } = RJointBoltDatabase.Copy<RobotValuesArrayClass, double>(RJointBoltDatabase.Diameters);
    }

    public interface IRJointGussetCrossPlate
    {
        double CutH1 { get; set; }
        double CutH2 { get; set; }
        double CutH3 { get; set; }
        double CutH4 { get; set; }
        double CutV1 { get; set; }
        double CutV2 { get; set; }
        double CutV3 { get; set; }
        double CutV4 { get; set; }
        double HOffset { get; set; }
        double VOffset { get; set; }
        double Height { get; set; }
        double Length { get; set; }
        double Thick { get; set; }
        string Material { get; set; }
    }

    public interface RJointGussetCrossPlate : IRJointGussetCrossPlate
    {
    }

    [Serializable]
    public partial class RJointGussetCrossPlateClass : RJointGussetCrossPlate
    {
        public double CutH1 { get; set; }
        public double CutH2 { get; set; }
        public double CutH3 { get; set; }
        public double CutH4 { get; set; }
        public double CutV1 { get; set; }
        public double CutV2 { get; set; }
        public double CutV3 { get; set; }
        public double CutV4 { get; set; }
        public double HOffset { get; set; }
        public double VOffset { get; set; }
        public double Height { get; set; }
        public double Length { get; set; }
        public double Thick { get; set; }
        public string Material { get; set; } = "";
    }

    public interface IRJointGussetDiagonale
    {
        bool Exist { get; set; }
        double DistanceEC { get; set; }
        IRJointGussetDiagonalePositionType Position { get; set; }
        RJointProfile Profile { get; set; }
        RJointGussetBolts BoltsDiag { get; set; }
        RJointGussetWelds WeldsDiag { get; set; }
    }

    public interface RJointGussetDiagonale : IRJointGussetDiagonale
    {
    }

    [Serializable]
    public partial class RJointGussetDiagonaleClass : RJointGussetDiagonale
    {
        public bool Exist { get; set; }
        public double DistanceEC { get; set; }
        public IRJointGussetDiagonalePositionType Position { get; set; }
        public RJointProfile Profile { get; set; } = new RJointProfileClass();
        public RJointGussetBolts BoltsDiag { get; set; } = new RJointGussetBoltsClass();
        public RJointGussetWelds WeldsDiag { get; set; } = new RJointGussetWeldsClass();
    }

    public interface IRJointGussetBolts
    {
        double BoltAxisShift { get; set; }
        string ClassName { get; set; }
        double Diameter { get; set; }
        double DistanceH1 { get; set; }
        int Rows { get; set; }
        RobotValuesArray Spacing { get; set; }
    }

    public interface RJointGussetBolts : IRJointGussetBolts
    {
    }

    [Serializable]
    public partial class RJointGussetBoltsClass : RJointGussetBolts
    {
        public double BoltAxisShift { get; set; }
        public string ClassName { get; set; } = "";
        public double Diameter { get; set; }
        public double DistanceH1 { get; set; }
        public int Rows { get; set; }
        public RobotValuesArray Spacing { get; set; } = new RobotValuesArrayClass();
    }

    public interface IRJointGussetWelds
    {
        double Length1 { get; set; }
        double Length2 { get; set; }
        double ThickCorner { get; set; }
        double ThickFlange { get; set; }
    }

    public interface RJointGussetWelds : IRJointGussetWelds
    {
    }

    [Serializable]
    public partial class RJointGussetWeldsClass : RJointGussetWelds
    {
        public double Length1 { get; set; }
        public double Length2 { get; set; }
        public double ThickCorner { get; set; }
        public double ThickFlange { get; set; }
    }

    public interface IRJointTube : RJointConnection
    {
        IRJointTubeType TubeType { get; set; }
        RJointTubeDiagProfile DiagLeftLower { get; set; }
        RJointTubeDiagProfile DiagLeftUpper { get; set; }
        RJointTubeDiagProfile DiagRightUpper { get; set; }
        RJointTubeFlangeProfile Flange { get; set; }
        RJointTubePostProfile PostUpper { get; set; }
        string StiffHBracketMaterial { get; set; }
        string StiffMaterial { get; set; }
        RJointTubeStiff StiffHoriz { get; set; }
        RJointTubeStiff StiffLateral { get; set; }
        RJointWeld WeldDiag { get; set; }
        RJointWeld WeldStiff { get; set; }
    }

    public interface RJointTube : IRJointTube
    {
    }

    [Serializable]
    public partial class RJointTubeClass : RJointConnectionBase, RJointTube
    {
        public IRJointTubeType TubeType { get; set; }
        public RJointTubeDiagProfile DiagLeftLower { get; set; } = new RJointTubeDiagProfileClass();
        public RJointTubeDiagProfile DiagLeftUpper { get; set; } = new RJointTubeDiagProfileClass();
        public RJointTubeDiagProfile DiagRightUpper { get; set; } = new RJointTubeDiagProfileClass();
        public RJointTubeFlangeProfile Flange { get; set; } = new RJointTubeFlangeProfileClass();
        public RJointTubePostProfile PostUpper { get; set; } = new RJointTubePostProfileClass();
        public string StiffHBracketMaterial { get; set; } = "";
        public string StiffMaterial { get; set; } = "";
        public RJointTubeStiff StiffHoriz { get; set; } = new RJointTubeStiffClass();
        public RJointTubeStiff StiffLateral { get; set; } = new RJointTubeStiffClass();
        public RJointWeld WeldDiag { get; set; } = new RJointWeldClass();
        public RJointWeld WeldStiff { get; set; } = new RJointWeldClass();
    }

    public interface IRJointTubeStiff
    {
        int Exist { get; set; }
        double Length { get; set; }
        double Width { get; set; }
        double Thick { get; set; }
    }

    public interface RJointTubeStiff : IRJointTubeStiff
    {
    }

    [Serializable]
    public partial class RJointTubeStiffClass : RJointTubeStiff
    {
        public int Exist { get; set; }
        public double Length { get; set; }
        public double Width { get; set; }
        public double Thick { get; set; }
    }

    public interface IRJointTubeDiagProfile
    {
        double Angle { get; set; }
        double Gamma { get; set; }
        double Gap { get; set; }
        double Length { get; set; }
        double Overlap { get; set; }
        RJointProfile Profile { get; set; }
    }

    public interface RJointTubeDiagProfile : IRJointTubeDiagProfile
    {
    }

    [Serializable]
    public partial class RJointTubeDiagProfileClass : RJointTubeDiagProfile
    {
        public double Angle { get; set; }
        public double Gamma { get; set; }
        public double Gap { get; set; }
        public double Length { get; set; }
        public double Overlap { get; set; }
        public RJointProfile Profile { get; set; } = new RJointProfileClass();
    }

    public interface IRJointTubeFlangeProfile
    {
        RJointProfile Profile { get; set; }
        double Excentr { get; set; }
        double Gamma { get; set; }
    }

    public interface RJointTubeFlangeProfile : IRJointTubeFlangeProfile
    {
    }

    [Serializable]
    public partial class RJointTubeFlangeProfileClass : RJointTubeFlangeProfile
    {
        public RJointProfile Profile { get; set; } = new RJointProfileClass();
        public double Excentr { get; set; }
        public double Gamma { get; set; }
    }

    public interface IRJointTubePostProfile
    {
        bool Exist { get; set; }
        double Gamma { get; set; }
        double Length { get; set; }
        RJointProfile Profile { get; set; }
    }

    public interface RJointTubePostProfile : IRJointTubePostProfile
    {
    }

    [Serializable]
    public partial class RJointTubePostProfileClass : RJointTubePostProfile
    {
        public bool Exist { get; set; }
        public double Gamma { get; set; }
        public double Length { get; set; }
        public RJointProfile Profile { get; set; } = new RJointProfileClass();
    }

}
