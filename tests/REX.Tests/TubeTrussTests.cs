using System;
using System.Collections.Generic;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using RobotOM;
using Xunit;

namespace REX.Tests
{
    // 027, tube truss joint: started from the analysis program on an open tube joint (a chord and two
    // diagonals, K type), its screen shows the joint's eccentricity (lengths in mm); the eccentricity
    // typed on the geometry page is written back into the joint on OK, its type and profiles stay. A
    // second start on the same joint shows the value saved by the first; while it is open the program
    // changes the eccentricity and sends its notices (RASS:Refresh, UpdateParams, CodeChanged,
    // MaterialsChanged, UnitsChanged, UpdateJointsNoName): the screen shows the new value and the
    // active code in its title, and OK saves what it shows.
    public class TubeTrussTests
    {
        [Fact]
        public void EccentricityTypedOnTheGeometryPageIsSavedInTheJoint()
        {
            JointDialogUser.NewStructure("TRON168x8", "S235", new[] { 0.0, 0, 0 }, new[] { 3.0, 0, 0 }, new[] { 6.0, 0, 0 }, new[] { 1.5, 0, 1.5 }, new[] { 4.5, 0, 1.5 });
            RobotHost.AddLabel(IRobotLabelType.I_LT_BAR_SECTION, "TRON88.9x5");
            RobotHost.AddBar(1, 1, 2, "TRON168x8", "S235");
            RobotHost.AddBar(2, 2, 3, "TRON168x8", "S235");
            RobotHost.AddBar(3, 2, 4, "TRON88.9x5", "S235");
            RobotHost.AddBar(4, 2, 5, "TRON88.9x5", "S235");
            RJointTubeClass open = RobotHost.AddJoint(new RJointTubeClass(), 1, IRJointConnectionType.I_JCT_NONE, 2, 1, 2, 3, 4);
            open.TubeType = IRJointTubeType.K_Joint_tube_type;
            open.Flange.Profile.Section = "TRON168x8";
            open.Flange.Profile.Material = "S235";
            open.Flange.Excentr = 0.01;
            open.WeldDiag.Thick = 0.004;
            Diagonal(open.DiagLeftUpper, 0.25 * Math.PI);
            Diagonal(open.DiagRightUpper, 0.75 * Math.PI);
            RobotHost.OpenJoint(1);

            string shownFirst = null, shownSecond = null, shownAfterRefresh = null, title = null;
            List<string> answered = new List<string>();
            bool first = JointDialogUser.Run(() => new REX.DSteelConnTubeTruss.ExtensionModule().Run(), form =>
            {
                REXEditBox eccentricity = JointDialogUser.Find<REXEditBox>(form, "e0EditBox");
                shownFirst = eccentricity.Text;
                eccentricity.SetValue("15");
            }, answered);
            Assert.Equal(0.015, ((RJointTube)JointDialogUser.Joint(1)).Flange.Excentr, 6);

            bool second = JointDialogUser.Run(() => new REX.DSteelConnTubeTruss.ExtensionModule().Run(), form =>
            {
                REXEditBox eccentricity = JointDialogUser.Find<REXEditBox>(form, "e0EditBox");
                shownSecond = eccentricity.Text;

                // the program: the eccentricity changed there, then its notices
                ((RJointTube)JointDialogUser.Joint(1)).Flange.Excentr = 0.02;
                RobotHost.SetCode(IRobotCodeType.I_CT_STEEL, "EN 1993-1-8");
                REX.Common.REXExtension module = ((REX.Common.REXExtensionForm)form).ThisExtension;
                Notice(module, "RASS:Refresh");
                shownAfterRefresh = eccentricity.Text;
                foreach (string notice in new[] { "RASS:UpdateParams", "RASS:CodeChanged", "RASS:MaterialsChanged", "RASS:UnitsChanged", "RASS:UpdateJointsNoName" })
                    Notice(module, notice);
                title = form.Text;
            }, answered);

            Assert.True(first);
            Assert.True(second);
            Assert.Equal(new[] { "MainForm", "MainForm" }, answered);
            Assert.Equal("10", shownFirst);
            Assert.Equal("15", shownSecond);
            Assert.Equal("20", shownAfterRefresh);
            Assert.EndsWith(" - EN 1993-1-8", title);
            RJointTube joint = (RJointTube)JointDialogUser.Joint(1);
            Assert.Equal(0.02, joint.Flange.Excentr, 6);
            Assert.Equal(0.004, joint.WeldDiag.Thick, 6);
            Assert.Equal(IRJointTubeType.K_Joint_tube_type, joint.TubeType);
            Assert.Equal("TRON88.9x5", joint.DiagRightUpper.Profile.Section);
            Assert.Equal(0.75 * Math.PI, joint.DiagRightUpper.Profile.Angle, 6);
        }

