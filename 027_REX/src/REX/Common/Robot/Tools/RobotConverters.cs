using RobotOM;

namespace REX.Common.Robot.Tools
{
    /// <summary>The analysis program's section shape codes as the connection modules name them.</summary>
    public static class RobotConverters
    {
        /// <summary>The shape families whose dimensions are swapped for a profile turned by a right angle.</summary>
        public enum ShapeTypes
        {
            Uni = IRobotBarSectionShapeType.I_BSST_UPN,
            Channel = IRobotBarSectionShapeType.I_BSST_CHANNEL,
            Toe = IRobotBarSectionShapeType.I_BSST_TEE,
            Ipe = IRobotBarSectionShapeType.I_BSST_IPE,
            Solid = IRobotBarSectionShapeType.I_BSST_SOLID,
        }
    }
}
