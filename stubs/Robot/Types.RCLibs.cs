// Stand-in for the analysis program's RC design libraries: butl (steel, concrete, reinforcement), bcl (RC
// column), bbm (RC beam), bsf (RC footing), RO3dDataLib/ROGeLib (the 3D reinforcement drawing data),
// ROBarNormDbLib and ROBarShapeDbLib (bar standards and bar shapes). Interfaces here; the RC components
// are in Robot.RC.cs, the 3D data in Robot.RO3d.cs.
// Members with no body here are plain stored values (what a caller writes is what it reads back);
// the members that do work are in the partial classes of the Robot.*.cs files.
using System;
using System.Collections.Generic;

namespace butl
{
    // 014 combines the footing's subtypes as flags (a direction | a layer, none = 0); 010 writes
    // (IRCBarSubType)0 and 8192 (side bars): the flags stay clear of the other values and of 8192
    [Flags]
    public enum IRCBarSubType
    {
        I_BST_DEFAULT = 0,
        I_BST_FROM_TO = 1,
        I_BST_OVER_SUPPORT = 2,
        I_RCBST_NONE = 0,
        I_RCBST_BOTTOM = 16,
        I_RCBST_TOP = 32,
        I_RCBST_DIR_X = 64,
        I_RCBST_DIR_Y = 128,
        I_RCBST_DOWEL = 256,
        RBST_NO = 9,
        RBST_SPIRAL = 10,
        irstBottomAllBeam = 11,
        irstBottomLeftBeam = 12,
        irstUndefined = 13,
        sbTypeCommonRebar = 14,
        sbTypeCommonStirrup = 15,
    }

    public enum IRCBarType
    {
        AnchorFixing = 0,
        BaseRebar = 1,
        BoundaryRebar = 8,
        I_BT_LONGITUDINAL_STRAIGHT = 3,
        I_BT_L_USER = 4,
        I_BT_STIRRUP = 5,
        I_BT_TRANSVERSAL = 6,
        I_RCBT_LONGITUDINAL = 7,
        I_RCBT_TRANSVERSAL = 2, // 010 writes its stirrups as (IRCBarType)2
        Mesh = 9,
        RBT_LONGITUDINAL = 10,
        RBT_TRANSVERSAL = 11,
        RC_BARTYPE_HEADED = 12,
        RC_BARTYPE_MERGED = 13,
        RC_BARTYPE_PIN = 14,
        RC_BARTYPE_REBATE = 15,
        RC_BARTYPE_SPIRAL = 16,
        RC_BARTYPE_STIRRUP = 17,
        RC_BARTYPE_STIRRUPGENERIC = 18,
        Slab = 19,
        SurfaceRebar = 20,
        Wall = 21,
        bTypeRebar = 22,
        bTypeStirrup = 23,
        irbtBar = 24,
        irbtLink = 25,
        irbtStirrup = 26,
        irbtStud = 27,
    }

    public enum IRCSteelType
    {
        I_RCST_LONGITUDINAL = 0,
        I_RCST_TRANSVERSAL = 1,
        I_ST_LONGITUDINAL = 2,
        I_ST_TRANSVERSE = 3,
        RBT_LONGITUDINAL = 4,
        RBT_TRANSVERSAL = 5,
        Strand7Wires = 6,
        sSteelType_A = 7,
        sSteelType_B = 8,
    }

    public interface IRCConcrete
    {
        double CharacteristicStrength { get; set; }
    }

    public interface RCConcrete : IRCConcrete
    {
    }

    public interface IRCBarDiameters : System.Collections.IEnumerable
    {
        int Count { get; }
        double Get(int index);
        void Add(double diameter);
    }

    public interface IRCSteel
    {
        IRCBarDiameters get_BarDiameters(IRCSteelType type);
        string get_SelectedName(IRCSteelType type);
        void set_SelectedName(IRCSteelType type, string name);
    }

    public interface RCSteel : IRCSteel
    {
    }

