using System.Collections.Generic;
using System.Linq;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.CREXToolbox;
using RobotOM;
using Xunit;

namespace REX.Tests
{
    // 012, column connection: started from the analysis program on an open column base joint, its
    // screen lists the column, end plate and foot pages and shows the joint's values (lengths in mm);
    // the column length typed on the column page and the base plate thickness typed on the end plate
    // page are written back into the joint on OK, its column section stays.
    public class ColumnConnectionTests
    {
        [Fact]
        public void ValuesTypedOnTheColumnAndEndPlatePagesAreSavedInTheJoint()
        {
            JointDialogUser.NewStructure("HEA300", "S235", new[] { 0.0, 0, 0 }, new[] { 0.0, 0, 4 });
            RobotHost.AddBar(1, 1, 2, "HEA300", "S235");
            RJointFixedColumnBaseClass open = RobotHost.AddJoint(new RJointFixedColumnBaseClass(), 1, IRJointConnectionType.JointT_Column_FixedColumnBase, 1, 1);
            open.Profile.BarNumber = 1;
            open.Profile.Section = "HEA300";
            open.Profile.Material = "S235";
            open.Base.Thick = 0.02;
            RobotHost.OpenJoint(1);

            int pages = 0;
            string lengthShown = null, thicknessShown = null;
            List<string> answered = new List<string>();
            bool result = JointDialogUser.Run(() => new REX.DSteelConnColumnC.ExtensionModule().Run(), form =>
            {
                HostToolbox toolbox = JointDialogUser.Find<HostToolbox>(form, "Toolbox");
                pages = toolbox.Items.Count + toolbox.Categories.Sum(c => c.Items.Count);
                REXEditBox length = JointDialogUser.Find<REXEditBox>(form, "lcEditBox");
                lengthShown = length.Text;
                length.SetValue("3500");
                toolbox.Items[1].Select(); // the end plate page
                REXEditBox thickness = JointDialogUser.Find<REXEditBox>(form, "bpEditBox");
                thicknessShown = thickness.Text;
                thickness.SetValue("25");
            }, answered);

            Assert.True(result);
            Assert.Equal(new[] { "MainForm" }, answered);
            Assert.Equal(3, pages);
            Assert.Equal("4000", lengthShown);
            Assert.Equal("20", thicknessShown);
            RJointFixedColumnBase joint = (RJointFixedColumnBase)JointDialogUser.Joint(1);
            Assert.Equal(3.5, joint.ColumnLength, 6);
            Assert.Equal(0.025, joint.Base.Thick, 6);
            Assert.Equal("HEA300", joint.Profile.Section);
        }

        // The sample's column (HEB 200 of the installed catalogue) on the column page's dimensions; the
        // stepped foot chosen on the foot page reaches the joint with its dimensions, and the values the
        // joint does not hold (0) are the module's own.
        [Fact]
        public void ColumnPageShowsTheSectionAndTheFootReachesTheJoint()
        {
            Host.AnalysisHost.Load(Samples.Sample("column.model"));

            string height = null, flange = null;
            bool result = JointDialogUser.Run(() => new REX.DSteelConnColumnC.ExtensionModule().Run(), form =>
            {
                height = JointDialogUser.Find<REXEditBox>(form, "hcEditBox").Text;
                flange = JointDialogUser.Find<REXEditBox>(form, "tfcEditBox").Text;
                HostToolbox toolbox = JointDialogUser.Find<HostToolbox>(form, "Toolbox");
                toolbox.Items[2].Select(); // the foot page
                JointDialogUser.Find<System.Windows.Forms.ComboBox>(form, "TypeComboBoxImage").SelectedIndex = 1; // stepped
                JointDialogUser.Find<REXEditBox>(form, "l1EditBox").SetValue("700");
            }, new List<string>());

            Assert.True(result);
            Assert.Equal("200", height);
            Assert.Equal("15", flange);
            RJointFixedColumnBase joint = (RJointFixedColumnBase)JointDialogUser.Joint(1);
            Assert.Equal(IRJointFoundationType.FoundationType_Stepped, joint.Foundation.Type);
            Assert.Equal(0.7, joint.Foundation.L1, 6);
            Assert.Equal(0.4, joint.Foundation.H1, 6);
            Assert.Equal(0.8, joint.Foundation.Height, 6);
            Assert.Equal(0.02, joint.UpperPlate.Thick, 6);
        }

