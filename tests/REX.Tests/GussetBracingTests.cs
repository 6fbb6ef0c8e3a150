using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.CREXToolbox;
using RobotOM;
using Xunit;

namespace REX.Tests
{
    // 007, gusset plate of crossed bracing: started from the analysis program on an open gusset-cross
    // joint (four diagonals with their profiles, the program's bolt catalogue), its screen lists six
    // pages and shows the joint's plate (lengths in mm). While it is open the program changes the plate
    // and sends its notices (RASS:Refresh, UpdateParams, CodeChanged, MaterialsChanged, UnitsChanged,
    // UpdateJointsNoName): the screen shows the new plate and the active code in its title. The plate
    // thickness then typed on the plate page is written back into the joint on OK, with the first
    // diameter of the catalogue for the bolts; the diagonals' profiles and the plate's material stay.
    public class GussetBracingTests
    {
        [Fact]
        public void PlateThicknessTypedOnThePlatePageIsSavedInTheJoint()
        {
            JointDialogUser.NewStructure("CAE100x10", "S235", new[] { 2.0, 0, 2 }, new[] { 0.0, 0, 0 }, new[] { 4.0, 0, 4 }, new[] { 0.0, 0, 4 }, new[] { 4.0, 0, 0 });
            ((RobotMaterialData)RobotHost.Structure.Labels.Get(IRobotLabelType.I_LT_MATERIAL, "S235").Data).Type = IRobotMaterialType.I_MT_STEEL;
            RobotHost.AddBar(1, 2, 1, "CAE100x10", "S235");
            RobotHost.AddBar(2, 1, 3, "CAE100x10", "S235");
            RobotHost.AddBar(3, 4, 1, "CAE100x10", "S235");
            RobotHost.AddBar(4, 1, 5, "CAE100x10", "S235");
            RJointGussetCrossClass open = RobotHost.AddJoint(new RJointGussetCrossClass(), 1, IRJointConnectionType.I_JCT_NONE, 1, 1, 2, 3, 4);
            Diagonal(open.DiagLeftLower, -0.75 * Math.PI);
            Diagonal(open.DiagLeftUpper, -0.25 * Math.PI);
            Diagonal(open.DiagRightLower, 0.75 * Math.PI);
            Diagonal(open.DiagRightUpper, 0.25 * Math.PI);
            open.BoltsClassVector = Names("5.6", "8.8", "10.9");
            open.BoltsDimensionNamesVector = Names("M12", "M16", "M20");
            RobotValuesArrayClass diameters = new RobotValuesArrayClass(); // in metres, as the joint's other lengths
            diameters.Set(1, 0.012);
            diameters.Set(2, 0.016);
            diameters.Set(3, 0.02);
            open.BoltsDimensionsVector = diameters;
            open.GussetPlate.Thick = 0.01;
            open.GussetPlate.Material = "S235";
            RobotHost.OpenJoint(1);

            int pages = 0;
            string shown = null, shownAfterRefresh = null, title = null;
            List<string> answered = new List<string>();
            bool result = JointDialogUser.Run(() => new REX.DSteelConnGussBracing.ExtensionModule().Run(), form =>
            {
                HostToolbox toolbox = JointDialogUser.Find<HostToolbox>(form, "Toolbox");
                pages = toolbox.Items.Count + toolbox.Categories.Sum(c => c.Items.Count);
                toolbox.Items[5].Select(); // the plate page
                REXEditBox thickness = JointDialogUser.Find<REXEditBox>(form, "tpEditBox");
                shown = thickness.Text;

                // the program: the plate changed there, then its notices
                ((RJointGussetCross)JointDialogUser.Joint(1)).GussetPlate.Thick = 0.014;
                RobotHost.SetCode(IRobotCodeType.I_CT_GENERAL_TYPE, "EN 1993-1-8");
                REX.Common.REXExtension module = ((REX.Common.REXExtensionForm)form).ThisExtension;
                Notice(module, "RASS:Refresh");
                shownAfterRefresh = thickness.Text;
                foreach (string notice in new[] { "RASS:UpdateParams", "RASS:CodeChanged", "RASS:MaterialsChanged", "RASS:UnitsChanged", "RASS:UpdateJointsNoName" })
                    Notice(module, notice);
                title = form.Text;

                thickness.SetValue("12");
            }, answered);

            Assert.True(result);
            Assert.Equal(new[] { "MainForm" }, answered);
            Assert.Equal(6, pages);
            Assert.Equal("10", shown);
            Assert.Equal("14", shownAfterRefresh);
            Assert.EndsWith(" - EN 1993-1-8", title);
            RJointGussetCross joint = (RJointGussetCross)JointDialogUser.Joint(1);
            Assert.Equal(0.012, joint.GussetPlate.Thick, 6);
            Assert.Equal("S235", joint.GussetPlate.Material);
            Assert.Equal(0.012, joint.DiagRightUpper.BoltsDiag.Diameter, 6);
            Assert.Equal("CAE100x10", joint.DiagRightUpper.Profile.Section);
            Assert.Equal(0.25 * Math.PI, joint.DiagRightUpper.Profile.Angle, 6);
        }

