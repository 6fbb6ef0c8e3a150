using System.Linq;
using System.Reflection;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Host;
using RobotOM;
using Xunit;
using static REX.Tests.Samples;

namespace REX.Tests
{
    // Issue 22: what a module writes into its host is in the host's own units and of the host's
    // own data (the engine's interface spellings give the side their callers read and write).
    public class HostUnitsTests
    {
        // 004 in the analysis program: the joint's angle length and plate thickness (metres,
        // beamcolumn-angles.model) are the same after the module has read the joint and written it back on OK.
        [Fact]
        public void BeamColumnJointLengthsComeBackAsTheyWere()
        {
            AnalysisHost.Load(Sample("beamcolumn-angles.model"));
            AutoOk.Arm();

            Assert.True(new REX.DSteelConnB2C.ExtensionModule().Run());

            RJointBeamColumn joint = (RJointBeamColumn)JointDialogUser.Joint(1);
            Assert.Equal(0.2, joint.AngleRight.Element.Length, 6);
            Assert.Equal(0.01, joint.PlateRight.Thick, 6);
        }

        // 024 in the BIM host (endplate.model, feet): the end plate of the generated family is as
        // thick as the column's flange (tf 0.046) and as wide as the column (b 0.984).
        [Fact]
        public void EndPlateIsSizedFromTheColumnInFeet()
        {
            UIApplication ui = BimHost.Load(Sample("endplate.model"));
            Document doc = ui.ActiveUIDocument.Document;
            FamilyInstance[] members = doc.AllElements.OfType<FamilyInstance>().ToArray();
            string message = "";

            Assert.Equal(Result.Succeeded, BimHost.Execute(new REX.DSteelConnB2CEP.DirectRevitAccess(), ui, ref message));

            Family family = doc.AllElements.OfType<FamilyInstance>().Single(e => !members.Contains(e)).Symbol.Family;
            Extrusion plate = family.FamilyDocument.AllElements.OfType<Extrusion>().First();
            // the extrusion's depth and sketch, which the host's API keeps to the family document
            Assert.Equal(0.046, Of<double>(plate, "ExtrusionEnd"), 6);
            double[] y = Of<CurveArrArray>(plate, "Sketch").get_Item(0).Cast<Curve>().Select(c => c.get_EndPoint(0).Y).ToArray();
            Assert.Equal(0.984, y.Max() - y.Min(), 6);
        }

        // 022 in the analysis program: the RC beam's steel is B500, its bar standard (rcbeam-steels.model)
        // has A400 (6, 8 mm) before B500 (10 to 16 mm): every bar is of a B500 size.
        [Fact]
        public void RcBeamBarsAreOfTheBeamsSteel()
        {
            AnalysisHost.Load(Sample("rcbeam-steels.model"));
            IRobotProjectComponentMngr components = RobotHost.Application.Project.ComponentMngr;
            RCMemberBase beam = (RCMemberBase)((IRobotProjectComponent)components.Get(IRobotProjectComponentType.I_PCT_RCBEAM, components.GetLevelName(1)).Get(1)).Data;
            AutoOk.Arm();

            Assert.True(new REX.DReinfBeam.ExtensionModule().Run());

            RCReinforcingBarClass[] bars = ((RCReinforcingBarsClass)((RCReinforcementClass)beam.Reinforcement).Bars).Cast<RCReinforcingBarClass>().ToArray();
            Assert.NotEmpty(bars);
            Assert.All(bars, b => Assert.InRange(b.Diameter, 0.010 - 1e-9, 0.016 + 1e-9));
        }

        private static T Of<T>(object element, string property)
        {
            return (T)element.GetType().GetProperty(property, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(element);
        }
    }
}
