using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using Autodesk.REX.Common;
using REX.Bridges.Common;
using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Utilities;
using REX.Common;
using RoadDataModel;
using RoadDataModel.Common;
using RoadDataModel.Road;
using Xunit;

namespace REX.Tests
{
    // 006 and 019 are libraries with no product of their own: each test is the short example of one job.
    public class BridgeTests
    {
        // A straight axis of 200 m (LandXML writes northing, easting: it runs along +X), rising 2 % from station 0 at elevation 100.
        internal const string RoadXml = @"<?xml version=""1.0""?>
<LandXML xmlns=""http://www.landxml.org/schema/LandXML-1.2"" version=""1.2"">
  <Units><Metric linearUnit=""meter"" areaUnit=""squareMeter"" volumeUnit=""cubicMeter"" angularUnit=""radians"" directionUnit=""radians""/></Units>
  <Alignments name=""Bypass"">
    <Alignment name=""Axis"" length=""200"" staStart=""0"">
      <CoordGeom>
        <Line length=""200""><Start>500 1000</Start><End>500 1200</End></Line>
      </CoordGeom>
      <Profile name=""Design"">
        <ProfAlign name=""Grade"">
          <PVI>0 100</PVI>
          <PVI>200 104</PVI>
        </ProfAlign>
      </Profile>
      <CrossSects name=""Typical"">
        <CrossSect sta=""0"" name=""Start""><DesignCrossSectSurf name=""Top""><CrossSectPnt code=""ETW"" side=""left"">-6 -0.02</CrossSectPnt><CrossSectPnt code=""ETW"" side=""right"">6 -0.02</CrossSectPnt></DesignCrossSectSurf></CrossSect>
        <CrossSect sta=""200"" name=""End""><DesignCrossSectSurf name=""Top""><CrossSectPnt code=""ETW"" side=""left"">-6 -0.02</CrossSectPnt><CrossSectPnt code=""ETW"" side=""right"">6 -0.02</CrossSectPnt></DesignCrossSectSurf></CrossSect>
      </CrossSects>
    </Alignment>
  </Alignments>
</LandXML>";

        /// <summary>The LandXML file read, its road part generated and validated (019's services, as a road tool calls them).</summary>
        internal static RoadPart ReadRoad(REXExtension extension, out LandXMLProject project, List<UserMessage> errors)
        {
            string file = Path.GetTempFileName();
            File.WriteAllText(file, RoadXml);
            LandXMLParser parser = new LandXMLParser(extension);
            project = new LandXMLProject();
            bool read = parser.LoadRoadFromXML(file, ref project, new List<string> { "ETW" });
            File.Delete(file);
            Assert.True(read);
            errors.AddRange(parser.Errors);

            List<UserMessage> warnings = new List<UserMessage>();
            project.ValidateProject(errors, warnings);
            Alignment axis = project.Roads[0].Alignments[0];
            List<TrimDescriptor> trims = new List<TrimDescriptor> { new TrimDescriptor(0, 0, axis.GetDefaultStart(), axis.GetDefaultEnd(), null) };
            project.ValidateAlignmentParts(trims, errors, warnings, new List<AlignmentPart>());
            project.GenerateAlignmentParts(trims, errors, warnings);
            AlignmentPart part = project.SelectedAlignmentParts[0];
            part.DefineVerticalProfile(0, 0);
            part.VerticalGroupIndex = 0;
            part.VerticalProfileIndex = 0;
            part.TopologyGroupIndex = 0;
            part.TopologyProfileIndex = -1;
            Assert.True(project.GenerateRoads(errors, warnings));
            return project.SelectedRoadParts[0];
        }

