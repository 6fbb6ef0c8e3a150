/*
 * Two analysis modes; ONLY_LINE is zero, so it is the default value.
 */
using Autodesk.REX.Common;

namespace REX.Common.Geometry
{
    public enum REXAnalizeType
    {
        ONLY_LINE,
        WITH_PROBABLE_ARC,
    }
}
