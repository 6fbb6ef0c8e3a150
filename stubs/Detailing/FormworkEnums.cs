// Stand-in for the enumerations of the detailing host's formwork module (Autodesk.SOLRADEX.Formwork.Enums and its
// sub-namespaces). Members are the ones the project names; values run in order of first use.
namespace Autodesk.SOLRADEX.Formwork.Enums
{
    /// <summary>Object types; the type a beam, slab, footing or wall editor is made for is the type of the object it makes (030 lists by the one and erases by the other).</summary>
    public enum eRBCX_OBJ
    {
        RBCX_OBJ_OPENING,
        OBJ_COLUMN,
        OBJ_BEAM,
        OBJ_SLAB,
        OBJ_FOOTING,
        OBJ_WALL,
        OBJ_FORMWORK,
        OBJ_CASTUNIT,
        solradexIdd_BEAM = OBJ_BEAM,
        eRBCX_OBJ_FOUNDATION = OBJ_FOOTING,
        eRBCX_OBJ_SLAB = OBJ_SLAB,
        RBCX_WALL = OBJ_WALL,
    }

    public enum eRBCX_PAR
    {
        Id,
        LevelId,
        Centimeter,
        EnumValue,
        Rad,
        Value,
        Align,
        eRBCX_PAR_SLAB_LEVELID__FORMWORKLEVELINFO_IDLEVELID,
        eRBCX_PAR_SLAB_WIDTHID__PLANARWIDTH_IDWIDTH,
        eRBCX_PAR_SLAB_MATERIALID__PLANARMATERIAL_IDMATERIAL,
        eRBCX_PAR_SLAB_CONTOUR_OFFSET_OFFSET__DOUBLE,
        eRBCX_PAR_SLAB_CONTOUR_OFFSET_REFEDGE__IOBJREFEDGEOPTIONS_ENUM,
        eRBCX_PAR_SLAB_ELEVATION__FORMWORKELEVATION_IDLEVEL,
        eRBCX_PAR_SLAB_ELEVATION__FORMWORKELEVATION_OFFSET,
        eRBCX_PAR_SLAB_LAYERS_STRUCTURE__FORMWORKLAYERSTRUCTURE_DISPOSITION,
        eRBCX_PAR_SLAB_FACE__ENUM,
        eRBCX_PAR_SLAB_TYPE__FORMWORKSLABTYPE_ENUM,
        eRBCX_PAR_OBJECT_HOST__OBJECT_IDOBJECT,
        eRBCX_PAR_OBJECT_HOSTING_CONDITIONS__IELEMENTHOSTINGCONDITION_IDOBJECT,
        eRbcxParSegmentType,
        eRbcxParStartPoint,
        eRbcxParEndPoint,
        eRbcxParMiddlePoint,
        eRbcxParLastPoint,
        PAN_RASDLEVEL_ID,
        PAN_RASDLEVEL_NAME,
        PAN_RASDLEVEL_VALUE,
        RBCX_PAR_MATCH_ENUM,
        RBCX_PAR_MATCH_DOUBLE,
        RBCX_PAR_TECSTR_VALUE,
        RBCX_PAR_DEFAULT_DMETER,
        RBCX_PAR_TECSTR_X,
        RBCX_PAR_MAX,
        eFwfmParNameSection,
        eFwfmParTypeSection,
        eFwfmParWidth,
        eFwfmParHeight,
        eFwfmParWidthWeb,
        eFwfmParWidthFlange,
        eFwfmParFilename,
        RBCX_PAR_OBJID,
        RBCX_PAR_TYPE,
        RBCX_PAR_NUM_DOUBLE,
        RBCX_PAR_POSITION,
    }

