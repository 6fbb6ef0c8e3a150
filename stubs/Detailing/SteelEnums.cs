// Stand-in for the enumerations of the detailing host's steel module (Autodesk.SOLRADEX.Steel: eRBCS_OBJ, eRBCS_EDITOR).
// Members are the ones the project names; values run in order of first use.
namespace Autodesk.SOLRADEX.Steel
{
    public enum eRBCS_OBJ
    {
        RBCS_OBJ_PROF_STD,
        RBCS_OBJ_PLATE,
        RBCS_OBJ_BOLT,
        RBCS_OBJ_UOBJ,
        OBJ_ISCONNECTOR,
        OBJ_PROF_3D,
        OBJ_PLATE_3D,
        eRBCS_OBJ_CONNECTION,
        eRBCS_OBJ_ASSEMBLY,
        eRBCS_OBJ_CONNECTOR,
        eRBCS_OBJ_COMPONENT,
        RBCS_PRF_OBJ,
        RBCS_OBJ_PART,
        RBCS_PART_OBJ,
        RBCS_REP,
        RBCS_ERB_BOLT,
        RBCS_ERB_WELD,
        RBCS_OBJ_RBCSPART,
        ERBCS_PARTS,
        eRBCS_OBJ_FITTING,
        eRBCS_WELD,
        eRBCS_PROFILE,
        eRBCS_CONNECTOR,
        eRBCS_OBJ_PROFILE,
        ERBCS_OBJ_PROFILE,
        rbcs_RbCSMdlProfile,
    }

    public enum eRBCS_EDITOR
    {
        RBCS_ST_BASE,
        eRBCS_EDIT_STANDARD,
        RBCS_EDITOR_DEFAULT,
        RBCS_EDITOR_NEW,
        RBCS_EDITOR_CREATE,
        RBCS_EDITOR_WRITE,
        RBCS_EDITOR_TOP,
        RBCS_EDITOR_READ,
        ARBCS_READ,
        eRBCS_EDITOR_DEFAULT,
        eRBCS_GET,
        eRBCS_R,
        RBCS_EDITOR_DATA,
        ERBCS_EDITOR_MDL,
        eRBCS_EDITOR_ENTITY,
        eRBCS_EDITOR_0,
    }

}

