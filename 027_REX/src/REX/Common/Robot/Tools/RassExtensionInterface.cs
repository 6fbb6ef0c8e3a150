/*
 * Exposes a joint's connection info and its profiles as RobotOM types, alongside layout, copy and
 * swap actions. Each getter returns an RJointProfile for one part: the main profile, the left or
 * right angle, or one of four seats.
 */
using RobotOM;

namespace REX.Common.Robot.Tools
{
    public interface RassExtensionInterface
    {
        void SetVisibleLayouts();
        void CopyRightToLeft(bool enable);
        RJointProfile GetMainProfile();
        RJointProfile GetLeftAngle();
        RJointProfile GetRightAngle();
        RJointProfile GetLUSeat();
        RJointProfile GetLLSeat();
        RJointProfile GetRUSeat();
        RJointProfile GetRLSeat();
        RJointConnectionInfo GetJointInfo();
        void SwitchRowsWithColumns(bool columns2rows);
        void SetE1();
    }
}
