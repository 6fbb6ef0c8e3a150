using System.Collections.Generic;
using System.Windows.Forms;
using RobotOM;
using Xunit;

namespace REX.Tests
{
    // 004, beam-to-column shear connection: started from the analysis program on an open
    // beam-to-column joint with angles on the column flange, its element page shows angles and no
    // brackets; the user swaps the angles for plates and the joint read back holds plates.
    public class BeamColumnConnectionTests
    {
        [Fact]
        public void PlatesChosenOnTheElementPageAreSavedInTheJoint()
        {
            JointDialogUser.NewStructure("IPE300", "S235", new[] { 0.0, 0, 0 }, new[] { 0.0, 0, 4 }, new[] { 6.0, 0, 4 });
            RobotHost.AddLabel(IRobotLabelType.I_LT_BAR_SECTION, "HEA300");
            RobotHost.AddBar(1, 1, 2, "HEA300", "S235");
            RobotHost.AddBar(2, 2, 3, "IPE300", "S235");
            RJointBeamColumnClass open = RobotHost.AddJoint(new RJointBeamColumnClass(), 1, IRJointConnectionType.I_JCT_NONE, 2, 1, 2);
            open.ElementType = IRJointBeamColumnElementType.I_BeamColumnElementType_Angle_Flange;
            RobotHost.OpenJoint(1);

            bool anglesShown = false, bracketsShown = true;
            List<string> answered = new List<string>();
            bool result = JointDialogUser.Run(() => new REX.DSteelConnB2C.ExtensionModule().Run(), form =>
            {
                anglesShown = JointDialogUser.Find<CheckBox>(form, "AngleCheckBox").Checked;
                bracketsShown = JointDialogUser.Find<CheckBox>(form, "StiffenerCheckBox").Checked;
                JointDialogUser.Find<CheckBox>(form, "PlateCheckBox").Checked = true;
            }, answered);

            Assert.True(result);
            Assert.Equal(new[] { "MainForm" }, answered);
            Assert.True(anglesShown);
            Assert.False(bracketsShown);
            RJointBeamColumn joint = (RJointBeamColumn)JointDialogUser.Joint(1);
            Assert.Equal(IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Flange, joint.ElementType);
        }

        // The module started on an open joint of another kind (a knee): the joint is not taken for a
        // beam-to-column joint, its bolt catalogue is not read from a joint that is missing (no null
        // reference), and the knee stays as it was.
        [Fact]
        public void AJointOfAnotherKindIsNotReadAsABeamToColumnJoint()
        {
            JointDialogUser.NewStructure("IPE300", "S235", new[] { 0.0, 0, 0 }, new[] { 0.0, 0, 4 }, new[] { 6.0, 0, 4 });
            RobotHost.AddLabel(IRobotLabelType.I_LT_BAR_SECTION, "HEA300");
            RobotHost.AddBar(1, 1, 2, "HEA300", "S235");
            RobotHost.AddBar(2, 2, 3, "IPE300", "S235");
            RobotHost.AddJoint(new RJointKneeClass(), 1, IRJointConnectionType.I_JCT_NONE, 2, 1, 2);
            RobotHost.OpenJoint(1);
            System.IO.StringWriter log = new System.IO.StringWriter();
            System.Diagnostics.TextWriterTraceListener listener = new System.Diagnostics.TextWriterTraceListener(log);
            System.Diagnostics.Trace.Listeners.Add(listener);
            try
            {
                JointDialogUser.Run(() => new REX.DSteelConnB2C.ExtensionModule().Run(), null, new List<string>());
            }
            finally
            {
                System.Diagnostics.Trace.Listeners.Remove(listener);
            }

            Assert.DoesNotContain("NullReferenceException", log.ToString());
            Assert.IsType<RJointKneeClass>(JointDialogUser.Joint(1));
        }
    }
}