        [Fact]
        public void A_LandXmlRoadPartIsGeneratedWithPositionsAndCrossSections()
        {
            REXContext context;
            List<UserMessage> errors = new List<UserMessage>();
            LandXMLProject project;
            RoadPart road = ReadRoad(FixtureApplication.Start(out context).GetExtension(), out project, errors);

            Assert.Empty(errors);
            Assert.Equal("Bypass", project.Roads[0].Name);
            SpaceXYZ start = road.GetRoadCenterPoint(0), middle = road.GetRoadCenterPoint(50), end = road.GetRoadCenterPoint(200);
            // plan: along the axis; elevation: the 2 % grade of the profile
            Assert.Equal(50, middle.X - start.X, 4);
            Assert.Equal(0, middle.Y - start.Y, 4);
            Assert.Equal(200, end.X - start.X, 4);
            Assert.Equal(1, middle.Z.Value - start.Z.Value, 4);
            Assert.Equal(4, end.Z.Value - start.Z.Value, 4);

            // the cross-section at a station is centred on the axis there
            CrossSection section = road.GetCorssSection(120);
            Assert.Equal(120, section.CenterPoint.X - start.X, 4);
            Assert.Equal(2.4, section.CenterPoint.Z.Value - start.Z.Value, 4);
            Assert.True(section.LeftPoint != null && section.RightPoint != null, "cross-section edges");
            Assert.Equal(12, Math.Abs(section.RightPoint.Y - section.LeftPoint.Y), 3);
            // its edges 0.02 below the axis, as the file's cross-section points have them
            Assert.Equal(-0.02, section.LeftPoint.Z.Value - section.CenterPoint.Z.Value, 3);
            Assert.Equal(-0.02, section.RightPoint.Z.Value - section.CenterPoint.Z.Value, 3);
        }
    
        [Fact]
        public void B_BridgeOnTheRoadIsPositionedAndValidated()
        {
            TestBridgeExtension extension = TestBridgeApplication.Start(REXInterfaceType.Common);
            TestBridge bridge = (TestBridge)extension.Bridge;
            Assert.NotNull(bridge);
            Assert.Same(extension.Road, bridge.RoadWrapper.Road);

            // two abutments at the road's ends, a pier between, each with its bearings; one deck, roadway, two barriers
            Assert.Equal(2, bridge.Abutments.Count);
            Assert.Equal(BElementSide.Front, bridge.Abutments[0].Side);
            Assert.Equal(BElementSide.Back, bridge.Abutments[1].Side);
            Assert.Single(bridge.Piers);
            Assert.Equal(3, bridge.Bearings.Count);
            Assert.Single(bridge.Decks);
            Assert.Single(bridge.Roadways);
            Assert.Equal(2, bridge.Barriers.Count);
            Assert.Same(bridge.Abutments[0], bridge.Decks[0].FrontSupport);
            Assert.Same(bridge.Abutments[1], bridge.Decks[0].BackSupport);

            // placed on the road: the pier stands on the axis at its station
            BPier pier = bridge.Piers[0];
            SpaceXYZ axis = extension.Road.GetRoadCenterPoint(pier.Station);
            Assert.Equal(axis.X, pier.Location.X, 4);
            Assert.Equal(axis.Y, pier.Location.Y, 4);

            // across the road: the pier's bearings spread over the cross-section at its station
            bridge.CalculateBridge();
            List<BBearing> bearings = new List<BBearing>(pier.GetBearings().GetBearingSets().SelectMany(set => set.GetBearings()));
            Assert.True(bearings.Count > 1, "bearings: " + bearings.Count);
            Assert.True(bearings.Select(b => Math.Round(b.Location.Y, 3)).Distinct().Count() > 1 || bearings.Select(b => Math.Round(b.Location.X, 3)).Distinct().Count() > 1,
                string.Join(" ", bearings.Select(b => b.Location.X + "," + b.Location.Y + "," + b.Location.Z)) + " | " + string.Join(" ", pier.GetBearings().GetBearingSets().Select(set => set.NBearings + "/" + set.BearingDistance + "/" + set.LeftmostBearingOffset + "/" + set.RightmostBearingOffset)) + " | " + string.Join(",", bridge.Decks[0].Categories.Select(c => c.Id)) + " | " + string.Join(",", pier.Categories.Select(c => c.Id)));

            // validated (BElementValidator2 rules of every element): the bridge as built passes; a pier off the road's end is refused
            Assert.True(bridge.ValidateBridge(), string.Join("; ", bridge.ElementMessages.Messages.Select(m => m.Element.Name + ": " + m.Message)));
            double station = pier.Station;
            pier.Station = 500;
            Assert.Equal(station, pier.Station);
            Assert.True(bridge.ValidateBridge());
            // a pier on the front abutment fails the order rule of the supports, and the rule lists its message
            pier.Station = bridge.Abutments[0].Station;
            Assert.False(bridge.ValidateBridge());
            Assert.Contains(bridge.ElementMessages.Messages, m => m.Element == pier && m.Message.Contains("should be greater than"));
            pier.Station = station;
            Assert.True(bridge.ValidateBridge());
        }