    public interface IRCReinforcement
    {
        RCReinforcingBars Bars { get; }
        void Freeze(bool frozen);
        bool LockRefresh(bool locked);
        void RemoveAll();
    }

    public interface RCReinforcement : IRCReinforcement
    {
    }

    public interface IRCReinforcingBars
    {
        int Count { get; }
        RCReinforcingBar this[int index] { get; }
        RCReinforcingBar Add(short span, IRCBarType type, IRCBarSubType subType, double diameter, double length = 0);
        RCReinforcingBar Add2(string shapeCode, IRCBarType type, IRCBarSubType subType, double diameter, object length = null);
    }

    public interface RCReinforcingBars : IRCReinforcingBars
    {
    }

    public interface IRCReinforcingBar
    {
        IRCBarType Type { get; }
        IRCBarSubType SubType { get; }
        IRCSteelType SteelType { get; set; }
        double Diameter { get; }
        double Weight { get; }
        short Span { get; set; }
        string ShapeCode { get; }
        RCVector Position { get; }
        RCVector DirectionX { get; }
        RCVector DirectionY { get; }
        RCVector DirectionZ { get; }
        RCBarShape Shape { get; }
        void SetDirections(double xx, double xy, double xz, double yx, double yy, double yz);
        void SetAttribute(string name, double value);
        object GetROBarEditor(bool create);
        void SetROBarEditor(object editor);
    }

    public interface RCReinforcingBar : IRCReinforcingBar
    {
    }

    public interface RCVector
    {
        double X { get; set; }
        double Y { get; set; }
        double Z { get; set; }
    }

    public interface RCBarShape
    {
        double Length { get; }
        RCBarShapeSegments Segments { get; }
    }

    /// <summary>The segments of a free-form bar shape, from 1.</summary>
    public interface RCBarShapeSegments
    {
        int Count { get; }
        RCBarShapeSegment this[int index] { get; }
    }

    public interface RCBarShapeSegment
    {
        double Angle { get; set; }
        double Diameter { get; set; }
        double Length { get; set; }
    }

}

namespace bcl
{
    public enum IRCColumnDimensionType
    {
        I_CDT_DEPTH = 0,
        I_CDT_DIAMETER = 1,
        I_CDT_HEIGHT = 2,
        I_CDT_HEIGHT_BOT = 3,
        I_CDT_HEIGHT_TOP = 4,
        I_CDT_THICK_A = 5,
        I_CDT_THICK_B = 6,
        I_CDT_THICK_C = 7,
        I_CDT_WIDTH = 8,
        I_CDT_WIDTH_BOT = 9,
        I_CDT_WIDTH_SEC = 10,
    }

    public enum IRCColumnSectionType
    {
        I_HST_CIRC = 0,
        I_HST_I = 1,
        I_HST_L = 2,
        I_HST_RECTANGLE = 3,
    }

    public interface IRCColumnCalcOptions
    {
        double Cover { get; set; }
    }

    public interface IRCColumnGeometry
    {
        IRCColumnSectionType Section { get; set; }
        double get_Dim(IRCColumnDimensionType dim);
        void set_Dim(IRCColumnDimensionType dim, double value);
    }

    public interface IRCColumn
    {
        string Name { get; }
        bool IsActive { get; }
        object Concrete { get; }
        object Steel { get; }
        object Reinforcement { get; }
        object CalculationOptions { get; }
        IRCColumnGeometry Geometry { get; }
        void Activate();
        void Save();
        bool CreateFromBars(string bars);
    }

    public interface RCColumn : IRCColumn
    {
    }

}

namespace bbm
{
    public enum IRCBeamSectionDim
    {
        I_BSD_CONNECTION_BOT = 0,
        I_BSD_CONNECTION_TOP = 1,
        I_BSD_WIDTH = 2,
    }

    public enum IRCBeamSectionType
    {
        I_HST_RECTANGLE = 0,
    }

    public enum IRCBeamSupportType
    {
        I_BST_FIXED_FIXED = 0,
        I_BST_FIXED_FREE = 1,
        I_BST_FREE_FIXED = 2,
    }

