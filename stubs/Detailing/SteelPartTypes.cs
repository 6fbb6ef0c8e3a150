// Stand-in for the detailing host's steel part types (Autodesk.SOLRADEX.Steel.eRbcsPartType).
// Members are the ones the project names. 011's processor sends part types 2-5 and 24-27 to
// RecalculateSegments and tests the names in pairs; the segmented pair is 26/27.
namespace Autodesk.SOLRADEX.Steel
{
    public enum eRbcsPartType
    {
        eRBCS_PRT_Z_ANGLE = 2,
        eRBCS_PRT_S_ANGLE = 3,
        eRBCS_PRT_L_WELDED = 4,
        eRBCS_PRT_U_WELDED = 5,
        eRBCS_PRT_V_WELDED_H = 24,
        eRBCS_PRT_H_WELDED_V = 25,
        eRBCS_PRT_SEGMENTED_Z = 26,
        eRBCS_PRT_SEGMENTED_S = 27,
    }
}