        [Fact]
        public void D_Civil3DCorridorGivesTheRoadPartAndTheRunEndsAtTheExpiry()
        {
            // the drawing: an alignment of one line (easting 1000..1200 at northing 500), its grade profile, and a
            // corridor whose baseline region carries an assembly 6 m to either side (code ETW) at stations 0, 100, 200
            Autodesk.AutoCAD.DatabaseServices.Database db = new Autodesk.AutoCAD.DatabaseServices.Database();
            Autodesk.AutoCAD.ApplicationServices.Application.DocumentManager.MdiActiveDocument = new Autodesk.AutoCAD.ApplicationServices.Document(db);
            Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument = new Autodesk.Civil.ApplicationServices.CivilDocument();
            Autodesk.Civil.Land.DatabaseServices.Alignment axis = new Autodesk.Civil.Land.DatabaseServices.Alignment { Name = "Axis", StartingStation = 0 };
            axis.Entities.Add(new Autodesk.Civil.DatabaseServices.AlignmentLine(new Autodesk.AutoCAD.Geometry.Point2d(1000, 500), new Autodesk.AutoCAD.Geometry.Point2d(1200, 500)));
            Autodesk.AutoCAD.DatabaseServices.ObjectId axisId = db.AddDBObject(axis);
            Autodesk.Civil.Land.DatabaseServices.Profile grade = new Autodesk.Civil.Land.DatabaseServices.Profile { Name = "Grade" };
            grade.PVIs.Add(new Autodesk.Civil.Land.DatabaseServices.ProfilePVI(0, 100, null));
            grade.PVIs.Add(new Autodesk.Civil.Land.DatabaseServices.ProfilePVI(200, 104, null));
            Autodesk.AutoCAD.DatabaseServices.ObjectId gradeId = axis.AddProfile(grade);
            Autodesk.Civil.Roadway.DatabaseServices.Baseline baseline = new Autodesk.Civil.Roadway.DatabaseServices.Baseline(axisId, gradeId);
            Autodesk.Civil.Roadway.DatabaseServices.BaselineRegion region = new Autodesk.Civil.Roadway.DatabaseServices.BaselineRegion(0, 200);
            Autodesk.Civil.Roadway.DatabaseServices.AppliedAssembly assembly = new Autodesk.Civil.Roadway.DatabaseServices.AppliedAssembly();
            assembly.Add(new Autodesk.Civil.Roadway.DatabaseServices.CalculatedPoint(new Autodesk.AutoCAD.Geometry.Point3d(0, -6, -0.12), "ETW"));
            assembly.Add(new Autodesk.Civil.Roadway.DatabaseServices.CalculatedPoint(new Autodesk.AutoCAD.Geometry.Point3d(0, 6, -0.12), "ETW"));
            foreach (double station in new double[] { 0, 100, 200 })
            {
                region.AddStation(station);
                baseline.SetAppliedAssembly(station, assembly);
            }
            baseline.BaselineRegions.Add(region);
            Autodesk.Civil.Roadway.DatabaseServices.Corridor corridor = new Autodesk.Civil.Roadway.DatabaseServices.Corridor { Name = "Bypass" };
            corridor.Baselines.Add(baseline);
            Autodesk.Civil.ApplicationServices.CivilApplication.ActiveDocument.CorridorCollection.Add(db.AddDBObject(corridor));

            // the run in Civil 3D: the user answers the message the extension shows (and only this run's windows)
            List<string> answered = new List<string>();
            TestBridgeExtension extension;
            using (System.Windows.Forms.Timer user = new System.Windows.Forms.Timer { Interval = 300 })
            {
                user.Tick += delegate
                {
                    foreach (System.Windows.Forms.Form form in new List<System.Windows.Forms.Form>(System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>()))
                    {
                        if (form.Visible && form.Modal)
                        {
                            answered.Add(form.GetType().Name);
                            form.DialogResult = System.Windows.Forms.DialogResult.OK;
                        }
                    }
                };
                user.Start();
                extension = TestBridgeApplication.Start(REXInterfaceType.TDASBridge, false);
                user.Stop();
            }
            // the expiry check of 2011-05-01 is in force: its message is the one window shown, the road definition never opens
            Assert.True(DateTime.Now.Date >= new DateTime(2011, 5, 1));
            Assert.Single(answered);
            Assert.DoesNotContain("BCivilRoadDefinitionForm", answered);
            Assert.Null(extension.Road);
            Assert.Null(extension.Bridge);

            // the road part of the corridor's baseline, region and profile (the ground line: the same profile)
            BExtensionSettings.CrossectionCodes.Add("ETW");
            REX.Bridges.Common.CivilSupport.ComboItem profileItem = new REX.Bridges.Common.CivilSupport.ComboItem(gradeId, "Grade");
            REX.Bridges.Common.CivilSupport.ExtendedRegion extendedRegion = new REX.Bridges.Common.CivilSupport.ExtendedRegion(0, 200, region.SortedStations(), extension);
            REX.Bridges.Common.CivilSupport.ExtendedBaseline extendedBaseline = new REX.Bridges.Common.CivilSupport.ExtendedBaseline(0,
                new REX.Bridges.Common.CivilSupport.ComboItem(axisId, "Axis"), 0, 200, new REX.Bridges.Common.CivilSupport.ComboItem(corridor.ObjectId, "Bypass"),
                profileItem, new List<REX.Bridges.Common.CivilSupport.ComboItem> { profileItem }, new List<REX.Bridges.Common.CivilSupport.ExtendedRegion> { extendedRegion });
            List<UserMessage> errors = new List<UserMessage>(), warnings = new List<UserMessage>();
            RoadPart road = new REX.Bridges.Common.Extension.Civil3D.CivilRoadBuilder().BuildRoadObject(extension.ExtensionCivil, extendedBaseline, extendedRegion, profileItem, errors, warnings, "Bypass");

            Assert.Empty(errors);
            Assert.NotNull(road);
            SpaceXYZ start = road.GetRoadCenterPoint(0), middle = road.GetRoadCenterPoint(100);
            Assert.Equal(100, middle.X - start.X, 3);
            Assert.Equal(0, middle.Y - start.Y, 3);
            Assert.Equal(2, middle.Z.Value - start.Z.Value, 3);
            CrossSection section = road.GetCorssSection(100);
            Assert.Equal(12, Math.Abs(section.RightPoint.Y - section.LeftPoint.Y), 3);
            // the edges where the corridor has them: 0.12 below the axis (the section stands normal to the 2 % grade,
            // so a point below the axis lies that much ahead of it: 0.12 * 0.02)
            foreach (SpaceXYZ edge in new[] { section.LeftPoint, section.RightPoint })
            {
                Assert.Equal(-0.12, edge.Z.Value - middle.Z.Value, 3);
                Assert.Equal(0.0024, edge.X - middle.X, 4);
            }
            Assert.Equal(6, section.LeftPoint.Y - middle.Y, 3);
        }

