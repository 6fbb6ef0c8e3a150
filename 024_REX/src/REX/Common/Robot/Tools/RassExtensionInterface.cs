/*
 * Declares a joint-connection contract: implementers return seven RobotOM joint profiles (main,
 * four seats, two angles) and the connection info, and handle layout visibility, right-to-left
 * copying, row and column switching, and SetE1.
 */
using RobotOM;

namespace REX.Common.Robot.Tools
{
    public interface RassExtensionInterface
    {
        void SetVisibleLayouts();


        void CopyRightToLeft(bool enable);

        
        RJointProfile GetMainProfile();

        RJointProfile GetLLSeat();

        RJointProfile GetRLSeat();

        RJointProfile GetLUSeat();

        RJointProfile GetRUSeat();


        RJointProfile GetLeftAngle();


        RJointProfile GetRightAngle();

        RJointConnectionInfo GetJointInfo();



        void SwitchRowsWithColumns(bool columns2rows);


        void SetE1();
    }
}