        // The sample's chord (TRON 168x8) and diagonals (TRON 88.9x5) from the installed catalogue: each
        // diagonal's gap is (h0 / 2 + e) / tan(alpha) - h1 / (2 sin(alpha)), alpha = 45 degrees; OK writes
        // the angles back as the joint held them.
        [Fact]
        public void GapsComeFromTheChordAndDiagonalHeightsAndOkKeepsTheAngles()
        {
            Host.AnalysisHost.Load(Samples.Sample("tubetruss.model"));

            bool result = JointDialogUser.Run(() => new REX.DSteelConnTubeTruss.ExtensionModule().Run(), null, new List<string>());

            Assert.True(result);
            RJointTube joint = (RJointTube)JointDialogUser.Joint(1);
            double gap = (0.168 / 2 + 0.01) - 0.0889 / (2 * Math.Sin(0.25 * Math.PI));
            Assert.Equal(gap, joint.DiagLeftUpper.Gap, 6);
            Assert.Equal(gap, joint.DiagRightUpper.Gap, 6);
            Assert.Equal(0.75 * Math.PI, joint.DiagLeftUpper.Profile.Angle, 5);
            Assert.Equal(0.75 * Math.PI, joint.DiagRightUpper.Profile.Angle, 5);
        }

        // A tube joint given no angles takes them from its bars (the left diagonal at 60 degrees to the
        // chord, the right one at 45): each diagonal's gap comes from its own angle.
        [Fact]
        public void AJointGivenNoAnglesTakesThemFromItsBars()
        {
            JointDialogUser.NewStructure("TRON168x8", "S235", new[] { 0.0, 0, 0 }, new[] { 3.0, 0, 0 }, new[] { 6.0, 0, 0 }, new[] { 2.0, 0, Math.Sqrt(3) }, new[] { 4.5, 0, 1.5 });
            RobotHost.AddLabel(IRobotLabelType.I_LT_BAR_SECTION, "TRON88.9x5");
            RobotHost.AddBar(1, 1, 2, "TRON168x8", "S235");
            RobotHost.AddBar(2, 2, 3, "TRON168x8", "S235");
            RobotHost.AddBar(3, 4, 2, "TRON88.9x5", "S235");
            RobotHost.AddBar(4, 2, 5, "TRON88.9x5", "S235");
            RJointTubeClass open = RobotHost.AddJoint(new RJointTubeClass(), 1, IRJointConnectionType.I_JCT_NONE, 2, 1, 2, 3, 4);
            open.TubeType = IRJointTubeType.K_Joint_tube_type;
            open.Flange.Excentr = 0.01;
            RobotHost.OpenJoint(1);

            Assert.True(JointDialogUser.Run(() => new REX.DSteelConnTubeTruss.ExtensionModule().Run(), null, new List<string>()));

            RJointTube joint = (RJointTube)JointDialogUser.Joint(1);
            Assert.Equal(0.094 / Math.Tan(Math.PI / 3) - 0.0889 / (2 * Math.Sin(Math.PI / 3)), joint.DiagLeftUpper.Gap, 6);
            Assert.Equal(0.094 - 0.0889 / (2 * Math.Sin(Math.PI / 4)), joint.DiagRightUpper.Gap, 6);
        }

        // The sample's joint made a T joint, whose only brace is its post: the post's group on the geometry
        // page can be edited.
        [Fact]
        public void TheTJointsPostCanBeEditedOnTheGeometryPage()
        {
            Host.ModelFile model = Samples.Sample("tubetruss.model");
            model.Lines.Find(l => l.Kind == "joint").Values["TubeType"] = "T_Joint_tube_type";
            Host.AnalysisHost.Load(model);
            bool postEnabled = false;

            bool result = JointDialogUser.Run(() => new REX.DSteelConnTubeTruss.ExtensionModule().Run(), form =>
                postEnabled = JointDialogUser.Find<System.Windows.Forms.GroupBox>(form, "PostGroupBox").Enabled, new List<string>());

            Assert.True(result);
            Assert.True(postEnabled);
        }

        /// <summary>A notice of the program to the open module (a command with its text).</summary>
        private static void Notice(REX.Common.REXExtension module, string text)
        {
            REXCommand command = new REXCommand(REXCommandType.Modify, text);
            module.Command(ref command);
        }

        private static void Diagonal(RJointTubeDiagProfile diagonal, double angle)
        {
            diagonal.Profile.Section = "TRON88.9x5";
            diagonal.Profile.Material = "S235";
            diagonal.Profile.Angle = angle;
            diagonal.Gap = 0.02;
        }
    }
}