        [Fact]
        public void C_InTheBimHostTheRoadAndTheBridgeMassesAreCreated()
        {
            // the BIM host with an empty project open
            Autodesk.Revit.ApplicationServices.Application host = new Autodesk.Revit.ApplicationServices.Application { VersionBuild = "20110309_2315" };
            Autodesk.Revit.DB.Document project = new Autodesk.Revit.DB.Document(host, "Project", false);
            Autodesk.Revit.UI.UIApplication ui = new Autodesk.Revit.UI.UIApplication(host) { ActiveUIDocument = new Autodesk.Revit.UI.UIDocument(project) };

            // the tool started in the host, in the transaction the host opens for a command: the model holds no
            // road yet, so its road is the LandXML one
            Autodesk.Revit.DB.Transaction command = new Autodesk.Revit.DB.Transaction(project, "Bridge");
            command.Start();
            TestBridgeApplication app;
            TestBridgeExtension extension = TestBridgeApplication.Start(REXInterfaceType.Revit, out app, ui);
            TestBridge bridge = (TestBridge)extension.Bridge;
            Assert.NotNull(bridge);
            Assert.NotNull(extension.ExtensionRevit);

            // the install's mass family template (its families are of the Mass category) and the profile families of the mass elements
            host.StoreDocument(REX.Bridges.Common.Bridge.Revit.BDefaultPathsRevit.Mass.GetFamilyTemplate(extension),
                new Autodesk.Revit.DB.Document(null, "Mass", true) { FamilyCategory = Autodesk.Revit.DB.BuiltInCategory.OST_Mass });
            foreach (BElement element in new BElement[] { bridge.Decks[0], bridge.Roadways[0], bridge.Barriers[0] })
                ((TestBridgeExtensionRevit)extension.ExtensionRevit).AddProfileFamily(element.Revit.FamilyFilePath, 10, 1);

            // the road: a mass family of the road surface (type parameter BrinoZas = Road), placed in the project
            Assert.True(extension.Factory.Create(extension.Road), "road created");
            Autodesk.Revit.DB.FamilyInstance road = extension.ExtensionRevit.Data.Road;
            Assert.NotNull(road);
            Assert.True(extension.ExtensionRevit.IsRoadInstance(road), "road instance");
            Assert.Equal("Road", road.Symbol.get_Parameter("BrinoZas").AsString());

            // the run (OK on the tool): the bridge is calculated, validated, created and its data stored
            Host.AutoOk.Arm(); // nobody at the screen: a message the run shows is answered OK
            Assert.True(app.Show(), "run: " + string.Join("; ", bridge.ElementMessages.Messages.Select(m => m.Element.Name + ": " + m.Message)));
            Host.AutoOk.Disarm();
            List<REXError> errors = ((Autodesk.REX.Core.REXEngineErrors)extension.System.Errors).Items;
            Assert.True(errors.Count == 0, "errors: " + string.Join("; ", errors.Select(e => e.Level + " " + e.Name + ": " + e.Message)));
            List<Autodesk.Revit.DB.FamilyInstance> instances = new List<Autodesk.Revit.DB.FamilyInstance>(project.AllElements.OfType<Autodesk.Revit.DB.FamilyInstance>());
            // the mass elements: deck, roadway and both barriers, each placed from a mass family
            foreach (BElement element in new BElement[] { bridge.Decks[0], bridge.Roadways[0], bridge.Barriers[0], bridge.Barriers[1] })
            {
                Assert.True(element.RevitId > 0, element.GetType().Name);
                Autodesk.Revit.DB.FamilyInstance instance = instances.Single(i => i.Id.IntegerValue == element.RevitId);
                // its mass family: a loft form through the element's profile at its cross-sections
                Assert.Single(instance.Symbol.Family.FamilyDocument.AllElements.OfType<Autodesk.Revit.DB.Form>());
            }
            Assert.Equal(bridge.GetElements().Count(e => e.RevitId > 0), bridge.RevitIds.Count(id => id > 0));
            command.Commit();

            // started again on the same model: the road instance is found in the host by its road type parameter,
            // and the road and the bridge are read back from the data stored on it
            TestBridgeApplication again;
            Host.AutoOk.Arm();
            TestBridgeExtension reopened = TestBridgeApplication.Start(REXInterfaceType.Revit, out again, ui, false);
            Host.AutoOk.Disarm();
            Assert.Same(road, reopened.ExtensionRevit.Data.Road);
            Assert.NotSame(extension.Road, reopened.Road);
            Assert.Equal(extension.Road.GetRoadCenterPoint(120).Z.Value, reopened.Road.GetRoadCenterPoint(120).Z.Value, 6);
            TestBridge readBack = Assert.IsType<TestBridge>(reopened.Bridge);
            Assert.Equal(bridge.GetElements().Select(e => e.GetType().Name + "@" + e.Station), readBack.GetElements().Select(e => e.GetType().Name + "@" + e.Station));
            Assert.Equal(3, readBack.Bearings.Count);
            Assert.Equal(bridge.RevitIds, readBack.RevitIds);

            // the data stored on the deck's instance, read back: the id of the road instance
            reopened.ExtensionRevit.Data.Host = instances.Single(i => i.Id.IntegerValue == bridge.Decks[0].RevitId);
            reopened.Data.RoadHostId = "";
            Assert.True(reopened.ExtensionRevit.Data.Deserialize(BDataSerializationType.BridgeElements));
            Assert.Equal(road.Id.IntegerValue.ToString(), reopened.Data.RoadHostId);
        }

