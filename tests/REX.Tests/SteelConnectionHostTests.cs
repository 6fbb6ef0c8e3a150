using System;
using System.IO;
using System.Linq;
using Autodesk.REX.Common;
using Autodesk.REX.Controls.CREXToolbox;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Host;
using RobotOM;
using SOLRADEX.GardeTro;
using Xunit;
using static REX.Tests.Samples;

namespace REX.Tests
{
    // 002/003/024/011, the steel connections, started as their hosts start them (stubs/Host):
    // each module's screen is answered OK by the Host's auto-OK, then the host model is read back.
    public class SteelConnectionHostTests
    {
        // 003, column base, in the BIM host: on the selected column its main form opens; OK
        // generates the connection's family and places one instance of it at the column's base; a second
        // run on the column edits that connection and leaves one.
        [Fact]
        public void ColumnBaseInTheBimHostPlacesTheConnectionOnTheColumn()
        {
            UIApplication ui = BimHost.Load(Sample("columnbase.model"));
            Document doc = ui.ActiveUIDocument.Document;
            FamilyInstance column = doc.AllElements.OfType<FamilyInstance>().Single(e => e.Name == "C1");
            ((LocationPoint)column.Location).Point = new XYZ(10, 5, 0);
            ((LocationPoint)column.Location).Rotation = Math.PI / 6; // turned 30 degrees
            string message = "";

            Result result = BimHost.Execute(new REX.DSteelConnColumnB.DirectRevitAccess(), ui, ref message);

            Assert.Equal(Result.Succeeded, result);
            FamilyInstance connection = doc.AllElements.OfType<FamilyInstance>().Single(e => e != column);
            Assert.NotNull(connection.Symbol);
            Assert.Contains(doc.AllElements.OfType<Family>(), f => f == connection.Symbol.Family && f.Name != "HEA");
            // placed at the column's base (level 0), on its axis (the column moved to 10,5)
            XYZ at = ((LocationPoint)connection.Location).Point;
            Assert.Equal(10.0, at.X, 6);
            Assert.Equal(5.0, at.Y, 6);
            Assert.Equal(0.0, at.Z, 6);
            // turned with the column (its X along the column's), its family drawn in its own axes: the base plate 4 h long along X
            Assert.Equal(Math.Cos(Math.PI / 6), connection.FacingOrientation.X, 6);
            Assert.Equal(Math.Sin(Math.PI / 6), connection.FacingOrientation.Y, 6);
            double[] x = connection.Symbol.Family.FamilyDocument.AllElements.OfType<Extrusion>().Select(e => (CurveArrArray)typeof(Extrusion).GetProperty("Sketch", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic).GetValue(e))
                .First().get_Item(0).Cast<Curve>().Select(c => c.get_EndPoint(0).X).ToArray();
            Assert.Equal(4 * 0.951, x.Max() - x.Min(), 6);
            // run again on the column: its connection is edited and replaced, one stays
            Assert.Equal(Result.Succeeded, BimHost.Execute(new REX.DSteelConnColumnB.DirectRevitAccess(), ui, ref message));
            Assert.Single(doc.AllElements.OfType<FamilyInstance>(), e => e != column);
        }

        // 024, end plate, in the BIM host: on the selected steel column and beam (I sections) the
        // beam-to-column factory analyses the two members and, on OK (and Yes to extending the column),
        // generates the end-plate connection's family and places one instance of it. The beam frames
        // into the column's flange: the column turned 90 degrees (its h along X), the beam along X, its
        // axis 0.5 ft above the column's top.
        [Fact]
        public void EndPlateInTheBimHostPlacesTheConnectionOfBeamAndColumn()
        {
            UIApplication ui = BimHost.Load(Sample("endplate.model"));
            Document doc = ui.ActiveUIDocument.Document;
            FamilyInstance[] members = doc.AllElements.OfType<FamilyInstance>().ToArray();
            FamilyInstance column = members.Single(e => e.Name == "C1");
            ((LocationPoint)column.Location).Rotation = Math.PI / 2;
            column.get_Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).Set(-0.5);
            ((LocationCurve)members.Single(e => e.Name == "B1").Location).Curve = ui.Application.Create.NewLineBound(new XYZ(0, 0, 11.48), new XYZ(19.68, 0, 11.48));
            string message = "";

            Result result = BimHost.Execute(new REX.DSteelConnB2CEP.DirectRevitAccess(), ui, ref message);

            Assert.Equal(Result.Succeeded, result);
            FamilyInstance connection = doc.AllElements.OfType<FamilyInstance>().Single(e => !members.Contains(e));
            Assert.NotNull(connection.Symbol);
            Family family = connection.Symbol.Family;
            Assert.DoesNotContain(family.Name, new[] { "HEA", "IPE" });
            Assert.Contains(family, doc.AllElements.OfType<Family>());
            // on the flange's face, h/2 (0.951 ft) from the column's axis
            Assert.Equal(0.951 / 2, ((LocationPoint)connection.Location).Point.X, 6);
            // extended: the column's top at the beam's top, half the beam's depth (1.312 ft) above its level
            Assert.Equal(1.312 / 2, column.get_Parameter(BuiltInParameter.FAMILY_TOP_LEVEL_OFFSET_PARAM).AsDouble(), 6);
        }

        // 024, end plate, in the BIM host (endplate.model): a bilateral plate web stiffener chosen on the
        // stiffeners page is two plates, one on each face of the column's web, each thickened away from it.
        [Fact]
        public void BilateralWebPlateLiesOnBothFacesOfTheColumnWeb()
        {
            UIApplication ui = BimHost.Load(Sample("endplate.model"));
            Document doc = ui.ActiveUIDocument.Document;
            FamilyInstance[] members = doc.AllElements.OfType<FamilyInstance>().ToArray();
            string message = "";

            AutoOk.Answer = form =>
            {
                if (form.GetType().Name != "MainForm")
                    return;
                JointDialogUser.ShowPageWith(form, "addWebStiffTypeCombo"); // to the stiffeners page
                JointDialogUser.Find<System.Windows.Forms.ComboBox>(form, "addWebStiffTypeCombo").SelectedIndex = 4;
                JointDialogUser.Find<System.Windows.Forms.CheckBox>(form, "bilateralCheck").Checked = true;
            };
            AutoOk.Arm();
            Result result;
            try { result = BimHost.Execute(new REX.DSteelConnB2CEP.DirectRevitAccess(), ui, ref message); }
            finally { AutoOk.Answer = null; }

            Assert.Equal(Result.Succeeded, result);
            FamilyInstance connection = doc.AllElements.OfType<FamilyInstance>().Single(e => !members.Contains(e));
            System.Reflection.BindingFlags inner = System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic;
            // the web plates: square, 0.7 of the web's clear depth (0.951 - 2 x 0.046 ft) a side
            Plane[] plates = connection.Symbol.Family.FamilyDocument.AllElements.OfType<Extrusion>().Where(e =>
            {
                XYZ[] points = ((CurveArrArray)typeof(Extrusion).GetProperty("Sketch", inner).GetValue(e)).get_Item(0).Cast<Curve>().Select(c => c.get_EndPoint(0)).ToArray();
                Func<Func<XYZ, double>, double> size = axis => points.Max(axis) - points.Min(axis);
                return new[] { size(p => p.X), size(p => p.Y), size(p => p.Z) }.Count(d => Math.Abs(d - 0.7 * (0.951 - 2 * 0.046)) < 1e-6) == 2;
            }).Select(e => ((SketchPlane)typeof(GenericForm).GetProperty("SketchPlane", inner).GetValue(e)).Plane).ToArray();
            Assert.Equal(2, plates.Length);
            // each on a face of the web (0.028 ft thick), thickened away from the other face
            Assert.Equal(0.028, (plates[1].Origin - plates[0].Origin).DotProduct(plates[1].Normal), 6);
            Assert.Equal(0.028, (plates[0].Origin - plates[1].Origin).DotProduct(plates[0].Normal), 6);
        }