    public enum eRBCX_ATT
    {
        IdSsV2DataLevelProfileObject,
        IdSsV2DataMaterialLevel,
        IdCsV2ItemAxisPosition,
        IdSsV2DataMaterialProfileObject,
        IdSsV2DataMaterialObject,
        IdSsV2DataMaterialRotation,
        IdProperties,
        IdCsV2ItemChainAddEnd,
        IdCsV2ItemAxisPosition2,
        IdHeader,
        eRBCX_ATT_SLAB_LEVELID,
        eRBCX_ATT_SLAB_WIDTHID,
        eRBCX_ATT_SLAB_MATERIALID,
        eRBCX_ATT_SLAB_CONTOUR_OFFSET_OFFSET,
        eRBCX_ATT_SLAB_CONTOUR_OFFSET_REFEDGE,
        eRBCX_ATT_SLAB_ELEVATION,
        eRBCX_ATT_SLAB_LAYERS_STRUCTURE,
        eRBCX_ATT_SLAB_FACE,
        eRBCX_ATT_SLAB_TYPE,
        eRBCX_ATT_OBJECT_HOST,
        eRBCX_ATT_OBJECT_HOSTING_CONDITIONS,
        eRbcxAttSynCurveList,
        ATN_RASDLEVEL_PARENT,
        ATN_RASDLEVEL_NAME,
        ATN_PLNASDLEVEL_PARENT,
        ATN_RASDLEVEL_TYPE,
        RBCX_ATT_OPENING_LOCATION_TYPE,
        RBCX_ATT_OPENING_REF_EDGE,
        RBCX_ATT_OPENING_RELATIVE_LOCATION_DISTANCE,
        RBCX_ATT_OPENING_INSERTPOINT,
        RBCX_ATT_OPENING_SECTION_ID,
        RBCX_ATT_OPENING_HORIZONTAL_POSITION,
        RBCX_ATT_OPENING_VERT_DEF_MODE,
        eFwfmAttSectProf,
        eFwfmAttSectDimensions,
        RBCX_ATT_BASE,
        RBCX_ATT_FUNCTION,
        RBCX_ATT_FOOTHLD_LEV,
        RBCX_ATT_TOP,
        RBCX_ATT_FOOTHOLD,
        RBCX_ATT_F_SUBTYPE,
        RBCX_ATT_F_STYLE,
        RBCX_ATT_M_STYLE,
        RBCX_ATT_M_LAYERS,
        RBCX_ATT_ALIGN,
        RBCX_ATT_GEOMETRY,
        RBCX_ATT_ICON,
        RBCX_ATT_OPENINGS,
    }

    public enum eRBCX_EDITOR
    {
        solradexIde_Create,
        eRBCX_EDITOR_STANDARD,
        RBCX_EDITOR_PROPERTY,
        SET,
    }

    public enum eRBCX_SPEC
    {
        RBCX_SPEC_R_WALL,
    }

    public enum MaterialType
    {
        REINFORCED_CONCRETE,
        CONCRETE,
        CERAMIC,
        METAL,
        OTHER,
    }
}

namespace Autodesk.SOLRADEX.Formwork.Enums.Opening
{
    public enum LocationType
    {
        LocationAbove,
        LocationBelow,
        FromEnd,
    }

    public enum VertDefMode
    {
        StandardMode,
    }
}

namespace Autodesk.SOLRADEX.Formwork.Enums.Plane
{
    public enum Type
    {
    }
}

namespace Autodesk.SOLRADEX.Formwork.Enums.Position
{
    public enum AxisPosition
    {
        Left,
        Center,
        Right,
    }

    public enum HorizontalFoothold
    {
        HorizontalFootholdRight,
        HorizontalFootholdLeft,
        HorizontalFootholdCenter,
        Center,
    }

    public enum RefEdge
    {
        Bottom,
        Top,
        Axis,
        TOP,
        eDown,
        eUp,
    }

    public enum EdgeFace
    {
        eCenter_Plane,
    }
}

namespace Autodesk.SOLRADEX.Formwork.Enums.Wall
{
    public enum Function
    {
        Standard,
    }

    public enum Subtype
    {
        Standard,
    }
}

namespace Autodesk.SOLRADEX.Formwork.Enums.Profile
{
    public enum SectionType
    {
        Circular,
        L,
        T,
        None,
        Rectangular,
    }
}