        private static T FindControl<T>(System.Windows.Forms.Control parent) where T : System.Windows.Forms.Control
        {
            foreach (System.Windows.Forms.Control control in parent.Controls)
            {
                T found = control as T ?? FindControl<T>(control);
                if (found != null)
                    return found;
            }
            return null;
        }

        [Fact]
        public void E_ScreensOpenWithTheBridgeAndRoadLoaded()
        {
            TestBridgeExtension extension = TestBridgeApplication.Start(REXInterfaceType.Common);
            TestBridge bridge = (TestBridge)extension.Bridge;
            using (System.Windows.Forms.Form window = new REX.Bridges.Common.Resources.Dialogs.BExtensionForm(extension))
            {
                window.Size = new Size(1000, 800);
                var layout = new REX.Bridges.Common.Resources.Dialogs.Bridge.BBridgeLayoutControl(extension) { Dock = System.Windows.Forms.DockStyle.Top, Height = 350 };
                var abutments = new REX.Bridges.Common.Resources.Dialogs.Bridge.BAbutmentsControl(extension) { Dock = System.Windows.Forms.DockStyle.Fill };
                var piers = new REX.Bridges.Common.Resources.Dialogs.Bridge.BPiersControl(extension) { Dock = System.Windows.Forms.DockStyle.Bottom, Height = 120 };
                var bearings = new REX.Bridges.Common.Resources.Dialogs.Bridge.BBearingsControl(extension) { Dock = System.Windows.Forms.DockStyle.Bottom, Height = 120 };
                var decks = new REX.Bridges.Common.Resources.Dialogs.Bridge.BMassDecksControl(extension) { Dock = System.Windows.Forms.DockStyle.Bottom, Height = 120 };
                var roadways = new REX.Bridges.Common.Resources.Dialogs.Bridge.BMassRoadwaysControl(extension) { Dock = System.Windows.Forms.DockStyle.Bottom, Height = 120 };
                var barriers = new REX.Bridges.Common.Resources.Dialogs.Bridge.BMassBarriersControl(extension) { Dock = System.Windows.Forms.DockStyle.Bottom, Height = 120 };
                window.Controls.Add(abutments);
                window.Controls.AddRange(new System.Windows.Forms.Control[] { piers, bearings, decks, roadways, barriers });
                window.Controls.Add(layout);
                window.Show();
                extension.Data.SetDialogs();
                System.Windows.Forms.Application.DoEvents();

                // the element tabs list the bridge's elements
                Assert.Equal(2, abutments.Elements.Count);
                Assert.Single(piers.Elements);
                Assert.Equal(3, bearings.Elements.Count);
                Assert.Single(decks.Elements);
                Assert.Single(roadways.Elements);
                Assert.Equal(2, barriers.Elements.Count);
                // the road viewer of the layout tab shows the road
                var viewRoad = FindControl<REX.Bridges.Common.Resources.Dialogs.Road.BViewRoad>(layout);
                Assert.NotNull(viewRoad);
                Assert.True(viewRoad.Visible);
                window.Close();
            }
        }
    }

