using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.REX.Common;
using RobotOM;
using Xunit;

namespace REX.Tests
{
    // 020, beam-to-girder connection: started from the analysis program on an open beam-to-girder
    // joint with stiffeners on both sides (long on the left, short on the right), its first page
    // shows stiffeners, not symmetric; the user makes the joint symmetric and picks the first
    // stiffener layout (short), and the joint read back is symmetric with short stiffeners on both sides.
    public class BeamGirderConnectionTests
    {
        [Fact]
        public void SymmetryAndLayoutChosenOnTheFirstPageAreSavedInTheJoint()
        {
            JointDialogUser.NewStructure("IPE500", "S235", new[] { 0.0, 0, 4 }, new[] { 6.0, 0, 4 }, new[] { 3.0, 0, 4 }, new[] { 3.0, 5, 4 });
            RobotHost.AddLabel(IRobotLabelType.I_LT_BAR_SECTION, "IPE300");
            RobotHost.AddBar(1, 1, 3, "IPE500", "S235");
            RobotHost.AddBar(2, 3, 2, "IPE500", "S235");
            RobotHost.AddBar(3, 3, 4, "IPE300", "S235");
            RJointBeamGirderClass open = RobotHost.AddJoint(new RJointBeamGirderClass(), 1, IRJointConnectionType.I_JCT_NONE, 3, 1, 3);
            open.ElementType = IRJointElementType.I_ET_4_STIFF_LONG_S_SHORT_S;
            RobotHost.OpenJoint(1);

            bool stiffenersShown = false, symmetricShown = true;
            List<string> answered = new List<string>();
            bool result = JointDialogUser.Run(() => new REX.DSteelConnB2G.ExtensionModule().Run(), form =>
            {
                stiffenersShown = JointDialogUser.Find<CheckBox>(form, "StiffenerCheckBox").Checked;
                symmetricShown = JointDialogUser.Find<CheckBox>(form, "SymetricCheckBox").Checked;
                JointDialogUser.Find<CheckBox>(form, "SymetricCheckBox").Checked = true;
                JointDialogUser.Find<ComboBox>(form, "ElementsComboBoxImage").SelectedIndex = 0;
            }, answered);

            Assert.True(result);
            Assert.Equal(new[] { "MainForm" }, answered);
            Assert.True(stiffenersShown);
            Assert.False(symmetricShown);
            RJointBeamGirder joint = (RJointBeamGirder)JointDialogUser.Joint(1);
            Assert.True(joint.IsSymetric);
            Assert.Equal(IRJointElementType.I_ET_4_STIFF_SHORT_S, joint.ElementType);
        }

        // The program's steel-joint code switched to the Spanish annex while the dialog is open: its notice
        // rebuilds the dialog for that code, whose name the title shows.
        [Fact]
        public void TheSpanishAnnexChosenInTheProgramIsTakenUp()
        {
            Host.AnalysisHost.Load(Samples.Sample("beamgirder.model"));

            string title = null;
            Assert.True(JointDialogUser.Run(() => new REX.DSteelConnB2G.ExtensionModule().Run(), form =>
            {
                RobotProjectPreferencesClass preferences = (RobotProjectPreferencesClass)RobotHost.Application.Project.Preferences;
                preferences.SetActiveCode(IRobotCodeType.I_CT_STEEL_JOINT, "EN 1993-1-8:2005/AN ES");
                preferences.SetActiveCodeNumber(IRobotCodeType.I_CT_STEEL_JOINT, (int)REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_ESP);
                REX.Common.REXExtension module = ((REX.Common.REXExtensionForm)form).ThisExtension;
                REXCommand command = new REXCommand(REXCommandType.CSC, "RASS:CodeChanged");
                module.Command(ref command);
                title = form.Text;
            }, new List<string>()));

            Assert.EndsWith(" - EN 1993-1-8:2005/AN ES", title);
        }