    public interface IRCBeamCalcOptions
    {
        double CoverBottom { get; set; }
        double CoverSide { get; set; }
        double CoverTop { get; set; }
    }

    public interface IRCBeamSupport
    {
        IRCBeamSupportType Type { get; set; }
        double Width { get; set; }
    }

    public interface IRCBeamSegment
    {
        IRCBeamSectionType SectionType { get; set; }
        double get_Dim(IRCBeamSectionDim dim);
        void set_Dim(IRCBeamSectionDim dim, double value);
    }

    public interface RCBeamSegment : IRCBeamSegment
    {
    }

    public interface IRCBeamSpan
    {
        double Length { get; set; }
        IRCBeamSupport LeftSupport { get; }
        IRCBeamSupport RightSupport { get; }
        RCBeamSegment get_Segment(int index);
    }

    public interface RCBeamSpan : IRCBeamSpan
    {
    }

    public interface IRCBeamGeometry
    {
        int SpanNumber { get; set; }
        bool LeftCantilever { get; set; }
        bool RightCantilever { get; set; }
        RCBeamSpan get_Span(int index);
        void UpdateInternalGeometryData();
    }

    public interface IRCBeam
    {
        string Name { get; }
        bool IsActive { get; }
        object Concrete { get; }
        object Steel { get; }
        object Reinforcement { get; }
        IRCBeamCalcOptions CalculationOptions { get; }
        IRCBeamGeometry Geometry { get; }
        void Activate();
        void Save();
        bool CreateFromBars(string bars);
    }

    public interface RCBeam : IRCBeam
    {
    }

}

namespace bsf
{
    public enum IRCFootDimensionType
    {
        I_FDT_BC_PLINTH_DEPTH = 0,
        I_FDT_BC_PLINTH_WIDTH = 1,
        I_FDT_BC_RELATED_TO_MIDDLE_X = 2,
        I_FDT_BC_RELATED_TO_MIDDLE_Y = 3,
        I_FDT_DEPTH = 4,
        I_FDT_FOOT_THICK_B = 5,
        I_FDT_HEIGHT = 6,
        I_FDT_ROTATION_ANGLE_X = 7,
        I_FDT_ROTATION_ANGLE_Y = 8,
        I_FDT_STR_DEPTH = 9,
        I_FDT_STR_WIDTH = 10,
        I_FDT_WIDTH = 11,
    }

    public enum IRCFootFoundationType
    {
        I_FFT_SINGLE = 0,
    }

    public enum IRCFootShape
    {
        I_FST_RECT = 0,
        I_FST_SQUARE = 1,
    }

    public interface IRCFootCalculationOptions
    {
        double Cover { get; set; }
    }

    public interface IRCFootGeometry
    {
        IRCFootShape Shape { get; set; }
        IRCFootFoundationType FoundationType { get; set; }
        double get_Dim(IRCFootDimensionType dim);
        void set_Dim(IRCFootDimensionType dim, double value);
    }

    public interface IRCFoot
    {
        string Name { get; }
        bool IsActive { get; }
        object Concrete { get; }
        object Steel { get; }
        object Reinforcement { get; }
        IRCFootCalculationOptions CalculationOptions { get; }
        IRCFootGeometry Geometry { get; }
        void Activate();
        void Save();
        bool CreateFromNodes(string nodes);
    }

    public interface RCFoot : IRCFoot
    {
    }

}

namespace RO3dDataLib
{
    public enum EROBarType
    {
        eBarTypePrestress = 0,
        eBarTypeReinforcement = 1,
    }

    public enum EROCoteType
    {
        eRO_CT_DIMENSION = 0,
        eRO_CT_LEVEL = 1,
    }

    public enum EROElementType
    {
        Beam = 0,
        RO3d_Footing = 1,
        eRO_E_COLUMNPART = 2,
    }