    /// <summary>The start of a bridge tool as a product would have it (006 has none): the application of the test bridge.</summary>
    public class TestBridgeApplication : REXApplication
    {
        private TestBridgeExtension extension;
        public override REXExtension GetExtension() { return extension ?? (extension = new TestBridgeExtension(this)); }
        public override string GetVersion(REXVersionType version) { return "1.0"; }
        public override string GetText(string name) { return ""; }

        public static TestBridgeExtension Start(REXInterfaceType product, bool created = true)
        {
            TestBridgeApplication app;
            return Start(product, out app, null, created);
        }

        /// <summary>Started as a host starts it; in the BIM host with the command data of the host's UI application.</summary>
        public static TestBridgeExtension Start(REXInterfaceType product, out TestBridgeApplication app, Autodesk.Revit.UI.UIApplication ui, bool created = true)
        {
            app = new TestBridgeApplication();
            REXContext context = new REXContext();
            context.Extension.Name = "TestBridge";
            context.Control.UserInterface = false;
            context.Product.Type = product;
            if (ui != null)
                context.Product.Objects["ExternalCommandData"] = new Autodesk.Revit.UI.ExternalCommandData(ui);
            new REXEnvironment(EngineLocator.GetEngineVersionName()).LoadEngine(ref context);
            bool result = app.Create(ref context);
            if (created)
                Assert.True(result);
            return (TestBridgeExtension)app.GetExtension();
        }
    }

    /// <summary>A bridge extension on the LandXML road of the tests; its bridge is a TestBridge.</summary>
    public class TestBridgeExtension : BExtension
    {
        public TestBridgeExtension(REXApplication application) : base(application) { }

