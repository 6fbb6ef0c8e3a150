using System.Collections.Generic;
using System.Linq;
using Autodesk.REX.Common;
using Autodesk.Revit.ApplicationServices;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;
using Autodesk.SOLRADEX.StandIn;
using REX.ModelSynch;
using REX.ModelSynch.Data;
using REX.ModelSynch.Model;
using RobotOM;
using SOLRADEX.RbcrCommon.Main;
using SOLRADEX.RbcrCommon.Structures;
using SOLRADEX.RbcrCommon.Types;
using Xunit;
using Fw = Autodesk.SOLRADEX.Formwork.Enums;

namespace REX.Tests
{
    // Issue 16: the synchronization modules read their host's model into the reference model (001 the
    // BIM host, 021 the analysis program, 030 the formwork drawing) and 001 writes one into the BIM host;
    // their reinforcement library (013) draws a bar on a new drawing, reads it back and distributes it.
    public class SynchronizationTests
    {
        private class Progress : ISynchronizationProgress
        {
            public readonly List<EnumProgressStage> Stages = new List<EnumProgressStage>();
            public void SetStage(EnumProgressStage stage, int stepCount = 0) { Stages.Add(stage); }
            public void Step() { }
            public void Hide() { }
            public void Show() { }
        }

        private static UIApplication BimHost(out Document doc)
        {
            Application app = new Application();
            doc = new Document(app, "model", false);
            return new UIApplication(app) { ActiveUIDocument = new UIDocument(doc) };
        }

        private static ISynchronizationModule BimModule(UIApplication ui)
        {
            ISynchronizationModule module = new REX.ModelSynch.Rvt.SynchronizationModule();
            REXContext context = new REXContext();
            context.Control.UserInterface = false;
            module.SetSynchronizationMode(EnumSynchronizationMode.Transfer);
            module.SetApplicationObject(ui.Application, new ExternalCommandData(ui), context);
            return module;
        }

        /// <summary>Two columns of the analysis program, read by its module.</summary>
        private static ReferenceModel LoadFromAnalysisProgram()
        {
            RobotApplicationClass.StopRunning(); // a newly started program
            RobotHost.Start();
            RobotHost.AddNode(1, 0, 0, 0);
            RobotHost.AddNode(2, 0, 0, 3.5);
            RobotHost.AddNode(3, 6, 0, 0);
            RobotHost.AddNode(4, 6, 0, 3.5);
            ((IRobotBarSectionData)RobotHost.AddLabel(IRobotLabelType.I_LT_BAR_SECTION, "HEA200").Data).Name = "HEA200";
            RobotHost.AddLabel(IRobotLabelType.I_LT_MATERIAL, "S235");
            RobotHost.AddBar(1, 1, 2, "HEA200", "S235");
            RobotHost.AddBar(2, 3, 4, "HEA200", "S235");
            ISynchronizationModule module = new REX.ModelSynch.Rsa.SynchronizationModule();
            module.SetApplicationObject(RobotHost.Application, null, null);
            ReferenceModel model = new ReferenceModel();
            Assert.True(module.LoadRefModel(ref model, new Progress(), EnumSynchAppType.BIM));
            return model;
        }

        [Fact]
        public void BimHostLevelsAndWallAreRead()
        {
            Document doc;
            UIApplication ui = BimHost(out doc);
            Level level1 = doc.AddElement(new Level { Name = "Level1", Elevation = 0 });
            Level level2 = doc.AddElement(new Level { Name = "Level2", Elevation = 9.84 });
            Wall wall = doc.AddElement(new Wall { WallType = doc.AddElement(new WallType { Name = "Concrete-250", Width = 0.82 }) });
            wall.Location = new LocationCurve(new Line(new XYZ(0, 9.84, 0), new XYZ(19.68, 9.84, 0), true));
            wall.Category = doc.Settings.Categories.get_Item(BuiltInCategory.OST_Walls);
            wall.Level = level1;
            wall.AddParameter(BuiltInParameter.WALL_BASE_CONSTRAINT, level1.Id);
            wall.AddParameter(BuiltInParameter.WALL_HEIGHT_TYPE, level2.Id);

            ReferenceModel model = new ReferenceModel();
            Assert.True(BimModule(ui).LoadRefModel(ref model, new Progress(), EnumSynchAppType.BIM));

            Assert.Equal(new[] { "Level1", "Level2" }, model.LevelArr.Select(l => l.LevelName));
            Assert.Equal(3.0, model.GetLevel(1).m_elevation, 2);
            Assert.Equal(1, model.SizeWall());
            RefWall read = model.GetWall(0);
            Assert.Equal("Level1", read.baseConstraint.LevelRef.LevelName);
            Assert.Equal("Concrete-250", read.wallType.name);
            Assert.Equal(6.0, read.location.curve.LastPoint.x, 2);
        }

        [Fact]
        public void AnalysisProgramColumnsAreRead()
        {
            ReferenceModel model = LoadFromAnalysisProgram();

            Assert.Equal(2, model.SizeFamInst());
            RefColumn column = (RefColumn)model.GetFamInstance(1);
            Assert.Equal("HEA 200", column.SectionFT.ft.TypeName);
            Assert.Equal(6.0, ((DataLocationPoint)column.location).Point.x, 3);
            Assert.Equal(3.5, column.topLevel.Offset, 3);
        }