        // Diagonals of a channel (a UPN, its three positions: web, rotated flange, flange): the second
        // position picked for a diagonal is saved with the joint, and the module opened on it again shows
        // that position picked.
        [Fact]
        public void PositionPickedForAChannelDiagonalIsShownAgain()
        {
            JointDialogUser.NewStructure("UPN100", "S235", new[] { 2.0, 0, 2 }, new[] { 0.0, 0, 0 }, new[] { 4.0, 0, 4 }, new[] { 0.0, 0, 4 }, new[] { 4.0, 0, 0 });
            ((RobotMaterialData)RobotHost.Structure.Labels.Get(IRobotLabelType.I_LT_MATERIAL, "S235").Data).Type = IRobotMaterialType.I_MT_STEEL;
            RobotBarSectionData channel = (RobotBarSectionData)RobotHost.Structure.Labels.Get(IRobotLabelType.I_LT_BAR_SECTION, "UPN100").Data;
            channel.ShapeType = IRobotBarSectionShapeType.I_BSST_UPN;
            channel.SetValue(IRobotBarSectionDataValue.I_BSDV_H, 0.1);
            channel.SetValue(IRobotBarSectionDataValue.I_BSDV_B, 0.05);
            channel.SetValue(IRobotBarSectionDataValue.I_BSDV_TW, 0.006);
            channel.SetValue(IRobotBarSectionDataValue.I_BSDV_TF, 0.0085);
            RobotHost.AddBar(1, 2, 1, "UPN100", "S235");
            RobotHost.AddBar(2, 1, 3, "UPN100", "S235");
            RobotHost.AddBar(3, 4, 1, "UPN100", "S235");
            RobotHost.AddBar(4, 1, 5, "UPN100", "S235");
            RJointGussetCrossClass open = RobotHost.AddJoint(new RJointGussetCrossClass(), 1, IRJointConnectionType.I_JCT_NONE, 1, 1, 2, 3, 4);
            Diagonal(open.DiagLeftLower, -0.75 * Math.PI);
            Diagonal(open.DiagLeftUpper, -0.25 * Math.PI);
            Diagonal(open.DiagRightLower, 0.75 * Math.PI);
            Diagonal(open.DiagRightUpper, 0.25 * Math.PI);
            foreach (RJointGussetDiagonale diagonal in new[] { open.DiagLeftLower, open.DiagLeftUpper, open.DiagRightLower, open.DiagRightUpper })
                diagonal.Profile.Section = "UPN100";
            RobotHost.OpenJoint(1);

            int items = 0, shownAgain = -1;
            Assert.True(JointDialogUser.Run(() => new REX.DSteelConnGussBracing.ExtensionModule().Run(), form =>
            {
                System.Windows.Forms.ComboBox position = Position(form);
                items = position.Items.Count;
                position.SelectedIndex = 1;
            }, new List<string>()));
            Assert.True(JointDialogUser.Run(() => new REX.DSteelConnGussBracing.ExtensionModule().Run(), form =>
            {
                shownAgain = Position(form).SelectedIndex;
            }, new List<string>()));

            Assert.Equal(3, items);
            Assert.Equal(1, shownAgain);
        }