        protected override BData NewData()
        {
            BData data = new BData(this);
            if (ProductType == REXInterfaceType.TDASBridge)
                return data;
            // in the BIM host the road of a model that has one is read from its road instance
            if (ProductType == REXInterfaceType.Revit && ExtensionRevit.GetAllRoadInstances().Count > 0)
                return data;
            LandXMLProject project;
            data.Road = BridgeTests.ReadRoad(this, out project, new List<UserMessage>());
            return data;
        }

        protected override BFactory NewFactory()
        {
            if (ProductType == REXInterfaceType.TDASBridge)
                return new REX.Bridges.Common.Extension.Civil3D.BFactoryCivil3D(this);
            if (ProductType == REXInterfaceType.Revit)
                return new REX.Bridges.Common.Extension.Revit.BFactoryRevit(this);
            return null;
        }

        protected override IBDataExtension NewExtension()
        {
            if (ProductType == REXInterfaceType.TDASBridge)
                return new REX.Bridges.Common.Extension.Civil3D.BExtensionCivil3D(this);
            if (ProductType == REXInterfaceType.Revit)
                return new TestBridgeExtensionRevit(this);
            return new BExtensionCommon(this);
        }

        protected override BExtensionUnitsBridge NewUnitsBridge()
        {
            if (ProductType == REXInterfaceType.TDASBridge)
                return new REX.Bridges.Common.Extension.Civil3D.BExtensionCivilUnitsBridge(this);
            return base.NewUnitsBridge();
        }

        public override BBridge NewBridge(bool notifyParameterValueChanged) { return new TestBridge(this, notifyParameterValueChanged); }

        private REX.Bridges.Common.Resources.Dialogs.BExtensionForm form;

        /// <summary>The tool's window (the run hides it before the host works).</summary>
        public override REXExtensionForm GetForm() { return form ?? (form = new REX.Bridges.Common.Resources.Dialogs.BExtensionForm(this)); }

        public override Type BridgeType { get { return typeof(TestBridge); } }
    }

    /// <summary>The BIM-host side of the test bridge extension.</summary>
    public class TestBridgeExtensionRevit : REX.Bridges.Common.Extension.Revit.BExtensionRevit
    {
        public TestBridgeExtensionRevit(BExtension extension) : base(extension) { }

        /// <summary>
        /// The profile family of a mass element (the install's family library is not here): a family document
        /// under the library file's name holding one closed loop of model lines, open in the extension.
        /// </summary>
        public void AddProfileFamily(string familyFilePath, double width, double height)
        {
            Autodesk.Revit.DB.Document profile = Application.NewFamilyDocument(familyFilePath);
            profile.PathName = familyFilePath;
            Autodesk.Revit.DB.XYZ[] corners =
            {
                new Autodesk.Revit.DB.XYZ(-width / 2, 0, 0), new Autodesk.Revit.DB.XYZ(width / 2, 0, 0),
                new Autodesk.Revit.DB.XYZ(width / 2, -height, 0), new Autodesk.Revit.DB.XYZ(-width / 2, -height, 0)
            };
            Autodesk.Revit.DB.CurveArray loop = new Autodesk.Revit.DB.CurveArray();
            for (int i = 0; i < corners.Length; i++)
                loop.Append(Application.Create.NewLineBound(corners[i], corners[(i + 1) % corners.Length]));
            Autodesk.Revit.DB.SketchPlane plane = profile.FamilyCreate.NewSketchPlane(Application.Create.NewPlane(Autodesk.Revit.DB.XYZ.BasisZ, Autodesk.Revit.DB.XYZ.Zero));
            profile.FamilyCreate.NewModelCurveArray(loop, plane);
            DocumentsCore.Add(profile);
        }
    }

    /// <summary>A bridge of two abutments, a pier, a deck, a roadway and a barrier on each side.</summary>
    [Serializable]
    public class TestBridge : BBridge, IBridgeWithAbutments, IBridgeWithPiers, IBridgeWithBearings, IBridgeWithDecks, IBridgeWithRoadways, IBridgeWithBarriers
    {
        public readonly BElements<BAbutment> Abutments = new BElements<BAbutment>(true, false, false, false);
        public readonly BElements<BPier> Piers = new BElements<BPier>(true, true, true, false);
        public readonly BElements<BBearings> Bearings = new BElements<BBearings>(true, false, false, false);
        public readonly BElements<BMassDeck> Decks = new BElements<BMassDeck>(true, false, false, false);
        public readonly BElements<BMassRoadway> Roadways = new BElements<BMassRoadway>(true, false, false, false);
        public readonly BElements<BMassBarrier> Barriers = new BElements<BMassBarrier>(true, false, false, false);