    public enum EROReBarPositionType
    {
        LeftSupport = 0,
        Longitudinal = 1,
        MidSpan = 2,
        Normal = 3,
        RO3D_POSITION_TYPE_BOTTOM = 4,
        RO3D_POSITION_TYPE_LEFT = 5,
        RO3D_POSITION_TYPE_NONE = 6,
        RO3D_POSITION_TYPE_RIGHT = 7,
        RO3D_POSITION_TYPE_TOP = 8,
        RightSupport = 9,
        eRO_RBT_SPAN = 10,
    }

    public enum EROStirrupType
    {
        Closed = 0,
        None = 1,
        Open = 2,
        Pin = 3,
        RO3D_STIRRUP_BEAM = 4,
        RO3D_STIRRUP_WALLPIECE = 5,
        Torsion = 6,
        eRO_ST_CIRCULAR = 7,
        eRO_ST_NONE = 8,
        eRO_ST_RECTANGULAR = 9,
        eRO_ST_ROUND = 10,
        eRO_ST_SPIRAL = 11,
        roStirrupOpen = 12,
    }

    public interface IROId
    {
        string String { get; }
        void CopyFrom(IROId other);
    }

    public interface ROId : IROId
    {
    }

    [Serializable]
    public partial class ROIdClass : ROId
    {
    }

    public interface IRO3dMngr
    {
        RO3dList<IRO3dElement> Elements { get; }
        RO3dList<RO3dBody> Bodies { get; }
        void AppendFrom(RO3dMngr other);
    }

    public interface RO3dMngr : IRO3dMngr
    {
    }

    [Serializable]
    public partial class RO3dMngrClass : RO3dMngr
    {
    }

    public interface IRO3dElement
    {
        int ElementMultiplier { get; set; }
        string ElementName { get; set; }
        EROElementType ElementType { get; set; }
        RO3dReinforcement Reinforcement { get; }
        RO3dSolid Solid { get; }
        RO3dSymbols Symbols { get; }
        IROId ReturnId();
        void set_LevelName(int index, string name);
        void set_LevelOffset(int index, double offset);
        void set_LevelValue(int index, double value);
    }

    public interface RO3dElement : IRO3dElement
    {
    }

    [Serializable]
    public partial class RO3dElementClass : RO3dElement
    {
        public int ElementMultiplier { get; set; }
        public string ElementName { get; set; } = "";
        public EROElementType ElementType { get; set; }
    }

    public interface IRO3dReinforcement
    {
        RO3dList<IRO3dReItem> Items { get; }
        RO3dShapes Shapes { get; }
        RO3dDistributions Distributions { get; }
    }

    public interface RO3dReinforcement : IRO3dReinforcement
    {
    }

    [Serializable]
    public partial class RO3dReinforcementClass : RO3dReinforcement
    {
    }

    public interface IRO3dShapes
    {
        IRO3dReBar AppendBar();
    }

    public interface RO3dShapes : IRO3dShapes
    {
    }

    [Serializable]
    public partial class RO3dShapesClass : RO3dShapes
    {
    }

    public interface IRO3dDistributions
    {
        IRO3dReZoneDistribution AppendZoneDistr();
        IRO3dReFreeDistribution AppendFreeDistr();
    }

    public interface RO3dDistributions : IRO3dDistributions
    {
    }

    [Serializable]
    public partial class RO3dDistributionsClass : RO3dDistributions
    {
    }

    public interface IRO3dSolid
    {
        RO3dList<IRO3dSolidSection> Sections { get; }
        RO3dList<IROId> MainBodies { get; }
        RO3dList<IROId> AdjoiningBodies { get; }
    }

    public interface RO3dSolid : IRO3dSolid
    {
    }

    [Serializable]
    public partial class RO3dSolidClass : RO3dSolid
    {
    }

    public interface IRO3dSymbols
    {
        RO3dList<IRO3dCote> Cotes { get; }
        RO3dList<IRO3dAxis> Axises { get; }
    }

    public interface RO3dSymbols : IRO3dSymbols
    {
    }

    [Serializable]
    public partial class RO3dSymbolsClass : RO3dSymbols
    {
    }

