using System;
using System.IO;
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
    // What a module writes into its host is in the host's own units and of the host's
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

        // 003 in the analysis program (columnbase-robot.model, no anchor plate in the
        // joint): the plate it places is written in metres, 0.1 x 0.1 x 0.01.
        [Fact]
        public void ColumnBaseWritesItsAnchorPlateInMetres()
        {
            AnalysisHost.Load(Sample("columnbase-robot.model"));
            AutoOk.Arm();

            Assert.True(new REX.DSteelConnColumnB.ExtensionModule().Run());

            RJointFixedColumnBase joint = (RJointFixedColumnBase)JointDialogUser.Joint(1);
            Assert.Equal(0.1, joint.Anchor.AnchorPlate.Length, 6);
            Assert.Equal(0.01, joint.Anchor.AnchorPlate.Thick, 6);
        }

        // 024's knee in the analysis program (HE200B column, IPE300 beam): the end plate is as high
        // as the beam, in metres; both beam stiffeners are h - 2 tf (0.3 - 2 x 0.0107).
        [Fact]
        public void KneeWritesItsPlateAndStiffenersInMetres()
        {
            AnalysisHost.Load(Model("node 1 at=0,0,0", "node 2 at=0,0,3.5", "node 3 at=5,0,3.5", "section HE200B", "section IPE300", "material S235",
                "bar 1 nodes=1,2 section=HE200B material=S235", "bar 2 nodes=2,3 section=IPE300 material=S235",
                "joint 1 kind=RJointKneeClass node=2 bars=1,2 Column.BarNumber=1 Column.Section=HE200B Column.Material=S235 Beam.BarNumber=2 Beam.Section=IPE300 Beam.Material=S235 BoltsClassVector=10.9 BoltsDimensionNamesVector=M16 BoltsDimensionsVector=0.016 open"));
            AutoOk.Arm();

            Assert.True(new REX.DSteelConnB2CEP.ExtensionModule().Run());

            RJointKnee joint = (RJointKnee)JointDialogUser.Joint(1);
            Assert.Equal(0.3, joint.Plate.Length, 6);
            Assert.Equal(0.2786, joint.WebBeamStiffenerVUpper.Length, 6);
            Assert.Equal(0.2786, joint.WebBeamStiffenerVLower.Length, 6);
        }

        // 010 in the analysis program: a round column (40 cm, 6 cm cover) of steel B500 with a bar
        // standard of A400 (6, 8 mm) before B500 (10 to 16 mm): its bars are of B500 sizes and its
        // main bars keep the cover from the rim.
        [Fact]
        public void RoundRcColumnGetsItsSteelAndItsCover()
        {
            string norm = Path.Combine(Path.GetDirectoryName(typeof(Samples).Assembly.Location), "..", "..", "..", "..", "stubs", "Host", "samples", "rcbeam-steels.norm");
            AnalysisHost.Load(Model("node 1 at=0,0,0", "node 2 at=0,0,3", "section C40", "material C25/30", "bar 1 nodes=1,2 section=C40 material=C25/30",
                "rcmember C1 type=I_PCT_RCCOLUMN bars=1 shape=I_RC_CCST_CIRCULAR dims=I_RC_CCDT_DIAMETER:0.4,I_RC_CCDT_HEIGHT1:3,I_RC_CCDT_HEIGHT:2.7 steel=B500,B500 norm=" + norm + " NumberOfElements=1 CalculationOptions.Cover=0.06"));
            IRobotProjectComponentMngr components = RobotHost.Application.Project.ComponentMngr;
            IRConcrColumn column = (IRConcrColumn)((IRobotProjectComponent)components.Get(IRobotProjectComponentType.I_PCT_RCCOLUMN, components.StdLevelName).Get(1)).Data;
            AutoOk.Arm();

            Assert.True(new REX.DReinfColumn.ExtensionModule().Run());

            var bars = column.Reinforcement.Bars.Cast<butl.RCReinforcingBar>().ToArray();
            Assert.NotEmpty(bars);
            Assert.All(bars, b => Assert.InRange(b.Diameter, 0.010 - 1e-9, 0.016 + 1e-9));
            Assert.All(bars.Where(b => b.Type == butl.IRCBarType.I_RCBT_LONGITUDINAL), b => Assert.InRange(Math.Sqrt(Math.Pow(b.Position.Y - 0.2, 2) + Math.Pow(b.Position.Z - 0.2, 2)), 0.0, 0.2 - 0.06));
        }

        // 004 in the analysis program: the joint's bolt diameter is an integer in mm, M16 chosen from
        // the joint's catalogue (diameters in metres) is written 16.
        [Fact]
        public void BeamColumnWritesTheBoltDiameterInMillimetres()
        {
            AnalysisHost.Load(Model("node 1 at=0,0,0", "node 2 at=0,0,4", "node 3 at=6,0,4", "section HE200B", "section IPE200", "material S235",
                "bar 1 nodes=1,2 section=HE200B material=S235", "bar 2 nodes=2,3 section=IPE200 material=S235",
                "joint 1 kind=RJointBeamColumnClass node=2 bars=1,2 ElementType=I_BeamColumnElementType_Angle_Flange BoltsClassVector=8.8,10.9 BoltsDimensionNamesVector=M12,M16 BoltsDimensionsVector=0.012,0.016 AngleRight.BoltsBeam.DiameterName=M16 open"));
            AutoOk.Arm();

            Assert.True(new REX.DSteelConnB2C.ExtensionModule().Run());

            Assert.Equal(16, ((RJointBeamColumn)JointDialogUser.Joint(1)).AngleRight.BoltsBeam.Diameter);
        }

        private static ModelFile Model(params string[] lines)
        {
            string path = Path.GetTempFileName();
            File.WriteAllLines(path, lines);
            try { return ModelFile.Read(path); }
            finally { File.Delete(path); }
        }

        private static T Of<T>(object element, string property)
        {
            return (T)element.GetType().GetProperty(property, BindingFlags.Instance | BindingFlags.NonPublic).GetValue(element);
        }
    }
}