        public TestBridge(BExtension extension, bool notifyParameterValueChanged) : base(extension, notifyParameterValueChanged)
        {
            double start = RoadWrapper.GetRoadStartStation(), end = RoadWrapper.GetRoadEndStation();
            Abutments.Add(new BAbutment(this, start + 10, BElementSide.Front, true));
            Abutments.Add(new BAbutment(this, end - 10, BElementSide.Back, true));
            Piers.Add(new BPier(this, (start + end) / 2, true));
            foreach (BSupportWithBearings support in GetSupports())
                Bearings.Add(support.GetBearings());
            Decks.Add(new BMassDeck(this));
            Roadways.Add(new BMassRoadway(this));
            BMassBarrier left = new BMassBarrier(this), right = new BMassBarrier(this);
            left.Side = BElementSide.Left;
            right.Side = BElementSide.Right;
            Barriers.Add(left);
            Barriers.Add(right);
        }

        /// <summary>Read back from the host: the elements as GetObjectData wrote them; the bearings are the supports'.</summary>
        protected TestBridge(SerializationInfo info, StreamingContext context) : base(info, context)
        {
            BEx.Deserialize(info, context, "Abutments", Abutments);
            BEx.Deserialize(info, context, "Piers", Piers);
            BEx.Deserialize(info, context, "Decks", Decks);
            BEx.Deserialize(info, context, "Roadways", Roadways);
            BEx.Deserialize(info, context, "Barriers", Barriers);
            foreach (BSupportWithBearings support in GetSupports())
                Bearings.Add(support.GetBearings());
        }

        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
            BEx.Serialize(info, context, "Abutments", Abutments);
            BEx.Serialize(info, context, "Piers", Piers);
            BEx.Serialize(info, context, "Decks", Decks);
            BEx.Serialize(info, context, "Roadways", Roadways);
            BEx.Serialize(info, context, "Barriers", Barriers);
        }

        public override void SerializeTemplate(SerializationInfo info, StreamingContext context) { }
        public override void DeserializeTemplate(SerializationInfo info, StreamingContext context) { }

        public override IEnumerable<BElement> GetElements()
        {
            foreach (BElement e in Abutments) yield return e;
            foreach (BElement e in Piers) yield return e;
            foreach (BElement e in Decks) yield return e;
            foreach (BElement e in Roadways) yield return e;
            foreach (BElement e in Barriers) yield return e;
        }

        public override void CalculateBridge() { CalculateBridgeOld(); }
        public override Image GetElementCategoriesImage(BElement element) { return null; }
        public override double StartStation { get { return Abutments[0].Station; } }
        public override double EndStation { get { return Abutments[1].Station; } }
        public override string BridgeTypeName { get { return "Test bridge"; } }

        BElements<BAbutment> IBridgeWithAbutments.Abutments { get { return Abutments; } }
        BElements<BPier> IBridgeWithPiers.Piers { get { return Piers; } }
        BElements<BBearings> IBridgeWithBearings.Bearings { get { return Bearings; } }
        BElements<BMassDeck> IBridgeWithDecks.Decks { get { return Decks; } }
        BElements<BMassRoadway> IBridgeWithRoadways.Roadways { get { return Roadways; } }
        BElements<BMassBarrier> IBridgeWithBarriers.Barriers { get { return Barriers; } }
        public Image GetAbutmentCategoryImage(BAbutment abutment) { return null; }
        public Image GetBarrierCategoryImage(BMassBarrier barrier) { return null; }
        public Image GetBearingsCategoryImage(BBearings bearings) { return null; }
        public Image GetDeckCategoryImage(BMassDeck deck) { return null; }
        public Image GetRoadwayCategoryImage(BMassRoadway roadway) { return null; }
        public Image GetPierCategoryImage(BPier pier) { return null; }
        public BPier AddPier() { throw new NotSupportedException(); }
        public void InsertPier(int index) { throw new NotSupportedException(); }
        public void RemovePier(int index) { Piers.RemoveAt(index); }
        public void RemovePiers(List<int> indices) { foreach (int i in indices.OrderByDescending(i => i)) Piers.RemoveAt(i); }
        public void ArrangePiers() { }
        public void ClearPiers() { Piers.Clear(); }
    }
}