    public interface IRO3dReItem
    {
        int DistributionIdx { get; set; }
        int ShapeIdx { get; set; }
        EROReBarPositionType PositionType { get; set; }
        ROGeLib.ROGeMatrix3d ShapeLCSMatrix { get; set; }
        RO3dList<IROId> SolidBodiesIdxes { get; }
    }

    public interface RO3dReItem : IRO3dReItem
    {
    }

    [Serializable]
    public partial class RO3dReItemClass : RO3dReItem
    {
        public int DistributionIdx { get; set; }
        public int ShapeIdx { get; set; }
        public EROReBarPositionType PositionType { get; set; }
        public ROGeLib.ROGeMatrix3d ShapeLCSMatrix { get; set; } = new ROGeLib.ROGeMatrix3dClass();
    }

    public interface IRO3dReBar
    {
        EROBarType BarType { get; set; }
        double Diameter { get; set; }
        double DiameterReal { get; set; }
        string SteelClass { get; set; }
        EROStirrupType StirrupType { get; set; }
        int GetIndex();
        IRO3dReShapeParameters AssignParameters();
        IRO3dReShapeSegments AssignSegments();
    }

    public interface RO3dReBar : IRO3dReBar
    {
    }

    [Serializable]
    public partial class RO3dReBarClass : RO3dReBar
    {
        public EROBarType BarType { get; set; }
        public double Diameter { get; set; }
        public double DiameterReal { get; set; }
        public string SteelClass { get; set; } = "";
        public EROStirrupType StirrupType { get; set; }
    }

    public interface IRO3dReShapeParameters
    {
        string ShapeCode { get; set; }
        double LeftHookAngle { get; set; }
        double RightHookAngle { get; set; }
        double LeftHookLength { get; set; }
        double RightHookLength { get; set; }
        ROGeLib.ROGeMatrix3d ShapeLCSMatrix { get; set; }
        IRO3dReShapeParameter Append();
    }

    public interface RO3dReShapeParameters : IRO3dReShapeParameters
    {
    }

    [Serializable]
    public partial class RO3dReShapeParametersClass : RO3dReShapeParameters
    {
        public string ShapeCode { get; set; } = "";
        public double LeftHookAngle { get; set; }
        public double RightHookAngle { get; set; }
        public double LeftHookLength { get; set; }
        public double RightHookLength { get; set; }
        public ROGeLib.ROGeMatrix3d ShapeLCSMatrix { get; set; } = new ROGeLib.ROGeMatrix3dClass();
    }

    public interface IRO3dReShapeParameter
    {
        string Name { get; set; }
        double value { get; set; }
    }

    public interface RO3dReShapeParameter : IRO3dReShapeParameter
    {
    }

    [Serializable]
    public partial class RO3dReShapeParameterClass : RO3dReShapeParameter
    {
        public string Name { get; set; } = "";
        public double value { get; set; }
    }

    public interface IRO3dReShapeSegments
    {
        bool HaveLeftHook { get; set; }
        bool HaveRightHook { get; set; }
        IRO3dReShapeLineSegment AppendLineSegment();
        IRO3dReShapeArcSegment AppendArcSegment();
        IRO3dReShapeCircle AppendCircle();
    }

    public interface RO3dReShapeSegments : IRO3dReShapeSegments
    {
    }

    [Serializable]
    public partial class RO3dReShapeSegmentsClass : RO3dReShapeSegments
    {
        public bool HaveLeftHook { get; set; }
        public bool HaveRightHook { get; set; }
    }

    public interface IRO3dReShapeLineSegment
    {
        ROGeLib.ROGeSegment3d Segment { get; set; }
    }

    public interface RO3dReShapeLineSegment : IRO3dReShapeLineSegment
    {
    }

    [Serializable]
    public partial class RO3dReShapeLineSegmentClass : RO3dReShapeLineSegment
    {
        public ROGeLib.ROGeSegment3d Segment { get; set; } = new ROGeLib.ROGeSegment3dClass();
    }