        [Fact]
        public void AnalysisProgramModelIsWrittenIntoTheBimHost()
        {
            ReferenceModel model = LoadFromAnalysisProgram();
            foreach (RefLevel level in model.LevelArr) level.Mark4Create = true;
            for (int i = 0; i < model.SizeFamInst(); i++) model.GetFamInstance(i).Mark4Create = true;
            Document doc;
            UIApplication ui = BimHost(out doc);

            Assert.True(BimModule(ui).UpdateRefModel(ref model, new Progress()));

            List<FamilyInstance> columns = doc.AllElements.OfType<FamilyInstance>().ToList();
            Assert.Equal(2, columns.Count);
            Assert.All(columns, c => Assert.Equal("HEA 200", c.Symbol.Name));
            Assert.Equal(6.0 / 0.3048, columns.Max(c => ((LocationPoint)c.Location).Point.X), 3);
        }

        [Fact]
        public void FormworkDrawingLevelsAndColumnAreRead()
        {
            DetailingHost h = DetailingHost.Start("RBCX", "formwork.dwg");
            DrawingEntity storey = h.Database.Add("STOREY");
            storey.Text = "Storey1";
            List<int> planes = new List<int>();
            foreach (double z in new[] { 0.0, 300.0 })
            {
                DrawingEntity plane = h.Database.Add("PLANE");
                plane.Values["Storey"] = storey.Id;
                plane.Values["Elevation"] = z;
                planes.Add(plane.Id);
            }
            DrawingEntity section = h.Database.Add("PROFILE_SECTION");
            section.Data.Attribute(Fw.eRBCX_ATT.eFwfmAttSectProf).Set(Fw.eRBCX_PAR.eFwfmParNameSection, "R40x40");
            section.Data.Attribute(Fw.eRBCX_ATT.eFwfmAttSectDimensions).Set(Fw.eRBCX_PAR.eFwfmParTypeSection, (int)Fw.Profile.SectionType.Rectangular);
            section.Data.Attribute(Fw.eRBCX_ATT.eFwfmAttSectDimensions).Set(Fw.eRBCX_PAR.eFwfmParWidth, 400.0);
            section.Data.Attribute(Fw.eRBCX_ATT.eFwfmAttSectDimensions).Set(Fw.eRBCX_PAR.eFwfmParHeight, 400.0);
            DrawingEntity column = h.Database.Add(Fw.eRBCX_OBJ.OBJ_COLUMN.ToString());
            column.Data.Attribute(Fw.eRBCX_ATT.IdSsV2DataMaterialProfileObject).Set(Fw.eRBCX_PAR.Id, section.Id);
            column.Values["Storey"] = storey.Id;
            column.Data.Attribute(Fw.eRBCX_ATT.RBCX_ATT_FOOTHLD_LEV).Set(Fw.eRBCX_PAR.RBCX_PAR_OBJID, planes[0]);
            column.Data.Attribute(Fw.eRBCX_ATT.RBCX_ATT_TOP).Set(Fw.eRBCX_PAR.RBCX_PAR_OBJID, planes[1]);
            column.Data.Attribute(Fw.eRBCX_ATT.RBCX_ATT_GEOMETRY).Set(Fw.eRBCX_PAR.eRbcxParStartPoint, new Autodesk.SOLRADEX.Common.RbctDotPoint2d(100, 200));
            ISynchronizationModule module = new REX.ModelSynch.SolradexFrm.SynchronizationModule();
            module.SetApplicationObject(new CadObjProxy(h.DotAutoCAD, h.DotRcad), null, null);

            ReferenceModel model = new ReferenceModel();
            Assert.True(module.LoadRefModel(ref model, new Progress(), EnumSynchAppType.BIM));

            Assert.Equal(new[] { "Ref", "Storey1" }, model.LevelArr.Select(l => l.LevelName));
            Assert.Equal(3.0, model.GetLevel(1).m_elevation, 3);
            RefColumn read = (RefColumn)model.GetFamInstance(0);
            Assert.Equal(2.0, ((DataLocationPoint)read.location).Point.y, 6);
            Assert.Equal("Storey1", read.topLevel.LevelRef.LevelName);
            Assert.Equal("R40x40", read.SectionFT.ft.TypeName);
        }

        [Fact]
        public void ReinforcementLibraryDrawsABarReadsItBackAndDistributesIt()
        {
            DetailingHost h = DetailingHost.Start("RBCR", "reinforcement.dwg");
            h.Database.BarNorm.Records.Add(new BarNormRecord { SteelName = "A500", Diameter = 1.2, DiameterName = "12", DiameterReal = 1.2, Mass = 0.888, MaxLength = 1200 });
            Assert.True(RbcrSys.SetCad(h.DotCad));
            RbcrPointArray points = new RbcrPointArray();
            points.Add(new RbcrPoint(10, 20, 0));
            points.Add(new RbcrPoint(190, 260, 0));
            points.Add(new RbcrPoint(190, 260, 50));
            RbcrRnfBar bar = new RbcrRnfBar("A500", "12", points);
            Assert.True(bar.Draw());

            RbcrRnfBarData drawn = new RbcrRnfBarData(bar.Id);
            Assert.Equal(3, drawn.Points.Count);
            Assert.Equal(190.0, drawn.Points[1].X, 6);
            Assert.Equal(260.0, drawn.Points[1].Y, 6);
            Assert.Equal(50.0, drawn.Points[2].Z, 6);

            RbcrPointArray line = new RbcrPointArray();
            line.Add(new RbcrPoint(0, 0, 0));
            line.Add(new RbcrPoint(0, 100, 0));
            RbcrRnfDistributionLinear distribution = new RbcrRnfDistributionLinear(bar.Id, line, new[] { new RbcrDistributionZone { End = 100, Number = 5, Space = 20 } });
            Assert.True(distribution.Draw());
            Assert.Equal(5, distribution.Points.Count);
        }
    }
}
