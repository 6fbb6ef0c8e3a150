#region Using directives


using REX.Common;
using REX.Common.Steel.Connections;
using RobotOM;
using System.Windows.Forms;

#endregion

namespace REX.Common.Robot.Tools
{
    /// <summary>
    /// Interface is used for context dependent windows in Manner of SteelConnection Extensions.
    /// </summary>
    public interface RassExtensionDialInterface
    {
        /// <summary>
        /// Sets the layout for Dialog REXExtension (Linear layout).
        /// </summary>
        void SetLayout();

        /// <summary>
        /// Sets extra controls in Dialog
        /// </summary>
        void SetDialog();

        /// <summary>
        /// Sets all data from the object in the GUI.
        /// </summary>
        /// <remarks>Setting all data form the object in the Dialog; needed after calling SetDialog.</remarks>
        void SetData();
    }

    /// <summary>
    /// Interface for RASS Extensions.
    /// </summary>
    public interface RassExtensionInterface
    {
        /// <summary>
        /// Set controls visibility when layout changes.
        /// </summary>
        void SetVisibleLayouts();

        /// <summary>
        /// Switch right profiles and grading to left.
        /// </summary>
        /// <param name="enable">Enable/Disable</param>
        void CopyRightToLeft(bool enable);

        /// <summary>
        /// Get profile.
        /// </summary>
        /// <returns>RobotOM.RJointProfile</returns>
        RobotOM.RJointProfile GetMainProfile();

        /// <summary>
        /// Get left angle profile.
        /// </summary>
        /// <returns>RobotOM.RJointProfile</returns>
        RobotOM.RJointProfile GetLeftAngle();

        /// <summary>
        /// Get right angle profile.
        /// </summary>
        /// <returns>RobotOM.RJointProfile</returns>
        RobotOM.RJointProfile GetRightAngle();

        /// <summary>
        /// Get left upper stiffener profile.
        /// </summary>
        /// <returns>RobotOM.RJointProfile</returns>
        RobotOM.RJointProfile GetLUSeat();

        /// <summary>
        /// Get left lower stiffener profile.
        /// </summary>
        /// <returns>RobotOM.RJointProfile</returns>
        RobotOM.RJointProfile GetLLSeat();

        /// <summary>
        /// Get right upper stiffener profile.
        /// </summary>
        /// <returns>RobotOM.RJointProfile</returns>
        RobotOM.RJointProfile GetRUSeat();

        /// <summary>
        /// Get right lower stiffener profile.
        /// </summary>
        /// <returns>RobotOM.RJointProfile</returns>
        RobotOM.RJointProfile GetRLSeat();

        /// <summary>
        /// Get joint information.
        /// </summary>
        /// <returns>RobotOM.RJointConnectionInfo</returns>
        RobotOM.RJointConnectionInfo GetJointInfo();

        /// <summary>
        /// Switch rows with columns.
        /// </summary>
        void SwitchRowsWithColumns(bool columns2rows);

        /// <summary>
        /// Copy left flange size in left edge distance.
        /// </summary>
        void SetE1();
    }
}
