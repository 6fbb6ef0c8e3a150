// Stand-in for the enumerations of the detailing host's core API (Autodesk.SOLRADEX.Root: eRBCT_*, RbctGe.ESegment).
// Members are the ones the project names; values run in order of first use.
namespace Autodesk.SOLRADEX.Root
{
    public enum eRBCT_APPLICATION
    {
        RBCT_APP_RBDESIGN,
        RBCT_APP_TEKLA,
        eRBCT_AC,
        ERBCT_APP_ARCHITECTURAL,
        RBCT_APP_TRIBON,
        eRBCT_APPLICATION_AUTO_CAD,
        eRBCT_APP_RBCR,
        eRBCT_APPLICATION_RBCR,
    }

    public enum eRBCT_OBJ
    {
        eRBCT_OBJ_MARK_LINE,
        eRBCT_OBJ_MARK,
        RBCT_MLINE_AXIS,
        RBCT_MLINE_COTE,
    }

    public enum eRBCT_PAR
    {
        eRBCT_PAR_LOCATION_P1,
        eRBCT_PAR_ARROW_TYPE,
        eRBCT_PAR_GRAPH_TEXT_T3D,
        eRBCT_PAR_FRAME_VISIBILITY,
        eRBCT_PARAM_ATTR_SYMBOL_SIZE,
        RBCT_PAR_POSITION,
        RBCT_PAR_POINTER,
        RBCT_PAR_MARK_PT,
        RBCT_PAR_LABEL_DATA,
        RBCT_PAR_TEXT_ALIGNMENT,
        RBCT_PAR_LEADER_PT,
        RBCT_PAR_COTE_PERFMOVE,
    }

    public enum eRBCT_ATT
    {
        eRBCT_ATT_GRAPH_POLYLINE,
        eRBCT_ATT_GRAPH_TEXT,
        eRBCT_ATT_LINE_SECT_MARK,
        RBCT_ATT_MLINE_PT_START,
        RBCT_ATT_MLINE_PT_END,
        RBCT_ATT_DESC_UTP,
        RBCT_ATT_DESC_STRING,
        RBCT_ATT_MLINE_PTS,
    }

    public enum eRBCT_EDITOR
    {
        RBCTEDITOR_DEFAULT,
    }

    public enum eRBCT_UNITS_TYPE
    {
        RBCT_UNITS_ENGLISH,
        eRBCT_DEFAULT_UNITS,
        eDecimal,
    }

    public enum eRBCT_RCADLAYER
    {
        eRBCT_RCADLAYER_DIMENSION,
        rcTEXT,
    }

    public enum eRBCT_ACADCOLOR
    {
        BYLAYER,
    }

    public enum eRBCT_ACALIGMENT
    {
        acAlignBottomLeft,
    }

    public enum eRBCT_ACREGENTYPE
    {
        erbRegenAll,
    }

    public enum eRBCT_ACSELECT
    {
        eRBCT_ACSELECT_ALL,
    }

}

namespace Autodesk.SOLRADEX.Root
{
    public static class RbctGe
    {
        public enum ESegment
        {
            line,
            arc,
            Line,
            Circle,
        }
    }
}