    public interface IRO3dReShapeArcSegment
    {
        ROGeLib.ROGeSegment3d Segment { get; set; }
    }

    public interface RO3dReShapeArcSegment : IRO3dReShapeArcSegment
    {
    }

    [Serializable]
    public partial class RO3dReShapeArcSegmentClass : RO3dReShapeArcSegment
    {
        public ROGeLib.ROGeSegment3d Segment { get; set; } = new ROGeLib.ROGeSegment3dClass();
    }

    public interface IRO3dReShapeCircle
    {
        ROGeLib.ROGeSegment3d Segment { get; set; }
    }

    public interface RO3dReShapeCircle : IRO3dReShapeCircle
    {
    }

    [Serializable]
    public partial class RO3dReShapeCircleClass : RO3dReShapeCircle
    {
        public ROGeLib.ROGeSegment3d Segment { get; set; } = new ROGeLib.ROGeSegment3dClass();
    }

    public interface IRO3dReZoneDistribution
    {
        int GetIndex();
        IRO3dReDistrZone Append();
        ROGeLib.ROGeSingleLineSegment3d AssignLineDistributionLine();
    }

    public interface RO3dReZoneDistribution : IRO3dReZoneDistribution
    {
    }

    [Serializable]
    public partial class RO3dReZoneDistributionClass : RO3dReZoneDistribution
    {
    }

    public interface IRO3dReDistrZone
    {
        int BarNum { get; set; }
        double LeftOffset { get; set; }
        double RightOffset { get; set; }
        double Space { get; set; }
        double ZoneWidth { get; set; }
    }

    public interface RO3dReDistrZone : IRO3dReDistrZone
    {
    }

    [Serializable]
    public partial class RO3dReDistrZoneClass : RO3dReDistrZone
    {
        public int BarNum { get; set; }
        public double LeftOffset { get; set; }
        public double RightOffset { get; set; }
        public double Space { get; set; }
        public double ZoneWidth { get; set; }
    }

    public interface IRO3dReFreeDistribution
    {
        int GetIndex();
        ROGeLib.ROGeMatrix3d Append();
    }

    public interface RO3dReFreeDistribution : IRO3dReFreeDistribution
    {
    }

    [Serializable]
    public partial class RO3dReFreeDistributionClass : RO3dReFreeDistribution
    {
    }

    public interface IRO3dSolidSection
    {
        ROGeLib.ROGeSingleLineSegment3d SolidDefinitionPath { get; set; }
        IRO3dSolidSectionItem Append();
    }

    public interface RO3dSolidSection : IRO3dSolidSection
    {
    }

    [Serializable]
    public partial class RO3dSolidSectionClass : RO3dSolidSection
    {
        public ROGeLib.ROGeSingleLineSegment3d SolidDefinitionPath { get; set; } = new ROGeLib.ROGeSingleLineSegment3dClass();
    }

    public interface IRO3dSolidSectionItem
    {
        double SectionDepth { get; set; }
        double SectionPointDistance { get; set; }
    }

    public interface RO3dSolidSectionItem : IRO3dSolidSectionItem
    {
    }

    [Serializable]
    public partial class RO3dSolidSectionItemClass : RO3dSolidSectionItem
    {
        public double SectionDepth { get; set; }
        public double SectionPointDistance { get; set; }
    }

    public interface IRO3dCote
    {
        EROCoteType type { get; set; }
        double Z { get; set; }
        IRO3dCoteItem Append();
    }

    public interface RO3dCote : IRO3dCote
    {
    }

    [Serializable]
    public partial class RO3dCoteClass : RO3dCote
    {
        public EROCoteType type { get; set; }
        public double Z { get; set; }
    }

    public interface IRO3dCoteItem
    {
        double Level { get; set; }
    }

    public interface RO3dCoteItem : IRO3dCoteItem
    {
    }

    [Serializable]
    public partial class RO3dCoteItemClass : RO3dCoteItem
    {
        public double Level { get; set; }
    }

    public interface IRO3dAxis
    {
        void AppendName(string name);
        ROGeLib.ROGeSingleLineSegment3d AssignLineSegment();
    }