        // The sample's diagonals hold no bolts; three bolts typed on a diagonal's bolt page get the
        // page's default pitch, 60 mm (the joint's lengths in metres).
        [Fact]
        public void BoltsTypedOnADiagonalWithoutSpacingsGetA60MillimetrePitch()
        {
            Host.AnalysisHost.Load(Samples.Sample("gusset.model"));

            Assert.True(JointDialogUser.Run(() => new REX.DSteelConnGussBracing.ExtensionModule().Run(), form =>
            {
                JointDialogUser.Find<HostToolbox>(form, "Toolbox").Items[3].Select();
                REXEditBox number = form.Controls.Find("nbEditBox", true).OfType<REXEditBox>().First(b => b.Visible);
                number.SetValue("3");
                typeof(System.Windows.Forms.Control).GetMethod("OnLeave", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(number, new object[] { EventArgs.Empty });
            }, new List<string>()));

            RJointGussetCross joint = (RJointGussetCross)JointDialogUser.Joint(1);
            RJointGussetDiagonale bolted = new[] { joint.DiagLeftLower, joint.DiagRightUpper, joint.DiagLeftUpper, joint.DiagRightLower }.Single(d => d.BoltsDiag.Rows == 3);
            Assert.Equal(2, bolted.BoltsDiag.Spacing.Count);
            Assert.Equal(0.06, bolted.BoltsDiag.Spacing.Get(2), 6);
        }

        // A gusset of three diagonals: the module gives the missing one (lower right) its defaults, an
        // end distance of 100 mm among them (the joint's lengths in metres).
        [Fact]
        public void AMissingDiagonalGetsA100MillimetreEndDistance()
        {
            JointDialogUser.NewStructure("L100X100X10", "S235", new[] { 2.0, 0, 2 }, new[] { 0.0, 0, 0 }, new[] { 4.0, 0, 4 }, new[] { 0.0, 0, 4 });
            ((RobotMaterialData)RobotHost.Structure.Labels.Get(IRobotLabelType.I_LT_MATERIAL, "S235").Data).Type = IRobotMaterialType.I_MT_STEEL;
            RobotHost.AddBar(1, 2, 1, "L100X100X10", "S235");
            RobotHost.AddBar(2, 1, 3, "L100X100X10", "S235");
            RobotHost.AddBar(3, 4, 1, "L100X100X10", "S235");
            RobotHost.AddJoint(new RJointGussetCrossClass(), 1, IRJointConnectionType.I_JCT_NONE, 1, 1, 2, 3);
            RobotHost.OpenJoint(1);

            Assert.True(JointDialogUser.Run(() => new REX.DSteelConnGussBracing.ExtensionModule().Run(), null, new List<string>()));

            Assert.Equal(0.1, ((RJointGussetCross)JointDialogUser.Joint(1)).DiagRightLower.DistanceEC, 6);
        }

        // The module started on an open joint of another kind (a knee): it says that the elements are not of
        // a supported type and does not start.
        [Fact]
        public void AJointOfAnotherKindIsRefused()
        {
            JointDialogUser.NewStructure("IPE200", "S235", new[] { 0.0, 0, 3 }, new[] { 0.0, 0, 0 }, new[] { 5.0, 0, 3 });
            RobotHost.AddBar(1, 2, 1, "IPE200", "S235");
            RobotHost.AddBar(2, 1, 3, "IPE200", "S235");
            RobotHost.AddJoint(new RJointKneeClass(), 1, IRJointConnectionType.I_JCT_NONE, 1, 1, 2);
            RobotHost.OpenJoint(1);
            System.IO.StringWriter said = new System.IO.StringWriter();
            System.IO.TextWriter console = Console.Out;
            Console.SetOut(said);
            Host.AutoOk.Arm();
            try
            {
                Assert.False(new REX.DSteelConnGussBracing.ExtensionModule().Run());
            }
            finally
            {
                Host.AutoOk.Disarm();
                Console.SetOut(console);
            }
            Assert.Contains("OK pressed on MessageBoxForm: The selected elements are not of a supported type.", said.ToString());
        }

        /// <summary>The position list of the first diagonal on the page that shows diagonals.</summary>
        private static System.Windows.Forms.ComboBox Position(System.Windows.Forms.Form form)
        {
            JointDialogUser.ShowPageWith(form, "positionComboBox");
            return form.Controls.Find("positionComboBox", true).OfType<System.Windows.Forms.ComboBox>().First(c => c.Visible);
        }

        /// <summary>A notice of the program to the open module (a command with its text).</summary>
        private static void Notice(REX.Common.REXExtension module, string text)
        {
            REXCommand command = new REXCommand(REXCommandType.Command, text);
            module.Command(ref command);
        }

        private static void Diagonal(RJointGussetDiagonale diagonal, double angle)
        {
            diagonal.Exist = true;
            diagonal.Profile.Section = "CAE100x10";
            diagonal.Profile.Material = "S235";
            diagonal.Profile.Angle = angle;
        }

        private static RobotNamesArrayClass Names(params string[] names)
        {
            RobotNamesArrayClass array = new RobotNamesArrayClass();
            for (int i = 0; i < names.Length; i++)
                array.Set(i + 1, names[i]);
            return array;
        }
    }
}