        // 003, column base, in the analysis program (its ExtensionModule, as the program starts it): on
        // the open fixed column-base joint (HEA300 on node 1, a 20 mm base plate, the program's anchor bolt
        // classes) the module reads the joint,
        // shows it, and on OK writes it back: the base plate and the column section as read, and the
        // stiffeners and foot plate of its data.
        [Fact]
        public void ColumnBaseInTheAnalysisProgramWritesTheFixedJointBack()
        {
            JointDialogUser.NewStructure("HEA300", "S235", new[] { 0.0, 0, 0 }, new[] { 0.0, 0, 4 });
            RobotHost.AddBar(1, 1, 2, "HEA300", "S235");
            RJointFixedColumnBaseClass open = RobotHost.AddJoint(new RJointFixedColumnBaseClass(), 1, IRJointConnectionType.JointT_Column_FixedColumnBase, 1, 1);
            open.Profile.BarNumber = 1;
            open.Profile.Section = "HEA300";
            open.Profile.Material = "S235";
            open.ColumnLength = 4;
            open.Base.Thick = 0.02;
            RobotNamesArray classes = open.BoltsClassVector(0);
            classes.Set(1, "4.6");
            classes.Set(2, "8.8");
            RobotNamesArray diameters = open.BoltsDimensionNamesVector(0);
            diameters.Set(1, "M16");
            diameters.Set(2, "M20");
            RobotValuesArray sizes = open.BoltsDimensionsVector(0);
            sizes.Set(1, 0.016);
            sizes.Set(2, 0.02);
            RobotHost.OpenJoint(1);
            Assert.NotEqual(IRJointFixedColumnBaseStiffType.FixedColumnBase_SimpleStiff, open.StiffType);

            string title = null;
            AutoOk.Answer = form => title = title ?? form.Text;
            AutoOk.Arm();
            bool result;
            try { result = new REX.DSteelConnColumnB.ExtensionModule().Run(); }
            finally { AutoOk.Answer = null; }

            Assert.True(result);
            Assert.EndsWith(" - EN 1993-1-8:2005", title); // the program's active joint code where the model sets none
            RJointFixedColumnBase joint = (RJointFixedColumnBase)JointDialogUser.Joint(1);
            Assert.Equal(0.02, joint.Base.Thick, 6);
            Assert.Equal("HEA300", joint.Profile.Section);
            Assert.Equal(IRJointFixedColumnBaseStiffType.FixedColumnBase_SimpleStiff, joint.StiffType);
            Assert.Equal(IRJointFootPlateType.FootPlate_TypeWeld, joint.FootPlate.Type);
        }

        // 003, column base, in the analysis program (columnbase-robot.model): the connection's data that
        // the module hands out for an export, a copy of the joint's, keeps the joint's foundation, 1.2 by
        // 0.9 by 0.8 m under a grout layer of 0.03 m.
        [Fact]
        public void ColumnBaseDataHandedOutKeepsTheJointsFoundation()
        {
            RobotApplicationClass.StopRunning();
            ModelFile model = Sample("columnbase-robot.model");
            ModelFile.Line line = model.Lines.Single(l => l.Kind == "joint");
            line.Values["Foundation.Length"] = "1.2";
            line.Values["Foundation.Width"] = "0.9";
            line.Values["Foundation.Height"] = "0.8";
            line.Values["Foundation.Tg"] = "0.03";
            AnalysisHost.Load(model);

            REX.DSteelConnColumnB.Data data = null;
            Assert.True(JointDialogUser.Run(() => new REX.DSteelConnColumnB.ExtensionModule().Run(), form =>
            {
                System.Windows.Forms.Control page = JointDialogUser.Find<System.Windows.Forms.Control>(form, "hcEditBox");
                while (!(page is REX.Common.REXExtensionControl))
                    page = page.Parent;
                REX.Common.REXExtension extension = ((REX.Common.REXExtensionControl)page).ThisExtension;
                data = (REX.DSteelConnColumnB.Data)((REX.API.Steel.ISteelConnection)extension.GetAPI()).GetConnectionData();
            }, new System.Collections.Generic.List<string>()));

            Assert.Equal(new[] { 1.2, 0.9, 0.8, 0.03 }, new[] { data.Foot.length, data.Foot.width, data.Foot.height, data.Foot.tg }.Select(v => Math.Round(v, 6)));
        }

        // 003, column base, in the analysis program (columnbase-robot.model) under joint code 515: the
        // joint's complex stiffeners (simple ones with the upper plate), changed to none on the column
        // page, are none in the joint, without the upper plate.
        [Fact]
        public void ColumnBaseComplexStiffenersChangedToNoneUnderCode515AreNone()
        {
            RobotApplicationClass.StopRunning();
            AnalysisHost.Load(Sample("columnbase-robot.model"));
            RobotHost.Application.Project.Preferences.SetActiveCodeNumber(IRobotCodeType.IRobotCodeConnectionSteelJoint, 515);
            RJointFixedColumnBase open = (RJointFixedColumnBase)JointDialogUser.Joint(1);
            open.StiffType = IRJointFixedColumnBaseStiffType.FixedColumnBase_ComplexStiff;
            open.UpperPlate.Exist = 1;

            Assert.True(JointDialogUser.Run(() => new REX.DSteelConnColumnB.ExtensionModule().Run(), form =>
            {
                JointDialogUser.Find<System.Windows.Forms.RadioButton>(form, "NoneRadioButton").Checked = true;
            }, new System.Collections.Generic.List<string>()));

            RJointFixedColumnBase joint = (RJointFixedColumnBase)JointDialogUser.Joint(1);
            Assert.Equal(IRJointFixedColumnBaseStiffType.FixedColumnBase_NoStiff, joint.StiffType);
            Assert.Equal(0, joint.UpperPlate.Exist);
        }

        // 024, end plate, in the analysis program (its ExtensionModule): on the open knee joint of stubs/Host/samples/
        // knee.model (column bar 1, beam bar 2 at node 2) the knee factory reads the joint, shows it,
        // and on OK writes it back with its bolt rows, bolted, with its end plate.
        [Fact]
        public void KneeInTheAnalysisProgramWritesTheKneeJointBack()
        {
            RobotApplicationClass.StopRunning();
            AnalysisHost.Load(Sample("knee.model"));
            RJointKnee open = (RJointKnee)JointDialogUser.Joint(1);
            Assert.Equal(0, open.Bolts.Rows);

            AutoOk.Arm();
            bool result = new REX.DSteelConnB2CEP.ExtensionModule().Run();

            Assert.True(result);
            RJointKnee joint = (RJointKnee)JointDialogUser.Joint(1);
            Assert.Equal(1, joint.Bolts.Rows);
            Assert.Equal(1, joint.IsBolted);
            Assert.Equal(1, joint.Plate.Exist);
        }

        // 024 in the analysis program (knee.model): a knee with 6 rows of 2 bolts, 100 mm apart, the first
        // 50 mm from the plate's top, on a plate 400 mm high: the rows that do not fit are cut (4 are left),
        // and the joint holds the bolts of those 4 rows.
        [Fact]
        public void KneeBoltRowsCutToThePlateKeepTheirBoltsPerRow()
        {
            RobotApplicationClass.StopRunning();
            ModelFile model = Sample("knee.model");
            ModelFile.Line knee = model.Lines.Single(l => l.Kind == "joint");
            knee.Values["Bolts.Rows"] = "6";
            knee.Values["Bolts.Cols"] = "2";
            knee.Values["Bolts.SpacingV"] = "0.1,0.1,0.1,0.1,0.1";
            knee.Values["Bolts.SpacingH"] = "0.1";
            knee.Values["Bolts.QuantityH"] = "2,2,2,2,2,2";
            knee.Values["Bolts.Height1"] = "0.05";
            knee.Values["Plate.Width"] = "0.2";
            AnalysisHost.Load(model);

            AutoOk.Arm();
            bool result = new REX.DSteelConnB2CEP.ExtensionModule().Run();

            Assert.True(result);
            RJointKnee joint = (RJointKnee)JointDialogUser.Joint(1);
            Assert.Equal(4, joint.Bolts.Rows);
            Assert.Equal(new[] { 2.0, 2, 2, 2 }, Enumerable.Range(1, joint.Bolts.QuantityH.Count).Select(i => joint.Bolts.QuantityH.Get(i)));
        }