        // 003, column base, in the analysis program (columnbase-robot.model): the grout's
        // characteristic strength of the joint (25 MPa) is a stress, shown on the code parameters
        // page in MPa; the 30 typed there reaches the joint as 30 MPa.
        [Fact]
        public void ColumnBaseGroutStrengthIsShownAndSavedAsAStress()
        {
            Host.AnalysisHost.Load(Samples.Sample("columnbase-robot.model"));
            ((RJointFixedColumnBase)JointDialogUser.Joint(1)).Foundation.GroutLayer_fckg = 25e6;

            string shown = null;
            bool result = JointDialogUser.Run(() => new REX.DSteelConnColumnB.ExtensionModule().Run(), form =>
            {
                JointDialogUser.Find<HostToolbox>(form, "Toolbox").Items.Single(i => i.Name == "CodeParams").Select();
                REXEditBox strength = JointDialogUser.Find<REXEditBox>(form, "fckgEditBox");
                shown = strength.Text;
                strength.SetValue("30");
            }, new List<string>());

            Assert.True(result);
            Assert.Equal("25", shown);
            Assert.Equal(30e6, ((RJointFixedColumnBase)JointDialogUser.Joint(1)).Foundation.GroutLayer_fckg, 6);
        }

        // 003, column base, in the BIM host (columnbase.model, lengths shown in metres): a shear key
        // chosen as a cross of plates as thick as it is wide (0.04) is a solid square bar of that
        // side in the connection's family.
        [Fact]
        public void ColumnBaseCrossShearKeyAsThickAsWideIsASquareOfItsWidth()
        {
            Autodesk.Revit.UI.UIApplication ui = Host.BimHost.Load(Samples.Sample("columnbase.model"));
            string message = "";
            Host.AutoOk.Answer = form =>
            {
                if (form.GetType().Name != "MainForm")
                    return;
                JointDialogUser.Find<HostToolbox>(form, "Toolbox").Items.Single(i => i.Name == "Wedge").Select();
                System.Windows.Forms.Control page = JointDialogUser.Find<System.Windows.Forms.Control>(form, "UsrCtrlWedge");
                page.Controls.Find("TypeComboBoxImage", true).OfType<System.Windows.Forms.ComboBox>().First().SelectedIndex = 1; // cross of plates
                page.Controls.Find("twEditBox", true).OfType<REXEditBox>().First().SetValue("0.04");
                page.Controls.Find("bwEditBox", true).OfType<REXEditBox>().First().SetValue("0.04");
            };
            Autodesk.Revit.UI.Result result;
            try { result = Host.BimHost.Execute(new REX.DSteelConnColumnB.DirectRevitAccess(), ui, ref message); }
            finally { Host.AutoOk.Answer = null; }

            Assert.Equal(Autodesk.Revit.UI.Result.Succeeded, result);
            Autodesk.Revit.DB.Family family = ui.ActiveUIDocument.Document.AllElements.OfType<Autodesk.Revit.DB.Family>().Single(f => f.FamilyDocument != null);
            double[][] loops = family.FamilyDocument.AllElements.OfType<Autodesk.Revit.DB.Extrusion>()
                .Select(e => ((Autodesk.Revit.DB.CurveArrArray)typeof(Autodesk.Revit.DB.Extrusion).GetProperty("Sketch", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(e)).get_Item(0)
                    .Cast<Autodesk.Revit.DB.Curve>().Select(c => c.get_EndPoint(0).DistanceTo(c.get_EndPoint(1))).ToArray()).ToArray();
            Assert.Contains(loops, l => l.Length == 4 && l.All(side => System.Math.Abs(side - 0.04 / 0.3048) < 1e-6));
        }

        // A base plate bears on a concrete foundation: the concrete class, cement amount and steel to
        // concrete ratio on the column page can be typed in (column.model: a fixed column base).
        [Fact]
        public void ConcreteInputsAreOpenForABasePlate()
        {
            Host.AnalysisHost.Load(Samples.Sample("column.model"));

            bool[] enabled = null;
            Assert.True(JointDialogUser.Run(() => new REX.DSteelConnColumnC.ExtensionModule().Run(), form =>
            {
                enabled = new[] { "ClassEditBox", "CementAmountEditBox", "nEditBox" }.Select(n => JointDialogUser.Find<REXEditBox>(form, n).Enabled).ToArray();
            }, new List<string>()));

            Assert.Equal(new[] { true, true, true }, enabled);
        }
    }
}