    public interface RO3dAxis : IRO3dAxis
    {
    }

    [Serializable]
    public partial class RO3dAxisClass : RO3dAxis
    {
    }

    public interface IRO3dBody
    {
        double Height { get; set; }
        double SectionDiam { get; set; }
        double SectionHeight { get; set; }
        double SectionWidth { get; set; }
        IROId ReturnId();
        void Add(RO3dBody other);
        void CreateBox(ROGeLib.ROGePoint3d p1, ROGeLib.ROGePoint3d p2);
        void CreateCircleSweep(ROGeLib.ROGePoint3d center, ROGeLib.ROGeVector3d normal, double radius, ROGeLib.ROGeBoundary3d path);
        void CreatePyramid(ROGeLib.ROGeBoundary3d bottom, ROGeLib.ROGeBoundary3d top);
        void CreateSweep(ROGeLib.ROGeBoundary3d section, ROGeLib.ROGeBoundary3d path);
    }

    public interface RO3dBody : IRO3dBody
    {
    }

    [Serializable]
    public partial class RO3dBodyClass : RO3dBody
    {
        public double Height { get; set; }
        public double SectionDiam { get; set; }
        public double SectionHeight { get; set; }
        public double SectionWidth { get; set; }
    }

}

namespace ROGeLib
{
    public interface IROGePoint3d
    {
        double X { get; set; }
        double Y { get; set; }
        double Z { get; set; }
        void SetXYZ(double x, double y, double z);
    }

    // Created with new: the coclass interface, as the program's type library declares it.
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("DF829534-4DDF-2C94-8693-BF242D5E6DEC"), System.Runtime.InteropServices.CoClass(typeof(ROGePoint3dClass))]
    public interface ROGePoint3d : IROGePoint3d
    {
    }

    [Serializable]
    public partial class ROGePoint3dClass : ROGePoint3d
    {
        /// <summary>
        /// In this stub the coclass behind ROGePoint3d is an ordinary managed class, so new
        /// ROGePoint3d() builds this object in process and its coordinates are auto-properties. A
        /// real interop coclass is instead activated as a COM object and forwards each property to
        /// it.
        /// </summary>
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
    }

    public interface IROGeVector3d
    {
        double X { get; set; }
        double Y { get; set; }
        double Z { get; set; }
        void SetXYZ(double x, double y, double z);
        void SetByPoints(ROGePoint3d from, ROGePoint3d to);
    }

    // Created with new: the coclass interface, as the program's type library declares it.
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("7A864842-43A9-B7F2-CD71-F5C88AC51BF8"), System.Runtime.InteropServices.CoClass(typeof(ROGeVector3dClass))]
    public interface ROGeVector3d : IROGeVector3d
    {
    }

    [Serializable]
    public partial class ROGeVector3dClass : ROGeVector3d
    {
        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }
    }

    public interface IROGeMatrix3d
    {
        void CopyFrom(ROGeMatrix3d other);
        void PreMultBy(ROGeMatrix3d other);
        void SetToRotation(double angle, ROGeVector3d axis, ROGePoint3d center);
        void SetToTranslation(ROGeVector3d vector);
        void SetCoordSystem(ROGePoint3d origin, ROGeVector3d xAxis, ROGeVector3d yAxis, ROGeVector3d zAxis);
    }

    // Created with new: the coclass interface, as the program's type library declares it.
    [System.Runtime.InteropServices.ComImport, System.Runtime.InteropServices.Guid("5338D30B-347F-3837-5054-A86A8B0E1EE6"), System.Runtime.InteropServices.CoClass(typeof(ROGeMatrix3dClass))]
    public interface ROGeMatrix3d : IROGeMatrix3d
    {
    }

    [Serializable]
    public partial class ROGeMatrix3dClass : ROGeMatrix3d
    {
    }

    public interface IROGeSegment3d
    {
        ROGePoint3d FirstPoint { get; set; }
        ROGePoint3d SecondPoint { get; set; }
        ROGePoint3d ThirdPoint { get; set; }
    }

    public interface ROGeSegment3d : IROGeSegment3d
    {
    }

    [Serializable]
    public partial class ROGeSegment3dClass : ROGeSegment3d
    {
        public ROGePoint3d FirstPoint { get; set; } = new ROGePoint3dClass();
        public ROGePoint3d SecondPoint { get; set; } = new ROGePoint3dClass();
        public ROGePoint3d ThirdPoint { get; set; } = new ROGePoint3dClass();
    }

    public interface IROGeSingleLineSegment3d
    {
        ROGePoint3d FirstPoint { get; set; }
        ROGePoint3d LastPoint { get; set; }
    }

    public interface ROGeSingleLineSegment3d : IROGeSingleLineSegment3d
    {
    }

    [Serializable]
    public partial class ROGeSingleLineSegment3dClass : ROGeSingleLineSegment3d
    {
        public ROGePoint3d FirstPoint { get; set; } = new ROGePoint3dClass();
        public ROGePoint3d LastPoint { get; set; } = new ROGePoint3dClass();
    }

    public interface IROGeBoundary3d
    {
        int Count { get; }
        ROGeSingleLineSegment3d AppendLineSegment();
    }

    public interface ROGeBoundary3d : IROGeBoundary3d
    {
    }

    [Serializable]
    public partial class ROGeBoundary3dClass : ROGeBoundary3d
    {
    }

}

