// Stand-in for the enumerations of the detailing host's COM server library (RBCTCOMSERVERLib).
// Members are the ones the project names; values run in order of first use.
namespace RBCTCOMSERVERLib
{
    public enum eRbCSEditorType
    {
        TRbcaDbRealEditor,
        CreateENV,
    }

    public enum eRbCSObjectType
    {
        eRbCSObjectType_Profile,
        rbCST_BASIC_SESSION,
        rbCST_PROFILE,
        RBCS_UNIVERSAL_BEAM,
        eRbCS_PROFILE_CS,
    }

    public enum ERbcrDbOpenMode
    {
        TRbcrOpenForWrite,
    }

    public enum ERbcrEditorType
    {
        eRbcrDbEditorDescMain,
        TRbcrDbRealEditor,
        ERBCR_EDITOR_DOUBLECLICK,
    }

    public enum ERbcrElEditorType
    {
        RBCR_REBAR_PARAMETER,
    }

    public enum ERbcrObjectType
    {
        eRbcrObjDescriptionElement,
    }

    public enum ERbctAcSelect
    {
        RBCT_AC_SELECT_ALL,
    }

    public enum ERbctAcadColor
    {
        acByLayer,
        RBCT_COLOR_RED,
    }

    public enum ERbctAppplication
    {
        ERBCT_APP_RCAD,
        ERBCT_APP_ESOP,
        ERBCT_APP_CBS,
        ERBCT_APP_ROBOT,
        ERbctAppplicationReinforcing,
        eAppRB,
        RBCT_APP_RCAD,
        eRbctCOMSTEELRad,
    }

    public enum ERbctRCADLayerType
    {
        ERBCT_LAYER_TYPE_RCADSHAPE,
    }

    public enum ERbctUnitsType
    {
        eWLength,
        RBCT_UT_LENGTH,
    }

}