        // The sample's joint has stiffeners on both sides; with its profiles page open, the user makes it a
        // joint of a right beam only in the program: the refreshed page shows the right beam alone, without
        // the tabs of the left and right beams.
        [Fact]
        public void TheLeftBeamTakenAwayInTheProgramHidesTheBeamTabsOfTheOpenProfilesPage()
        {
            Host.AnalysisHost.Load(Samples.Sample("beamgirder.model"));

            bool tabsBefore = false, tabsAfter = true;
            Assert.True(JointDialogUser.Run(() => new REX.DSteelConnB2G.ExtensionModule().Run(), form =>
            {
                JointDialogUser.ShowPageWith(form, "SidesTabControl");
                TabControl tabs = JointDialogUser.Find<TabControl>(form, "SidesTabControl");
                tabsBefore = tabs.Visible;
                ((RJointBeamGirder)JointDialogUser.Joint(1)).ElementType = IRJointElementType.I_ET_3_STIFF_SHORT_S_RIGHT;
                REX.Common.REXExtension module = ((REX.Common.REXExtensionForm)form).ThisExtension;
                REXCommand command = new REXCommand(REXCommandType.CSC, "RASS:Refresh");
                module.Command(ref command);
                tabsAfter = tabs.Visible;
            }, new List<string>()));

            Assert.True(tabsBefore);
            Assert.False(tabsAfter);
        }

        // The sample's joint takes its girder (IPE 300 of the installed catalogue) and beam from its bars:
        // a stiffener is as wide as the girder's web between its flanges (300 - 2 x 10.7 mm); the plate's
        // fillet weld (the joint's default) comes back a fillet weld; the stiffener's bolts, two rows as a new
        // joint holds them, come back at the joint's own pitch (0.1 m), as the program's active joint code
        // (EN 1993-1-8:2005) lays them out symmetrically.
        [Fact]
        public void StiffenerWidthComesFromTheGirderAndAFilletWeldStaysFillet()
        {
            Host.AnalysisHost.Load(Samples.Sample("beamgirder.model"));

            double width = 0;
            bool result = JointDialogUser.Run(() => new REX.DSteelConnB2G.ExtensionModule().Run(), form =>
            {
                object extension = ((REX.Common.REXExtensionForm)form).ThisExtension;
                REX.DSteelConnBeamData.Data data = (REX.DSteelConnBeamData.Data)extension.GetType().GetMethod("GetJointData").Invoke(extension, null);
                width = data.StiffLeft.width.val;
            }, new List<string>());

            Assert.True(result);
            Assert.Equal(0.300 - 2 * 0.0107, width, 6);
            RJointBeamGirder joint = (RJointBeamGirder)JointDialogUser.Joint(1);
            Assert.Equal("IPE200", joint.BeamRight.Profile.Section);
            Assert.Equal(IRJointWeldType.I_WT_FILLET, joint.PlateLeft.WeldsMain.Type);
            Assert.Equal(0.1, joint.StiffenerLeft.BoltsBeam.SpacingV, 6);
        }

        // Short stiffeners on both sides (IPE 200 beams on an IPE 400 girder): a stiffener spans its beam's
        // depth, so its two centred bolts 80 mm apart lie (200 - 80) / 2 below the beam's upper edge.
        [Fact]
        public void CentredBoltsOfShortStiffenersLieOnTheBeamsDepth()
        {
            JointDialogUser.NewStructure("IPE400", "S235", new[] { 0.0, 0, 4 }, new[] { 6.0, 0, 4 }, new[] { 3.0, 0, 4 }, new[] { 3.0, 5, 4 }, new[] { 3.0, -5, 4 });
            RobotHost.AddLabel(IRobotLabelType.I_LT_BAR_SECTION, "IPE200");
            RobotHost.AddBar(1, 1, 3, "IPE400", "S235");
            RobotHost.AddBar(2, 3, 2, "IPE400", "S235");
            RobotHost.AddBar(3, 3, 4, "IPE200", "S235");
            RobotHost.AddBar(4, 5, 3, "IPE200", "S235");
            RJointBeamGirderClass open = RobotHost.AddJoint(new RJointBeamGirderClass(), 1, IRJointConnectionType.I_JCT_NONE, 3, 1, 3, 4);
            open.ElementType = IRJointElementType.I_ET_4_STIFF_SHORT_S;
            open.StiffenerRight.BoltsBeam.CenterElement = 1;
            open.StiffenerRight.BoltsBeam.SpacingV = 0.08;
            RobotHost.OpenJoint(1);

            Assert.True(JointDialogUser.Run(() => new REX.DSteelConnB2G.ExtensionModule().Run(), null, new List<string>()));

            Assert.Equal(0.06, ((RJointBeamGirder)JointDialogUser.Joint(1)).StiffenerRight.BoltsBeam.DistFromUpperBeamEdge, 6);
        }
    }
}