namespace ROBarNormDbLib
{
    public interface IBarNormDbAccess
    {
        int Load(string path);
        int IsMetric();
        int SteelSize();
        string GetSteel(int index);
        int Steel_DiamSize(int steel);
        double GetSteelDiam(int steel, int diam);
        string GetSteelDiam_Name(int steel, int diam);
        int GetSteelDiam_IsPlain(int steel, int diam);
        double GetSteelDiam_BendDiam(int steel, int diam);
        double GetSteelDiam_HookBendDiam(int steel, int diam);
        double GetSteelDiam_HookLength(int steel, int diam, int hook);
        int HookAngleSize();
        double GetHookAngle(int index);
        int GetHookLenMode();
        void SetIsSeismic(int seismic);
        void SetIsStirrup(int stirrup);
    }

    public interface BarNormDbAccess : IBarNormDbAccess
    {
    }

    [Serializable]
    public partial class BarNormDbAccessClass : BarNormDbAccess
    {
    }

}

namespace ROBarShapeDbLib
{
    public interface IROBarShapeDbAccess
    {
    }

    public interface ROBarShapeDbAccess : IROBarShapeDbAccess
    {
    }

    [Serializable]
    public partial class ROBarShapeDbAccessClass : ROBarShapeDbAccess
    {
    }

    public interface IROBarEditor
    {
        IRbctData GetData();
        int RefreshObject();
        void Close();
    }

    public interface ROBarEditor : IROBarEditor
    {
    }

    [Serializable]
    public partial class ROBarEditorClass : ROBarEditor
    {
    }

    public interface IRbctData
    {
        IRbctAttribute GetAttribute(string name, int index);
        short GetAttributeNumber(string name);
        int SetAttributeNumber(string name, int count);
    }

    public interface RbctData : IRbctData
    {
    }

    [Serializable]
    public partial class RbctDataClass : RbctData
    {
    }

    public interface IRbctAttribute
    {
        IRbctData GetDataPointerValue(string name, int index);
        double GetDoubleValue(string name, int index);
        int GetLongValue(string name, int index);
        string GetStringValue(string name, int index);
        object GetPoint3dValue(string name, int index);
        int SetDoubleValue(string name, double value, int index);
        int SetLongValue(string name, int value, int index);
        int SetPoint3dValue(string name, double[] value, int index);
        int SetMatrix3dValue(string name, double[,] value, int index);
    }

    public interface RbctAttribute : IRbctAttribute
    {
    }

    [Serializable]
    public partial class RbctAttributeClass : RbctAttribute
    {
    }

}