        // 024 in the analysis program (knee.model) under joint code 514, whose stiffener page offers no web
        // plate: the knee's web plate stiffener does not stop its screen from filling and showing, and OK
        // keeps it.
        [Fact]
        public void KneeWebPlateUnderACodeThatOffersNoneIsShownAndKept()
        {
            RobotApplicationClass.StopRunning();
            AnalysisHost.Load(Sample("knee.model"));
            RobotHost.Application.Project.Preferences.SetActiveCodeNumber(IRobotCodeType.I_CT_STEEL_JOINT, 514);
            ((RJointKnee)JointDialogUser.Joint(1)).WebStiffType = 1; // a plate
            System.Collections.Generic.List<string> answered = new System.Collections.Generic.List<string>();

            bool result = JointDialogUser.Run(() => new REX.DSteelConnB2CEP.ExtensionModule().Run(), null, answered);

            Assert.True(result);
            Assert.Equal(new[] { "MainForm" }, answered);
            Assert.Equal(1, ((RJointKnee)JointDialogUser.Joint(1)).WebStiffType);
        }

        // 024 in the analysis program (knee.model): the knee's flange weld, 6 mm in the joint, shows as 6
        // on the weld page (lengths in mm), and 8 typed there is an 8 mm weld in the joint.
        [Fact]
        public void KneeWeldPageShowsAndWritesTheFlangeWeldInMillimetres()
        {
            RobotApplicationClass.StopRunning();
            AnalysisHost.Load(Sample("knee.model"));
            ((RJointKnee)JointDialogUser.Joint(1)).WeldFlange.Thick = 0.006;
            string shown = null;

            bool result = JointDialogUser.Run(() => new REX.DSteelConnB2CEP.ExtensionModule().Run(), form =>
            {
                JointDialogUser.ShowPageWith(form, "flangeEdit"); // to the welds page
                Autodesk.REX.Controls.REXEditBox flange = JointDialogUser.Find<Autodesk.REX.Controls.REXEditBox>(form, "flangeEdit");
                shown = flange.Text;
                flange.SetValue("8");
            }, new System.Collections.Generic.List<string>());

            Assert.True(result);
            Assert.Equal("6", shown);
            Assert.Equal(0.008, ((RJointKnee)JointDialogUser.Joint(1)).WeldFlange.Thick, 6);
        }

        // 024 in the analysis program (knee.model): the stiffener chamfers (10, 15 and 20 mm) and the
        // rounded rib chamfer set on the connection are saved with its data and loaded back as set.
        [Fact]
        public void KneeStiffenerChamfersSavedWithTheConnectionAreLoadedBack()
        {
            RobotApplicationClass.StopRunning();
            AnalysisHost.Load(Sample("knee.model"));
            REX.DSteelConnB2CEP.Data loaded = null;

            bool result = JointDialogUser.Run(() => new REX.DSteelConnB2CEP.ExtensionModule().Run(), form =>
            {
                REX.Common.REXExtension extension = ((REX.Common.IREXThisExtension)form).ThisExtension;
                REX.DSteelConnB2CEP.Data data = (REX.DSteelConnB2CEP.Data)extension.GetType().GetProperty("ThisData").GetValue(extension);
                data.StiffenerDetails.stiffChamf = 0.01;
                data.StiffenerDetails.ribColumnChamf = 0.015;
                data.StiffenerDetails.ribBeamChamf = 0.02;
                data.StiffenerDetails.isRibChamfStraight = false;
                MemoryStream stream = new MemoryStream();
                BinaryWriter writer = new BinaryWriter(stream);
                Assert.True(data.Save(ref writer, REX.Common.REXExtensionData.DataMode.ModeObject));
                stream.Position = 0;
                BinaryReader reader = new BinaryReader(stream);
                loaded = new REX.DSteelConnB2CEP.Data(extension);
                Assert.True(loaded.Load(ref reader, REX.Common.REXExtensionData.DataMode.ModeObject));
            }, new System.Collections.Generic.List<string>());

            Assert.True(result);
            Assert.Equal(0.01, loaded.StiffenerDetails.stiffChamf, 6);
            Assert.Equal(0.015, loaded.StiffenerDetails.ribColumnChamf, 6);
            Assert.Equal(0.02, loaded.StiffenerDetails.ribBeamChamf, 6);
            Assert.False(loaded.StiffenerDetails.isRibChamfStraight);
        }

