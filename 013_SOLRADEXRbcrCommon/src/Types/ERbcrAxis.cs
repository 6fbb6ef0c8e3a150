/*
 * Coordinate axes as 0, 1, 2, for example the rotation axis in RbcrVector.Rotate.
 */
namespace SOLRADEX.RbcrCommon.Types
{
    public enum ERbcrAxis
    {
        X = 0,
        Y = 1,
        Z = 2
    }
}