        // 024, end plate, in the detailing host: the create command of stubs/Host/samples/
        // endplate-drawing.model picks the column HEA300 (face at x 145 mm) and the beam IPE300 (at
        // z 3500), its screen is answered OK, and the bolted connection is built in the drawing: an end
        // plate as thick as the column flange and as wide as the beam flange against the column's face,
        // the beam cut back by it, two welds of the beam to the plate and a bolt group through it.
        [Fact]
        public void EndPlateInTheDetailingHostBuildsTheConnectionInTheDrawing()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("endplate-drawing.model"));
            Func<string, Autodesk.SOLRADEX.StandIn.DrawingEntity> named = name => h.Database.Entities.Single(e => Equals(e.Values.ContainsKey("Name") ? e.Values["Name"] : null, name));
            int beam = named("B1").Id;

            bool result = DetailingStart.Start(typeof(REX.DSteelConnB2CEP.Application), DetailingStart.Context(h, "SOLRADEXCreate", true));

            Assert.True(result);
            var plate = h.Database.Entities.Single(e => e.Data.Count("RBCS_PLT_A_SHAPE") > 0);
            var shape = plate.Data.Attribute("RBCS_PLT_A_SHAPE");
            Assert.Equal(14.0, shape.Get<double>("RBCS_PLT_P_THICKN"), 6);
            Assert.Equal(150.0, shape.Get<double>("RBCS_PLT_P_WIDTH"), 6);
            Assert.InRange(shape.Get<double>("RBCS_PLT_P_LENGTH"), 300.0, 600.0); // the beam's depth and the plate's overhangs
            var at = plate.Data.Attribute("RBCS_PLT_A_DEFINE").Get<Autodesk.SOLRADEX.Common.RbctDotPoint3d>("RBCS_PLT_P_ORIGIN");
            Assert.Equal(145.0 + 14, at.x, 6);
            Assert.Equal(0.0, at.y, 6);
            Assert.Equal(3500.0, at.z, 6);
            Assert.Equal("RBCS_FITLINE_OBJ", named("B1").Data.Attribute("RBCS_PART_A_MACH").Get<string>("RBCS_MACH_P_APPEND"));
            Assert.Equal(2, h.Database.Entities.Count(e => e.Data.Count("RBCS_WELD_A_DEFINE") > 0
                && e.Data.Attribute("RBCS_WELD_A_DEFINE").Get<int>("RBCS_WELD_P_MASTER") == beam
                && e.Data.Attribute("RBCS_WELD_A_DEFINE").Get<int>("RBCS_WELD_P_SLAVE") == plate.Id));
            // the bolt group: rows and columns of bolts, set out on the plate's face
            var bolts = h.Database.Entities.Single(e => e.Data.Count("RBCS_DRILL_A_DRMAP") > 0 && e.Data.Attribute("RBCS_DRILL_A_DRMAP").Get<int>("RBCS_DRILL_P_ROW") > 0);
            Assert.Equal(145.0 + 14, bolts.Data.Attribute("RBCS_BOLT_A_DEFINE").Get<Autodesk.SOLRADEX.Common.RbctDotPoint3d>("RBCS_BOLT_P_ORIGIN").x, 6);
            Assert.Equal(-100.0, bolts.Data.Attribute("RBCS_DRILL_A_DRMAP").Get<double>("RBCS_DRILL_MP_DISTCOLS"), 6); // its two columns 100 mm apart, clear of the web
            // of the host's default bolt (the drawing's registry line): its diameter and grade
            Assert.Equal(20.0, bolts.Data.Attribute("RBCS_BOLT_A_GENERAL").Get<double>("RBCS_BOLT_P_DIAMETER"), 6);
            Assert.Equal("8.8", bolts.Data.Attribute("RBCS_BOLT_A_GENERAL").Get<string>("RBCS_BOLT_P_GRADE"));

            // the scratch bolt of the module's bolt values left the drawing: one bolt object, the group
            Assert.Single(h.Database.Entities, e => e.ObjectName == "RbCSMdlBolt");
        }

        // (e2) 024's modify in the detailing host as a user runs it: the create command, then the modify
        // command on what it made (endplate-drawing.model: on modify's screen the user chooses welded)
        // rebuilds the same connection: no plate, no bolts, the beam cut at the column's face and welded
        // to the column. The beam rises 7 in 24 from the column's face: the modify reads back the axes
        // that the create wrote.
        [Fact]
        public void EndPlateModifiedAfterItsCreationIsRebuiltWelded()
        {
            ModelFile model = Sample("endplate-drawing.model");
            ModelFile.Line b1 = model.Lines.Single(l => l.Kind == "rbcs_prf_obj" && l.Name == "B1");
            b1.Values["RBCS_PRF_A_DEFINE.RBCS_PRF_P_EPOINT"] = "2885.8,0,4299.4";
            b1.Values["RBCS_PRF_A_DEFINE_FREE.RBCS_PRF_P_POINT"] = "145,0,3500;2885.8,0,4299.4";
            b1.Values["RBCS_PRF_A_DEFINE_FREE.RBCS_PRF_P_NORMAL"] = "-0.28,0,0.96;-0.28,0,0.96";
            b1.Values["RBCS_REP_A_DEFINE.RBCS_REP_DEFINE_P_OCS"] = "0.96,0,-0.28,145,0,1,0,0,0.28,0,0.96,3500,0,0,0,1";
            b1.Values["RBCS_PART_A_GENERAL.RBCS_P_HPLANES"] = "-0.28,0,0.96,-3469.4,-0.28,0,0.96,-3458.7,0.28,0,-0.96,3180.1,0.28,0,-0.96,3169.4";
            b1.Values["RBCS_PART_A_GENERAL.RBCS_P_EPLANES"] = "-0.96,0,-0.28,1119.2,0.96,0,0.28,-3974.2,-0.96,0,-0.28,1119.2,0.96,0,0.28,-3974.2";

            DetailingStart.Run(model, typeof(REX.DSteelConnB2CEP.Application), new[] { "detailing", "", "", "SOLRADEXCreate,SOLRADEXModify" });

            Autodesk.SOLRADEX.StandIn.DetailingHost h = Autodesk.SOLRADEX.StandIn.DetailingHost.Current;
            Func<string, Autodesk.SOLRADEX.StandIn.DrawingEntity> named = name => h.Database.Entities.Single(e => Equals(e.Values.ContainsKey("Name") ? e.Values["Name"] : null, name));
            Assert.Single(h.Database.Entities, e => e.ObjectName == "RbCSMdlConnection");
            Assert.DoesNotContain(h.Database.Entities, e => e.ObjectName == "RbCSMdlPlate" || e.ObjectName == "RbCSMdlBolt");
            // cut at the column's face (x 145, the beam's start): in the beam's axes 0.28 x -3500 along it
            Assert.Equal(-980.0, named("B1").Data.Attribute("RBCS_FITLINE_A_DEFINE").Get<Autodesk.SOLRADEX.Common.RbctDotPoint3d>("RBCS_FITLINE_P_ORIGIN").x, 6);
            Assert.Equal(2, h.Database.Entities.Count(e => e.Data.Count("RBCS_WELD_A_DEFINE") > 0
                && new Autodesk.SOLRADEX.Steel.IRbCSDotAttribute(e.Data.Attribute("RBCS_WELD_A_DEFINE")).GetObjectIdValue("RBCS_WELD_P_SLAVE") == named("C1").Id));
        }

        // (e3) 024's copy of a joint (SOLRADEXMcopy): the end plate made between the column C1 and the beam
        // B1 rising from it (TwoColumnsAndTheirRafters) is copied onto the column C2 and the beam B2 drawn
        // down to it: the copy joins C2 and B2, the beam cut at C2's face.
        [Fact]
        public void EndPlateCopiedOntoABeamDrawnDownToItsColumnJoinsThem()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(TwoColumnsAndTheirRafters());
            Func<string, Autodesk.SOLRADEX.StandIn.DrawingEntity> named = name => h.Database.Entities.Single(e => Equals(e.Values.ContainsKey("Name") ? e.Values["Name"] : null, name));
            DetailingStart.Start(typeof(REX.DSteelConnB2CEP.Application), DetailingStart.Context(h, "SOLRADEXCreate", true));
            h.Database.CopyHolder.OldConnection = h.Database.Entities.Single(e => e.ObjectName == "RbCSMdlConnection").Id;
            h.Database.Input.Enqueue(new[] { named("C2").Id, named("B2").Id }); // the user's selection of the members to copy onto

            DetailingStart.Start(typeof(REX.DSteelConnB2CEP.Application), DetailingStart.Context(h, "SOLRADEXMcopy", true));

            Assert.Equal(2, h.Database.Entities.Count(e => e.ObjectName == "RbCSMdlConnection"));
            Assert.Equal("RBCS_FITLINE_OBJ", named("B2").Data.Attribute("RBCS_PART_A_MACH").Get<string>("RBCS_MACH_P_APPEND"));
        }

        // 011, copying a connection through the library's accessor (ConMCopy): the end plate made by 024
        // between C1 and B1 (TwoColumnsAndTheirRafters) is copied onto the column C2 and the beam B2 drawn
        // down to it: the connection (TwoBoltSets) is made on them.
        [Fact]
        public void ConnectionCopiedOntoABeamDrawnDownToItsColumnIsMadeOnThem()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(TwoColumnsAndTheirRafters());
            DetailingStart.Start(typeof(REX.DSteelConnB2CEP.Application), DetailingStart.Context(h, "SOLRADEXCreate", true));
            GardeTro.Init(h.DotAutoCAD, h.DotRcad);
            h.Database.CopyHolder.OldConnection = h.Database.Entities.Single(e => e.ObjectName == "RbCSMdlConnection").Id;
            h.Database.Input.Enqueue(new[] { Named(h, "C2"), Named(h, "B2") });

            new RbcsAccessor(new TwoBoltSets()).ConMCopy();

            Assert.Equal(2, h.Database.Entities.Count(e => e.ObjectName == "RbCSMdlConnection"));
        }

        // endplate-drawing.model with the beam B1 rising 1 in 4 from the column C1, a column C2 8 m along x,
        // turned to face C1, and a beam B2 coming down 1 in 4 onto C2, drawn from its upper end, so that its
        // axis is antiparallel to B1's as the columns see them.
        private static ModelFile TwoColumnsAndTheirRafters()
        {
            ModelFile model = Sample("endplate-drawing.model");
            ModelFile.Line c1 = model.Lines.Single(l => l.Kind == "rbcs_prf_obj" && l.Name == "C1");
            ModelFile.Line b1 = model.Lines.Single(l => l.Kind == "rbcs_prf_obj" && l.Name == "B1");
            b1.Values["RBCS_PRF_A_DEFINE.RBCS_PRF_P_EPOINT"] = "2914.8,0,4192.4";
            b1.Values["RBCS_PRF_A_DEFINE_FREE.RBCS_PRF_P_POINT"] = "145,0,3500;2914.8,0,4192.4";
            b1.Values["RBCS_PRF_A_DEFINE_FREE.RBCS_PRF_P_NORMAL"] = "-0.242536,0,0.970143;-0.242536,0,0.970143";
            b1.Values["RBCS_REP_A_DEFINE.RBCS_REP_DEFINE_P_OCS"] = "0.970143,0,-0.242536,145,0,1,0,0,0.242536,0,0.970143,3500,0,0,0,1";
            b1.Values["RBCS_PART_A_GENERAL.RBCS_P_HPLANES"] = "-0.242536,0,0.970143,-3510.3,-0.242536,0,0.970143,-3499.6,0.242536,0,-0.970143,3221,0.242536,0,-0.970143,3210.3";
            b1.Values["RBCS_PART_A_GENERAL.RBCS_P_EPLANES"] = "-0.970143,0,-0.242536,989.5,0.970143,0,0.242536,-3844.5,-0.970143,0,-0.242536,989.5,0.970143,0,0.242536,-3844.5";
            ModelFile.Line c2 = new ModelFile.Line { Kind = c1.Kind, Name = "C2", Values = new System.Collections.Generic.Dictionary<string, string>(c1.Values, StringComparer.OrdinalIgnoreCase) };
            c2.Values["RBCS_PRF_A_DEFINE.RBCS_PRF_P_SPOINT"] = "8000,0,0";
            c2.Values["RBCS_PRF_A_DEFINE.RBCS_PRF_P_EPOINT"] = "8000,0,4000";
            c2.Values["RBCS_PRF_A_DEFINE_FREE.RBCS_PRF_P_POINT"] = "8000,0,0;8000,0,4000";
            c2.Values["RBCS_PRF_A_DEFINE_FREE.RBCS_PRF_P_NORMAL"] = "-1,0,0;-1,0,0";
            c2.Values["RBCS_REP_A_DEFINE.RBCS_REP_DEFINE_P_OCS"] = "0,0,-1,8000,0,1,0,0,1,0,0,0,0,0,0,1";
            c2.Values["RBCS_PART_A_GENERAL.RBCS_P_HPLANES"] = "-1,0,0,7855,-1,0,0,7869,1,0,0,-8131,1,0,0,-8145";
            c2.Values["RBCS_PART_A_GENERAL.RBCS_P_VPLANES"] = "0,1,0,-150,0,1,0,-4.25,0,-1,0,-4.25,0,-1,0,-150";
            ModelFile.Line b2 = new ModelFile.Line { Kind = b1.Kind, Name = "B2", Values = new System.Collections.Generic.Dictionary<string, string>(b1.Values, StringComparer.OrdinalIgnoreCase) };
            b2.Values["RBCS_PRF_A_DEFINE.RBCS_PRF_P_SPOINT"] = "5085.2,0,4192.4";
            b2.Values["RBCS_PRF_A_DEFINE.RBCS_PRF_P_EPOINT"] = "7855,0,3500";
            b2.Values["RBCS_PRF_A_DEFINE_FREE.RBCS_PRF_P_POINT"] = "5085.2,0,4192.4;7855,0,3500";
            b2.Values["RBCS_PRF_A_DEFINE_FREE.RBCS_PRF_P_NORMAL"] = "0.242536,0,0.970143;0.242536,0,0.970143";
            b2.Values["RBCS_REP_A_DEFINE.RBCS_REP_DEFINE_P_OCS"] = "0.970143,0,0.242536,5085.2,0,1,0,0,-0.242536,0,0.970143,4192.4,0,0,0,1";
            b2.Values["RBCS_PART_A_GENERAL.RBCS_P_HPLANES"] = "0.242536,0,0.970143,-5450.6,0.242536,0,0.970143,-5439.9,-0.242536,0,-0.970143,5161.3,-0.242536,0,-0.970143,5150.6";
            b2.Values["RBCS_PART_A_GENERAL.RBCS_P_EPLANES"] = "-0.970143,0,0.242536,3916.6,0.970143,0,-0.242536,-6771.6,-0.970143,0,0.242536,3916.6,0.970143,0,-0.242536,-6771.6";
            model.Lines.Insert(model.Lines.IndexOf(b1) + 1, b2);
            model.Lines.Insert(model.Lines.IndexOf(b1) + 1, c2);
            return model;
        }

        // 002 as a library, its short example (Host steel-export, stubs/Host/samples/steel-export.model):
        // the BIM model (column C1, beam B1) is sent to the analysis program, a knee joint with 3 rows of
        // 2 bolts is defined on the bars they became, and the manager, with 016's converter and mapper,
        // loads the end-plate module from the engine's Modules folder (as the build lays it out), reads the
        // joint through the module's API, maps the bars back onto the members, and creates the connection
        // on them with the joint's data.
        [Fact]
        public void SteelConnectionManagerExportsTheKneeJointIntoTheBimHost()
        {
            ModelFile model = Sample("steel-export.model");
            ModelFile bim = new ModelFile();
            bim.Lines.AddRange(model.Lines.Where(l => !l.Kind.StartsWith("robot.")));
            UIApplication ui = BimHost.Load(bim);
            Document doc = ui.ActiveUIDocument.Document;
            // the beam along Y, into the flange of the column (its h along Y)
            ((LocationCurve)doc.AllElements.OfType<FamilyInstance>().Single(e => e.Name == "B1").Location).Curve = ui.Application.Create.NewLineBound(new XYZ(0, 0, 11.48), new XYZ(0, 19.68, 11.48));
            Element[] before = doc.AllElements.ToArray();
            REX.Common.Steel.Connections.EConnectionExportResult result;

            object made = SteelExportHost.Export(ui, model, typeof(REX.Common.Steel.Connections.REXSteelConnectionManager), 1, out result);

            Assert.Equal(REX.Common.Steel.Connections.EConnectionExportResult.Ok, result);
            FamilyInstance connection = doc.AllElements.OfType<FamilyInstance>().Single(e => !before.Contains(e));
            Assert.Same(connection, made);
            // at the column's face (h 0.951 ft) at the beam's level
            XYZ at = ((LocationPoint)connection.Location).Point;
            Assert.Equal(0.951 / 2, at.Y, 6);
            Assert.Equal(11.48, at.Z, 6);
            // the knee is bolted: its family has solids (a welded knee's none)
            Assert.NotEmpty(connection.Symbol.Family.FamilyDocument.AllElements.OfType<Extrusion>());
        }

        // 002's family factory asked to save the family it generates (saveFile, over the copy of the
        // connection template, a plain family of structural connections): the family is loaded into the
        // project with its type, and the file is saved.
        [Fact]
        public void ConnectionFamilyGeneratedWithSaveIsLoadedAndSaved()
        {
            UIApplication ui = BimHost.Load(Sample("columnbase.model"));
            string folder = Path.Combine(Path.GetTempPath(), "rt4-family-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            string path = Path.Combine(folder, "connection.rfa");
            File.WriteAllText(path, "category OST_StructConnections\n");
            REX.Common.Geometry.REXExtrusion plate = new REX.Common.Geometry.REXExtrusion(0.1);
            plate.StartContour(new REX.Common.Geometry.REXxyz(0, 0, 0), new REX.Common.Geometry.REXxyz(0, 0, 1));
            plate.LineToX(1);
            plate.LineToY(1);
            plate.LineToX(-1);
            plate.LineToY(-1);
            REX.Common.Revit.Steel.Connections.REXFamilyFactory factory = new REX.Common.Revit.Steel.Connections.REXFamilyFactory(new ExternalCommandData(ui));

            FamilySymbol symbol = factory.GenerateConnectionFamily(new System.Collections.Generic.List<REX.Common.Geometry.REXSolid> { plate }, path, "Plate", "Connection", true);

            Assert.NotNull(symbol);
            Assert.Equal("Plate", symbol.Name);
            Assert.Equal("Connection", symbol.Family.Name);
            Assert.Contains(symbol.Family, ui.ActiveUIDocument.Document.AllElements.OfType<Family>());
            Assert.Equal("connection", File.ReadAllText(path)); // saved: the stand-in's file holds the title
            Directory.Delete(folder, true);
        }

        // The sections of a connection's data copied for an export, or of a symmetric joint's left beam
        // copied from its right one (REX.Common.Robot's SectionParams.Copy): the copy has dimensions of
        // its own, so a later change to either section's leaves the other's as they were.
        [Fact]
        public void SectionCopiedFromAnotherKeepsDimensionsOfItsOwn()
        {
            REX.Common.Robot.Tools.SectionParams right = new REX.Common.Robot.Tools.SectionParams();
            right.Dimens.h = 0.3;
            right.Dimens.b = 0.15;
            REX.Common.Robot.Tools.SectionParams left = new REX.Common.Robot.Tools.SectionParams();

            left.Copy(right);
            left.Dimens.h = 0.4;

            Assert.Equal(new[] { 0.4, 0.15 }, new[] { left.Dimens.h, left.Dimens.b });
            Assert.Equal(0.3, right.Dimens.h);
        }

        // 011, templates, its short example (Host templates, stubs/Host/samples/templates.model): the
        // connection's parameter set created through the library's accessor, saved as a template under a
        // name typed in its save window (in the host's data folder), changed, and the template chosen again:
        // the saved values are back.
        [Fact]
        public void ConnectionParametersSavedAsATemplateAreLoadedBack()
        {
            string folder = Path.Combine(Path.GetTempPath(), "rt4-templates-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);

            RbcsStructure connection = TemplatesHost.SaveAndChoose(Sample("templates.model"), typeof(RbcsAccessor), "T20", folder);

            Assert.True(File.Exists(Path.Combine(folder, "UsrEndPlate.xml")));
            Assert.Equal(20.0, connection.Parameters[0].NumericValue, 6);
            Assert.Equal(4.0, connection.Parameters[1].NumericValue, 6);
            Assert.Equal("True", connection.Parameters[2].TextValue);
            Directory.Delete(folder, true);
        }

        // 011's geometry: the plane through three points 2 apart (their cross product 4 long) passes through
        // them: a point projected onto it, the plane z = 5, lands at z = 5.
        [Fact]
        public void PointProjectedOntoAPlaneThroughThreePointsLandsOnIt()
        {
            SOLRADEX.GardeTro.RBCSGeometry.Plane plane = new SOLRADEX.GardeTro.RBCSGeometry.Plane(
                new SOLRADEX.GardeTro.RBCSGeometry.Point3d(0, 0, 5), new SOLRADEX.GardeTro.RBCSGeometry.Point3d(2, 0, 5), new SOLRADEX.GardeTro.RBCSGeometry.Point3d(0, 2, 5));

            SOLRADEX.GardeTro.RBCSGeometry.Point3d p = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(1, 1, 0).Project(plane);

            Assert.Equal(5.0, p.Z, 6);
        }

        // 011, a rib of the steel detailing library across the beam of endplate-drawing.model (IPE300), its
        // thickness, material and both sides set before it is built: its two plates are 10 mm of S235.
        [Fact]
        public void RibBuiltAfterItsValuesAreSetHasTheirPlates()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("endplate-drawing.model"));
            GardeTro.Init(h.DotAutoCAD, h.DotRcad);
            int beam = Named(h, "B1");
            BeltelinRib rib = new BeltelinRib(new SOLRADEX.GardeTro.RBCSGeometry.Plane(1, 0, 0, -1000),
                GardeTro.SOLRADEXProcessor.GetProfile(beam), GardeTro.SOLRADEXProcessor);
            rib.Thickness = 10;
            rib.Material = "S235";
            rib.LeftRib = true;

            rib.CalculateRibCorners();

            var plates = h.Database.Entities.Where(e => e.Data.Count("RBCS_PLT_A_SHAPE") > 0).ToList();
            Assert.Equal(2, plates.Count);
            Assert.All(plates, plate => Assert.Equal(10.0, plate.Data.Attribute("RBCS_PLT_A_SHAPE").Get<double>("RBCS_PLT_P_THICKN"), 6));
            Assert.All(plates, plate => Assert.Equal("S235", plate.Data.Attribute("RBCS_A_MAT").Get<string>("RBCS_P_MAT_NAME")));
        }

        // 011, a grate of the steel detailing library written into the detailing host's drawing
        // (stubs/Host/samples/endplate-drawing.model) and read back: its thickness, insert side, sub-part
        // flag and Dy, Dr come back as they were written.
        [Fact]
        public void GrateWrittenToTheDrawingIsReadBackWithItsValues()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("endplate-drawing.model"));
            GardeTro.Init(h.DotAutoCAD, h.DotRcad);
            SOLRADEX.GardeTro.RBCSParts.RbcsGrate grate = GardeTro.SOLRADEXProcessor.GetGrate();
            grate.Thick = 30;
            grate.InsertSurf = 1;
            grate.isSubPart = 3;
            grate.Dy = 5;
            grate.Dr = 7;
            grate.Update(true);

            SOLRADEX.GardeTro.RBCSParts.RbcsGrate read = GardeTro.SOLRADEXProcessor.GetGrate(grate.IDPart);
            read.Matrix = new SOLRADEX.GardeTro.RBCSGeometry.Matrix(); // a part made by its id has none
            read.Update(false);

            Assert.Equal(30.0, read.Thick, 6);
            Assert.Equal(1, read.InsertSurf);
            Assert.Equal(3, read.isSubPart);
            Assert.Equal(5.0, read.Dy, 6);
            Assert.Equal(7.0, read.Dr, 6);
        }

        // 011, a bolt of the steel detailing library with a 30 mm thread and a 2.5 mm pitch, placed, written
        // into the detailing host's drawing: its data holds both, each under its own name, and the bolt
        // read back has its pitch.
        [Fact]
        public void BoltWrittenToTheDrawingKeepsItsPitchApartFromItsThreadLength()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("endplate-drawing.model"));
            GardeTro.Init(h.DotAutoCAD, h.DotRcad);
            SOLRADEX.GardeTro.RBCSParts.RbcsBolt bolt = GardeTro.SOLRADEXProcessor.GetBolt();
            bolt.Origin = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(0, 0, 3400);
            bolt.Normal = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(1, 0, 0);
            bolt.Direction = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(0, 0, 1);
            bolt.ThreadLength = 30;
            bolt.Pitch = 2.5;

            bolt.Update(true);

            Autodesk.SOLRADEX.StandIn.DataBag data = h.Database.Get(bolt.IDConnector).Data;
            Assert.Equal(30.0, data.Attribute("RBCS_BOLT_A_GENERAL").Get<double>("RBCS_BOLT_P_THREADLEN"), 6);
            Assert.Equal(2.5, data.Attribute("RBCS_BOLT_A_GENERAL").Get<double>("RBCS_BOLT_P_PITCH"), 6);
            SOLRADEX.GardeTro.RBCSParts.RbcsBolt read = GardeTro.SOLRADEXProcessor.GetBolt(bolt.IDConnector);
            read.Update(false);
            Assert.Equal(2.5, read.Pitch, 6);
        }

        // 011, a plate of the steel detailing library cut by a polyline (a 10 mm chord with an arc, bulge
        // 0.5) whose side faces away from its course: the polyline is written reversed, end to start, and
        // its arc, walked the other way, keeps bowing to the same side (bulge -0.5).
        [Fact]
        public void PlateCutByAReversedPolylineKeepsItsArcOnTheSameSide()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("endplate-drawing.model"));
            GardeTro.Init(h.DotAutoCAD, h.DotRcad);
            SOLRADEX.GardeTro.RBCSParts.RbcsPlate plate = GardeTro.SOLRADEXProcessor.GetPlate();
            plate.Thick = 10;
            SOLRADEX.GardeTro.RBCSMachinings.RbcsFitPLineMachining cut = new SOLRADEX.GardeTro.RBCSMachinings.RbcsFitPLineMachining
            {
                Origin = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(0, 0, 0),
                Normal = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(0, 0, 1),
                Direction = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(1, 0, 0),
                CourseVector = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(0, -1, 0),
            };
            cut.StartPoint.Add(new SOLRADEX.GardeTro.RBCSGeometry.Point3d(0, 0, 0));
            cut.StartPoint.Add(new SOLRADEX.GardeTro.RBCSGeometry.Point3d(10, 0, 0));
            cut.Bulge.Add(0.5);
            cut.Bulge.Add(0);
            plate.Machinings.Add(cut);

            plate.Update(true);

            Autodesk.SOLRADEX.StandIn.DataBag data = h.Database.Get(plate.IDPart).Data;
            Assert.Equal(10.0, data.Attribute("RBCS_FITPLINE_MA_DEFINE", 0).Get<Autodesk.SOLRADEX.Common.RbctDotPoint2d>("RBCS_FITPLINE_P_SPOINT", 0).x, 6);
            Assert.Equal(-0.5, data.Attribute("RBCS_FITPLINE_MA_DEFINE", 0).Get<double>("RBCS_FITPLINE_P_BULGE", 0), 6);
        }

        // 011, a compound profile (a connection of type ProComp) of the column and the beam of
        // endplate-drawing.model, or a double profile (ProSpeCBeam) of them as its segments, read, its
        // column given a fitting cut at (0, 0, 3500), and updated: the cut is written into the column's data.
        [Theory]
        [InlineData("ProComp")]
        [InlineData("ProSpeCBeam")]
        public void CutGivenToAMemberOrSegmentOfACompoundOrDoubleProfileIsWrittenIntoIt(string type)
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("endplate-drawing.model"));
            SOLRADEX.GardeTro.RBCSParts.RbcsProfile profile = ProfileOfColumnAndBeam(h, type);
            ((SOLRADEX.GardeTro.RBCSParts.RbcsProfile)profile.Get(0)).Machinings.Add(new SOLRADEX.GardeTro.RBCSMachinings.RbcsFitLineMachining
            {
                Origin = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(0, 0, 3500),
                Normal = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(0, 0, 1),
            });

            profile.Update(true);

            Assert.Equal(3500.0, h.Database.Get(Named(h, "C1")).Data.Attribute("RBCS_FITLINE_A_DEFINE").Get<Autodesk.SOLRADEX.Common.RbctDotPoint3d>("RBCS_FITLINE_P_ORIGIN").z, 6);
        }

        // The compound profile of the column and the beam, read: it has its frame, its one straight
        // segment's two path points, and the web (8.5 mm) and flange (14 mm) of its first member, the
        // column (HEA300).
        [Fact]
        public void CompoundProfileReadHasItsFrameAndTheSectionOfItsFirstMember()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("endplate-drawing.model"));

            SOLRADEX.GardeTro.RBCSParts.RbcsProfile profile = ProfileOfColumnAndBeam(h, "ProComp");

            Assert.NotNull(profile.Matrix);
            Assert.Equal(2, profile.PathPoints.Count);
            Assert.Equal(8.5, profile.WebThickness, 6);
            Assert.Equal(14.0, profile.FlangeThickness, 6);
        }

        // The double profile, its column given a fitting cut and then a 22 mm hole: both are
        // appended to the column, the hole after the cut.
        [Fact]
        public void CutAndHoleGivenToASegmentOfADoubleProfileAreBothWrittenIntoThatSegment()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("endplate-drawing.model"));
            SOLRADEX.GardeTro.RBCSParts.RbcsProfile profile = ProfileOfColumnAndBeam(h, "ProSpeCBeam");
            ((SOLRADEX.GardeTro.RBCSParts.RbcsProfile)profile.Get(0)).Machinings.Add(new SOLRADEX.GardeTro.RBCSMachinings.RbcsFitLineMachining
            {
                Origin = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(0, 0, 3500),
                Normal = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(0, 0, 1),
            });
            ((SOLRADEX.GardeTro.RBCSParts.RbcsProfile)profile.Get(0)).Machinings.Add(new SOLRADEX.GardeTro.RBCSMachinings.RbcsDrillMachining
            {
                Diam = 22,
                Origin = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(0, 0, 3400),
                Normal = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(1, 0, 0),
                Direction = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(0, 0, 1),
            });

            profile.Update(true);

            Autodesk.SOLRADEX.StandIn.DataBag data = h.Database.Get(Named(h, "C1")).Data;
            Assert.Equal(3500.0, data.Attribute("RBCS_FITLINE_A_DEFINE").Get<Autodesk.SOLRADEX.Common.RbctDotPoint3d>("RBCS_FITLINE_P_ORIGIN").z, 6);
            Assert.Equal(22.0, data.Attribute("RBCS_DRILL_A_GEN").Get<double>("RBCS_DRILL_P_DIAM"), 6);
            Assert.Equal("RBCS_DRILL_OBJ", data.Attribute("RBCS_PART_A_MACH").Get<string>("RBCS_MACH_P_APPEND"));
        }

        // A connection of the steel detailing library of the given type (ProComp: a compound profile of type
        // index 1; ProSpeCBeam: a double profile) whose parts are the column and the beam of the drawing, read
        // as a profile of the library.
        private static SOLRADEX.GardeTro.RBCSParts.RbcsProfile ProfileOfColumnAndBeam(Autodesk.SOLRADEX.StandIn.DetailingHost h, string type)
        {
            GardeTro.Init(h.DotAutoCAD, h.DotRcad);
            Autodesk.SOLRADEX.StandIn.DrawingEntity connection = h.Database.Add("RBCS_CONNECTION_OBJ", "RbCSMdlConnection");
            connection.Data.Attribute("RBCS_CONNECTION_A_GENERAL").Set("RBCS_CONNECTION_P_TYPE", "Rbcs" + type);
            connection.Data.Attribute(1).Set(1, "1"); // the compound profile's type index
            connection.Data.Attribute(1).Set(0x0b, "0"); // its rotation
            connection.Data.Attribute("RBCS_PART_A_ROTATE").Set("RBCS_PART_P_ROTFT", "0"); // the double profile's
            connection.Data.Attribute("RBCS_CONNECTION_A_PARTS").Set("RBCS_CONNECTION_P_CREATED", Named(h, "C1"), 0);
            connection.Data.Attribute("RBCS_CONNECTION_A_PARTS").Set("RBCS_CONNECTION_P_CREATED", Named(h, "B1"), 1);
            SOLRADEX.GardeTro.RBCSParts.RbcsProfile profile = GardeTro.SOLRADEXProcessor.GetProfile(connection.Id);
            profile.Update(false);
            return profile;
        }

        private static int Named(Autodesk.SOLRADEX.StandIn.DetailingHost h, string name)
        {
            return h.Database.Entities.Single(e => Equals(e.Values.ContainsKey("Name") ? e.Values["Name"] : null, name)).Id;
        }

        // 011's geometry: a vector projected onto a plane is its part in the plane, (2, 0, 1) onto z = 0
        // is (2, 0, 0).
        [Fact]
        public void VectorProjectedOntoAPlaneIsItsPartInThePlane()
        {
            SOLRADEX.GardeTro.RBCSGeometry.Vector3d v = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(2, 0, 1)
                .Project(new SOLRADEX.GardeTro.RBCSGeometry.Plane(0, 0, 1, 0));

            Assert.Equal(2.0, v.X, 6);
            Assert.Equal(0.0, v.Y, 6);
            Assert.Equal(0.0, v.Z, 6);
        }

        // 011's geometry: a beam along x from the origin and a post standing on its side at (500, 300, 0), along
        // z, square to the plane of the beam's axis and the post's foot: their angle in that plane is 0, as
        // where the post stands on the beam's axis.
        [Fact]
        public void AngleOfAPostSquareToThePlaneOfABeamAndItsFootIsZero()
        {
            SOLRADEX.GardeTro.RBCSParts.RbcsProfile beam = new SOLRADEX.GardeTro.RBCSParts.RbcsProfile
            {
                Matrix = new SOLRADEX.GardeTro.RBCSGeometry.Matrix(new SOLRADEX.GardeTro.RBCSGeometry.Point3d(0, 0, 0), new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(1, 0, 0),
                    new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(0, 1, 0), new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(0, 0, 1)),
                SPathPoint = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(0, 0, 0),
                EPathPoint = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(1000, 0, 0),
            };
            SOLRADEX.GardeTro.RBCSParts.RbcsProfile post = new SOLRADEX.GardeTro.RBCSParts.RbcsProfile
            {
                Matrix = new SOLRADEX.GardeTro.RBCSGeometry.Matrix(new SOLRADEX.GardeTro.RBCSGeometry.Point3d(500, 300, 0), new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(0, 0, 1),
                    new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(1, 0, 0), new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(0, 1, 0)),
                SPathPoint = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(500, 300, 0),
                EPathPoint = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(500, 300, 1000),
            };

            RbcsVBox box = new RbcsVBox(beam, post);

            Assert.Equal(0.0, box.dAngleObjectsAxes, 6);
        }

        // 011's connection parameters: a number limited to a list of allowed values (ArrEqual) is valid
        // when it is one of them, and not when it is none.
        [Fact]
        public void NumberLimitedToAllowedValuesIsValidWhenItIsOneOfThem()
        {
            RbcsParameter parameter = new RbcsParameter(0, RbcsParameterType.Numeric) { ArrValue = new double[] { 10, 20 }, ArrEqual = true, ArrEnable = true };

            parameter.TextValue = "20";
            Assert.True(parameter.CheckValue());
            parameter.TextValue = "15";
            Assert.False(parameter.CheckValue());
        }

        // 011's connection parameters on a text box, a list whose value is not set yet: disabled, it disables
        // its box, which shows it as not valid (red) until it has a value.
        [Fact]
        public void ListParameterDisabledBeforeItHasAValueDisablesItsBox()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("endplate-drawing.model"));
            GardeTro.Init(h.DotAutoCAD, h.DotRcad);
            System.Windows.Forms.TextBox box = new System.Windows.Forms.TextBox();
            RbcsParameterHandler handler = new RbcsParameterHandler(Autodesk.SOLRADEX.Root.eRBCT_UNITS_TYPE.eRBCT_DEFAULT_UNITS, 0);
            handler.setControl(box);
            RbcsParameter list = new RbcsParameter(0, RbcsParameterType.List);
            handler.setParameter(list);

            list.Enabled = false;

            Assert.False(box.Enabled);
            Assert.Equal(System.Drawing.Color.Red, box.BackColor);
        }

        // 011's connection parameters on a numeric box, one parameter of each of two connections: while their
        // shared text is empty the box shows 0, and it follows them after that (both 5, the box 5).
        [Fact]
        public void NumericBoxOfSeveralParametersFollowsThemAfterAnEmptySharedText()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("endplate-drawing.model"));
            GardeTro.Init(h.DotAutoCAD, h.DotRcad);
            System.Windows.Forms.NumericUpDown box = new System.Windows.Forms.NumericUpDown();
            RbcsParameterHandler handler = new RbcsParameterHandler(Autodesk.SOLRADEX.Root.eRBCT_UNITS_TYPE.eRBCT_DEFAULT_UNITS, 0);
            handler.setControl(box);
            RbcsParameter first = new RbcsParameter(0, RbcsParameterType.List);
            RbcsParameter second = new RbcsParameter(0, RbcsParameterType.List);
            handler.setParameter(first);
            handler.setParameter(second);

            first.TextValue = "";
            second.TextValue = "";
            Assert.Equal(0m, box.Value);
            first.TextValue = "5";
            second.TextValue = "5";

            Assert.Equal(5m, box.Value);
        }

        // 011's connection parameters on a text box in a drawing worked in inches: -2 typed into the box
        // is -2 in its numeric parameter.
        [Fact]
        public void NegativeNumberTypedInInchesIsKeptByItsParameter()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("endplate-drawing.model"));
            h.Database.WorkUnit = "in";
            GardeTro.Init(h.DotAutoCAD, h.DotRcad);
            System.Windows.Forms.TextBox box = new System.Windows.Forms.TextBox();
            RbcsParameterHandler handler = new RbcsParameterHandler(Autodesk.SOLRADEX.Root.eRBCT_UNITS_TYPE.eRBCT_DEFAULT_UNITS, 0);
            handler.setControl(box);
            RbcsParameter offset = new RbcsParameter(0, RbcsParameterType.Numeric);
            handler.setParameter(offset);

            box.Text = "-2";

            Assert.Equal(-2.0, offset.NumericValue, 6);
        }

        // (g2) 011, templates, with a parameter whose index has five digits (templates.model, its bolt count
        // as parameter 10001): its column name is longer than four characters, and the template chosen
        // again brings back its value and the ones after it.
        [Fact]
        public void ParametersWithLongIndexesSavedAsATemplateAreLoadedBack()
        {
            string folder = Path.Combine(Path.GetTempPath(), "rt4-templates-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            ModelFile model = Sample("templates.model");
            model.Lines.Single(l => l.Kind == "parameter" && l.Name == "1").Name = "10001";

            RbcsStructure connection = TemplatesHost.SaveAndChoose(model, typeof(RbcsAccessor), "T20", folder);

            Assert.Equal(20.0, connection.Parameters[0].NumericValue, 6);
            Assert.Equal(4.0, connection.Parameters[1].NumericValue, 6);
            Assert.Equal("True", connection.Parameters[2].TextValue);
            Directory.Delete(folder, true);
        }

        // 011, match properties through the library's accessor, for a connection of two bolt sets, from a
        // connection of its type in endplate-drawing.model with an M16 and an M20 bolt picked: the first
        // set takes the M16 bolt's settings, the second the M20's.
        [Fact]
        public void BoltSetsMatchedToAConnectionTakeItsBoltsInTurn()
        {
            Autodesk.SOLRADEX.StandIn.DetailingHost h = DetailingStart.Load(Sample("endplate-drawing.model"));
            GardeTro.Init(h.DotAutoCAD, h.DotRcad);
            Autodesk.SOLRADEX.StandIn.DrawingEntity source = h.Database.Add("RBCS_CONNECTION_OBJ", "RbCSMdlConnection");
            source.Data.Attribute("RBCS_CONNECTION_A_GENERAL").Set("RBCS_CONNECTION_P_TYPE", "$TwoBoltSets");
            foreach (double diameter in new[] { 16.0, 20.0 })
            {
                SOLRADEX.GardeTro.RBCSParts.RbcsBolt bolt = GardeTro.SOLRADEXProcessor.GetBolt();
                bolt.Origin = new SOLRADEX.GardeTro.RBCSGeometry.Point3d(0, 0, 3400);
                bolt.Normal = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(1, 0, 0);
                bolt.Direction = new SOLRADEX.GardeTro.RBCSGeometry.Vector3d(0, 0, 1);
                bolt.Diameter = diameter;
                bolt.Update(true);
                source.Data.Attribute("RBCS_CONNECTION_A_GENERAL").Set("RBCS_CONNECTION_P_CONNECTOR", bolt.IDConnector, diameter == 16.0 ? 0 : 1);
            }
            TwoBoltSets connection = new TwoBoltSets();
            h.Database.Input.Enqueue(source.Id);

            new RbcsAccessor(connection).MatchPropCommand();

            Func<int, double> diameterOfSet = i => h.Database.Get(connection.BoltParameters[i].BoltId).Data.Attribute("RBCS_BOLT_A_GENERAL").Get<double>("RBCS_BOLT_P_DIAMETER");
            Assert.Equal(new[] { 16.0, 20.0 }, new[] { diameterOfSet(0), diameterOfSet(1) });
        }

        // A connection's parameter set of two bolt sets, each by its diameter and grade.
        private class TwoBoltSets : RbcsStructure
        {
            public override string Name() { return "TwoBoltSets"; }

            public override void InitParameters()
            {
                AddRbcsBoltParameters(0, AddRbcsParameter(0, RbcsParameterType.Numeric), AddRbcsParameter(1, RbcsParameterType.List));
                AddRbcsBoltParameters(1, AddRbcsParameter(2, RbcsParameterType.Numeric), AddRbcsParameter(3, RbcsParameterType.List));
            }
        }

        // 004 in the analysis program (beamcolumn.model, its plates variant): the left plate's weld to the
        // column is a butt weld in the joint; its weld page shows Butt, and Fillet chosen there is a fillet
        // weld in the joint.
        [Fact]
        public void BeamColumnWeldPageShowsAndWritesTheJointsWeldKinds()
        {
            AnalysisHost.Load(Sample("beamcolumn.model"));
            RJointBeamColumn open = (RJointBeamColumn)JointDialogUser.Joint(1);
            open.ElementType = IRJointBeamColumnElementType.I_BeamColumnElementType_Plate_Flange;
            open.PlateLeft.WeldsMain.Type = IRJointWeldType.I_JWT_Fully;
            bool buttShown = false;

            bool result = JointDialogUser.Run(() => new REX.DSteelConnB2C.ExtensionModule().Run(), form =>
            {
                JointDialogUser.ShowPageWith(form, "ButtWeldRadioButton"); // to the welds page
                buttShown = JointDialogUser.Find<System.Windows.Forms.RadioButton>(form, "ButtWeldRadioButton").Checked;
                JointDialogUser.Find<System.Windows.Forms.RadioButton>(form, "FilletWeldRadioButton").Checked = true;
            }, new System.Collections.Generic.List<string>());

            Assert.True(result);
            Assert.True(buttShown);
            Assert.Equal(IRJointWeldType.I_JWT_Fillet, ((RJointBeamColumn)JointDialogUser.Joint(1)).PlateLeft.WeldsMain.Type);
        }
    }
}
