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
using Host;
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

        /// <summary>The road of the bridge product's extension (stubs/Host's, which plays the product): the file of RoadXml.</summary>
        static BridgeTests()
        {
            BridgeExtension.RoadFile = Path.Combine(Path.GetTempPath(), "rex-bridge-road.xml");
            File.WriteAllText(BridgeExtension.RoadFile, RoadXml);
        }

        [Fact]
        public void LandXmlRoadPartIsGeneratedWithPositionsAndCrossSections()
        {
            REXContext context;
            List<UserMessage> errors = new List<UserMessage>();
            LandXMLProject project;
            RoadPart road = BridgeHost.ReadRoad(FixtureApplication.Start(out context).GetExtension(), BridgeExtension.RoadFile, out project, errors);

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

            // the file in feet with a crest curve (100 ft at PVI 100 ft): in the curve the edges stay 0.02 ft below the axis
            string feet = Path.Combine(Path.GetTempPath(), "rex-bridge-road-ft.xml");
            File.WriteAllText(feet, RoadXml.Replace("<Metric linearUnit=\"meter\"", "<Imperial linearUnit=\"foot\"")
                .Replace("<PVI>200 104</PVI>", "<CircCurve length=\"100\" radius=\"1250\">100 106</CircCurve><PVI>200 104</PVI>"));
            section = BridgeHost.ReadRoad(FixtureApplication.Start(out context).GetExtension(), feet, out project, errors).GetCorssSection(90 * 0.3048);
            Assert.Equal(-0.02 * 0.3048, section.LeftPoint.Z.Value - section.CenterPoint.Z.Value, 4);
        }
    
        [Fact]
        public void BridgeOnTheRoadIsPositionedAndValidated()
        {
            BridgeExtension extension = BridgeApplication.Start(REXInterfaceType.Common);
            SampleBridge bridge = (SampleBridge)extension.Bridge;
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
        public void Civil3DCorridorGivesTheRoadPartAndTheRunEndsAtTheExpiry()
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
            BridgeExtension extension;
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
                extension = BridgeApplication.Start(REXInterfaceType.TDASBridge, false);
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
            REX.Bridges.Common.Extension.Civil3D.CivilRoadBuilder builder = new REX.Bridges.Common.Extension.Civil3D.CivilRoadBuilder();
            RoadPart road = builder.BuildRoadObject(extension.ExtensionCivil, extendedBaseline, extendedRegion, profileItem, errors, warnings, "Bypass");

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

            // no ground line chosen: the road part of the design profile alone
            Assert.NotNull(builder.BuildRoadObject(extension.ExtensionCivil, extendedBaseline, extendedRegion, null, errors, warnings, "Bypass"));
            Assert.Empty(errors);

            // a region of no length gives no alignment part: no road, and the library's own message names the road and its alignment
            REX.Bridges.Common.CivilSupport.ExtendedRegion point = new REX.Bridges.Common.CivilSupport.ExtendedRegion(100, 100, new[] { 100.0 }, extension);
            Assert.Null(builder.BuildRoadObject(extension.ExtensionCivil, extendedBaseline, point, profileItem, errors, warnings, "Bypass"));
            Assert.Contains(errors, e => builder.Convert(e, true).Description.Contains("Bypass") && builder.Convert(e, true).Description.Contains("Axis"));
        }

        [Fact]
        public void InTheBimHostTheRoadAndTheBridgeAreCreatedFromTheShippedFamilies()
        {
            // the BIM host with an empty project open
            Autodesk.Revit.ApplicationServices.Application host = new Autodesk.Revit.ApplicationServices.Application { VersionBuild = "20110309_2315" };
            Autodesk.Revit.DB.Document project = new Autodesk.Revit.DB.Document(host, "Project", false);
            Autodesk.Revit.UI.UIApplication ui = new Autodesk.Revit.UI.UIApplication(host) { ActiveUIDocument = new Autodesk.Revit.UI.UIDocument(project) };

            // the tool started in the host, in the transaction the host opens for a command: the model holds no
            // road yet, so its road is the LandXML one
            Autodesk.Revit.DB.Transaction command = new Autodesk.Revit.DB.Transaction(project, "Bridge");
            command.Start();
            BridgeApplication app;
            BridgeExtension extension = BridgeApplication.Start(REXInterfaceType.Revit, out app, ui, true, true);
            SampleBridge bridge = (SampleBridge)extension.Bridge;
            Assert.NotNull(bridge);
            Assert.NotNull(extension.ExtensionRevit);

            // the road (the mass family template and the element families: those that ship in the install's data): a mass family of the road surface (type parameter BrinoZas = Road), placed in the project
            Assert.True(extension.Factory.Create(extension.Road), "road created");
            Autodesk.Revit.DB.FamilyInstance road = extension.ExtensionRevit.Data.Road;
            Assert.NotNull(road);
            Assert.True(extension.ExtensionRevit.IsRoadInstance(road), "road instance");
            Assert.Equal("Road", road.Symbol.get_Parameter("BrinoZas").AsString());

            // the run (OK on the tool's window): the bridge is calculated, validated, created and its data stored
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
            // the abutments, the pier and every bearing: an instance of its family each
            List<BBearing> bearings = new List<BBearing>(bridge.GetSupports().Cast<BSupportWithBearings>().SelectMany(support => support.GetBearings().GetBearingSets()).SelectMany(set => set.GetBearings()));
            foreach (BElement element in bridge.Abutments.Cast<BElement>().Concat(bridge.Piers).Concat(bearings))
                Assert.Equal(element.Revit.FamilyName, instances.Single(i => i.Id.IntegerValue == element.RevitId).Symbol.Family.Name);
            // turned to its azimuth: the back abutment faces back along the road
            Assert.Equal(-Math.PI, ((Autodesk.Revit.DB.LocationPoint)instances.Single(i => i.Id.IntegerValue == bridge.Abutments[1].RevitId).Location).Rotation, 6);
            // each bearing on its support, across the road (within the deck's width of the support's place on the axis)
            foreach (BSupportWithBearings support in bridge.GetSupports())
                foreach (BBearing bearing in support.GetBearings().GetBearingSets().SelectMany(set => set.GetBearings()))
                    Assert.InRange(Math.Sqrt(Math.Pow(bearing.Location.X - support.Location.X, 2) + Math.Pow(bearing.Location.Y - support.Location.Y, 2)), 0.1, 6);
            Assert.Equal(bridge.GetElements().Count(e => e.RevitId > 0) + bearings.Count, bridge.RevitIds.Count(id => id > 0));
            command.Commit();

            // started again on the same model: the road instance is found in the host by its road type parameter,
            // and the road and the bridge are read back from the data stored on it
            BridgeApplication again;
            Host.AutoOk.Arm();
            BridgeExtension reopened = BridgeApplication.Start(REXInterfaceType.Revit, out again, ui, false);
            Host.AutoOk.Disarm();
            Assert.Same(road, reopened.ExtensionRevit.Data.Road);
            Assert.NotSame(extension.Road, reopened.Road);
            Assert.Equal(extension.Road.GetRoadCenterPoint(120).Z.Value, reopened.Road.GetRoadCenterPoint(120).Z.Value, 6);
            SampleBridge readBack = Assert.IsType<SampleBridge>(reopened.Bridge);
            Assert.Equal(bridge.GetElements().Select(e => e.GetType().Name + "@" + e.Station), readBack.GetElements().Select(e => e.GetType().Name + "@" + e.Station));
            Assert.Equal(bridge.GetElements().Select(e => e.Name), readBack.GetElements().Select(e => e.Name)); // the barriers' sides survive
            Assert.Equal(3, readBack.Bearings.Count);
            Assert.Equal(bridge.RevitIds, readBack.RevitIds);

            // the data stored on the deck's instance, read back: the id of the road instance
            reopened.ExtensionRevit.Data.Host = instances.Single(i => i.Id.IntegerValue == bridge.Decks[0].RevitId);
            reopened.Data.RoadHostId = "";
            Assert.True(reopened.ExtensionRevit.Data.Deserialize(BDataSerializationType.BridgeElements));
            Assert.Equal(road.Id.IntegerValue.ToString(), reopened.Data.RoadHostId);
        }

        // Objects stored on an instance in the BIM host (as a family's data on its family): the
        // program's own is read back, and a type the program does not store (a file's info) is refused.
        [Fact]
        public void ObjectsStoredOnAnInstanceLoadAndOthersAreRefused()
        {
            Autodesk.Revit.ApplicationServices.Application host = new Autodesk.Revit.ApplicationServices.Application { VersionBuild = "20110309_2315" };
            Autodesk.Revit.DB.Document project = new Autodesk.Revit.DB.Document(host, "Project", false);
            Autodesk.Revit.UI.UIApplication ui = new Autodesk.Revit.UI.UIApplication(host) { ActiveUIDocument = new Autodesk.Revit.UI.UIDocument(project) };
            Autodesk.Revit.DB.Transaction command = new Autodesk.Revit.DB.Transaction(project, "Bridge");
            command.Start();
            BridgeApplication app;
            BridgeExtension extension = BridgeApplication.Start(REXInterfaceType.Revit, out app, ui, true, true);
            Assert.True(extension.Factory.Create(extension.Road), "road created");
            Autodesk.Revit.DB.FamilyInstance road = extension.ExtensionRevit.Data.Road;
            ISerializable other;

            Assert.True(extension.Data.SerializeOther(road, new BSerializable<string>("REX.Bridge")));
            extension.Data.DeserializeOther(road, out other);
            Assert.Equal("REX.Bridge", Assert.IsType<BSerializable<string>>(other).Data);

            Assert.True(extension.Data.SerializeOther(road, new FileInfo("stored.txt")));
            extension.Data.DeserializeOther(road, out other);
            Assert.Null(other);
            command.Commit();

            // and so for an object stored inside a bridge's element (as its bearings)
            SerializationInfo info = new SerializationInfo(typeof(BBearings), new FormatterConverter());
            BEx.Serialize(info, new StreamingContext(), "Bearings", new FileInfo("stored.txt"));
            Assert.Throws<SerializationException>(() => BEx.Deserialize(info, new StreamingContext(), "Bearings"));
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
        public void ScreensOpenWithTheBridgeAndRoadLoaded()
        {
            BridgeExtension extension = BridgeApplication.Start(REXInterfaceType.Common);
            SampleBridge bridge = (SampleBridge)extension.Bridge;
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

        // An images panel shown with one image, then given a second: the main image moves below the strip of thumbnails.
        [Fact]
        public void ImagesPanelGivenASecondImageDrawsTheMainImageBelowTheThumbnails()
        {
            using (Bitmap red = new Bitmap(280, 280))
            using (Bitmap blue = new Bitmap(280, 280))
            using (var panel = new REX.Bridges.Common.Resources.Dialogs.Common.BImagesPanel { Size = new Size(300, 300), BackColor = Color.White })
            using (Bitmap screen = new Bitmap(300, 300))
            {
                using (Graphics g = Graphics.FromImage(red)) g.Clear(Color.Red);
                using (Graphics g = Graphics.FromImage(blue)) g.Clear(Color.Blue);
                panel.Add(red);
                panel.DrawToBitmap(screen, new Rectangle(0, 0, 300, 300));
                Assert.Equal(Color.Red.ToArgb(), screen.GetPixel(250, 50).ToArgb());

                panel.Add(blue);
                panel.DrawToBitmap(screen, new Rectangle(0, 0, 300, 300));
                // the strip: two thumbnails from the left, nothing after them; the main image below it, scaled to the rest
                Assert.Equal(Color.Blue.ToArgb(), screen.GetPixel(150, 50).ToArgb());
                Assert.Equal(Color.White.ToArgb(), screen.GetPixel(250, 50).ToArgb());
                Assert.Equal(Color.Red.ToArgb(), screen.GetPixel(150, 200).ToArgb());
            }
        }

        [Fact]
        public void ARoadFileThatIsNotThereEndsTheStartWithTheModulesMessage()
        {
            string file = BridgeExtension.RoadFile;
            BridgeExtension.RoadFile = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".xml");
            try
            {
                // 006 records its error (its box answered by the host) and the extension is not created
                BridgeApplication app;
                Assert.Null(BridgeApplication.Start(REXInterfaceType.Common, out app, null));
                List<REXError> errors = ((Autodesk.REX.Core.REXEngineErrors)app.GetExtension().System.Errors).Items;
                Assert.Contains(errors, e => e.Level == REXErrorLevel.Error && !string.IsNullOrEmpty(e.Message));
            }
            finally
            {
                BridgeExtension.RoadFile = file;
            }
        }

        // The civil host's start on a corridor whose axis turns left (its arc written clockwise=0, about 8140,5770,
        // radius 250, from 90 degrees): 40 m into the arc the axis is 0.16 rad further on.
        [Fact]
        public void CivilCorridorOnALeftArcRunsRoundTheArc()
        {
            string path = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName() + ".model");
            File.WriteAllLines(path, new[] { "alignment Axis start=1200", "line L1 from=8240,6020 to=8140,6020",
                "arc A1 from=8140,6020 to=7890,5770 center=8140,5770 clockwise=0", "profile Grade pvis=1200,100,1700,110",
                "corridor Ring alignment=Axis profile=Grade from=1200 to=1600 stations=1200,1300,1340 code=ETW left=-6,-0.12 right=6,-0.12" });
            TextWriter console = Console.Out;
            StringWriter printed = new StringWriter();
            Console.SetOut(printed);
            try { Assert.Equal(0, CivilHost.Run(ModelFile.Read(path), typeof(REX.Bridges.Common.Extension.Civil3D.CivilRoadBuilder), new string[0])); }
            finally { Console.SetOut(console); File.Delete(path); }
            Assert.Contains("station 1340: axis 8100.17,6016.807,", printed.ToString());
        }
    

        // Girders between the sample's abutments: the girder type view and a girder set list their dimensions.
        [Fact]
        public void GirderTypeViewAndGirderSetListTheirDimensions()
        {
            SampleBridge bridge = (SampleBridge)BridgeApplication.Start(REXInterfaceType.Common).Bridge;

            BGirdersTypeView view = new BGirdersTypeView(bridge);
            Assert.Contains(view.Parameters, p => p.BridgeName == "TopHeight" && p.Text == REX.Bridges.Common.Resources.Strings.Bridge.BParameterName_TopFlangeHeight);

            BGirderSet girders = new BGirderSet(bridge.Abutments[0], bridge.Abutments[1], 3);
            Assert.Equal(new[] { "TopWidth", "CenterWidth", "Height", "TopHeight", "BottomWidth", "BottomHeight", "TopSlopeHeight", "BottomSlopeHeight" },
                girders.Parameters.Select(p => p.BridgeName).SkipWhile(n => n != "TopWidth").Take(8));
        }

        // A one-bent bearing group on the sample's pier (road 6 m either side, outer offsets 1.2 m, 4 bearings 3.2 m apart)
        // turned from one set into two, back, and into two again.
        [Fact]
        public void BearingGroupIsDividedIntoTwoSetsAndJoinedAgain()
        {
            SampleBridge bridge = (SampleBridge)BridgeApplication.Start(REXInterfaceType.Common).Bridge;
            BOneBentBearingGroup group = new BOneBentBearingGroup(bridge, bridge.Piers[0], BElementSetCount.One);
            Assert.Equal(new[] { 4.8, 1.6, -1.6, -4.8 }, group.CenterBearingSet.Elements.Select(b => Math.Round(b.SideOffset, 3)));

            // two sets: the four bearings shared out, each set on its own half of the road
            group.BearingSetCount = BElementSetCount.Two;
            Assert.Equal(BElementSide.Left, group.LeftBearingSet.Side);
            Assert.Equal(BElementSide.Right, group.RightBearingSet.Side);
            Assert.Equal(4, group.LeftBearingSet.NOfElements + group.RightBearingSet.NOfElements);
            Assert.Equal(1.6, group.LeftBearingSet.RightmostElementOffset, 3);
            Assert.True(group.LeftBearingSet.Elements.All(b => b.SideOffset > 0), string.Join(",", group.LeftBearingSet.Elements.Select(b => b.SideOffset)));
            Assert.Equal(new[] { -1.6, -4.8 }, group.RightBearingSet.Elements.Select(b => Math.Round(b.SideOffset, 3)));

            // one set again: the four bearings across the road as before
            group.BearingSetCount = BElementSetCount.One;
            Assert.Null(group.RightBearingSet);
            Assert.Equal(4, group.CenterBearingSet.NOfElements);

            // two sets again: shared out as the first time
            group.BearingSetCount = BElementSetCount.Two;
            Assert.Equal(new[] { 4.8, 1.6 }, group.LeftBearingSet.Elements.Select(b => Math.Round(b.SideOffset, 3)));
            Assert.Equal(new[] { -1.6, -4.8 }, group.RightBearingSet.Elements.Select(b => Math.Round(b.SideOffset, 3)));
        }

        // The same group saved and loaded: its four pedestals keep their numbers, and so their names.
        [Fact]
        public void BearingGroupSavedAndLoadedKeepsItsPedestalsNumbered()
        {
            SampleBridge bridge = (SampleBridge)BridgeApplication.Start(REXInterfaceType.Common).Bridge;
            BOneBentBearingGroup group = new BOneBentBearingGroup(bridge, bridge.Piers[0], BElementSetCount.One);
            string[] names = group.CenterBearingPedestalSet.Elements.Select(p => p.Name).ToArray();
            Assert.Equal(4, names.Distinct().Count());

            BOneBentBearingGroup loaded = SavedAndLoaded(group, bridge.Piers[0]);
            Assert.Equal(new[] { 0, 1, 2, 3 }, loaded.CenterBearingPedestalSet.Elements.Select(p => p.Index));
            Assert.Equal(names, loaded.CenterBearingPedestalSet.Elements.Select(p => p.Name));
            Assert.Equal(group.CenterBearingSet.Elements.Select(b => b.Name), loaded.CenterBearingSet.Elements.Select(b => b.Name));
        }

        // A bearing set of the sample's pier saved and loaded: its bearings and pedestals keep their numbers, and so their names.
        [Fact]
        public void BearingSetSavedAndLoadedKeepsItsBearingsAndPedestalsNumbered()
        {
            SampleBridge bridge = (SampleBridge)BridgeApplication.Start(REXInterfaceType.Common).Bridge;
            bridge.CalculateBridge();
            BBearingSet set = bridge.Piers[0].GetBearings().GetBearingSets().First();
            Assert.True(set.GetBearings().Count > 1, "bearings: " + set.GetBearings().Count);
            BBearingSet loaded = SavedAndLoaded(set, bridge.Piers[0]);
            Assert.Equal(set.GetBearings().Select(b => b.Name), loaded.GetBearings().Select(b => b.Name));
            Assert.Equal(set.GetBearingPedestals().Select(p => p.Name), loaded.GetBearingPedestals().Select(p => p.Name));
        }

        // A bearing of the sample's pier that has lost its support (as after a load that did not find it) is saved and loaded without one.
        [Fact]
        public void BearingWithoutItsSupportIsSavedAndLoadedWithoutOne()
        {
            SampleBridge bridge = (SampleBridge)BridgeApplication.Start(REXInterfaceType.Common).Bridge;
            BBearing2 bearing = new BBearing2(bridge, bridge.Piers[0], 0);
            bearing.Support = null;
            Assert.Null(SavedAndLoaded(bearing, bridge.Piers[0]).Support);
        }

        // A bearing set of the sample's pier loaded into another bridge, which has not its pier, is saved and loaded there again without a support.
        [Fact]
        public void BearingSetLoadedWithoutItsSupportIsSavedAgain()
        {
            SampleBridge bridge = (SampleBridge)BridgeApplication.Start(REXInterfaceType.Common).Bridge;
            SampleBridge other = (SampleBridge)BridgeApplication.Start(REXInterfaceType.Common).Bridge;
            BBearingSet2 loaded = SavedAndLoaded(new BBearingSet2(bridge.Piers[0], BElementSide.Both, 3, 0), other.Piers[0]);
            Assert.Null(loaded.Support);
            Assert.Null(SavedAndLoaded(loaded, other.Piers[0]).Support);
        }

        // A girder between the sample's abutments loaded into another bridge, which has not its abutments, is saved and loaded there again without its supports.
        [Fact]
        public void GirderLoadedWithoutItsSupportsIsSavedAgain()
        {
            SampleBridge bridge = (SampleBridge)BridgeApplication.Start(REXInterfaceType.Common).Bridge;
            SampleBridge other = (SampleBridge)BridgeApplication.Start(REXInterfaceType.Common).Bridge;
            BGirder loaded = SavedAndLoaded(new BGirder(bridge, bridge.Abutments[0], bridge.Abutments[1]), other.Abutments[0]);
            Assert.Null(loaded.FrontSupport);
            Assert.Null(SavedAndLoaded(loaded, other.Abutments[0]).BackSupport);
        }

        // A list-only combo box of the tool with its second item chosen still shows that item's text when its items are refreshed.
        [Fact]
        public void ComboBoxKeepsItsTextWhenItsItemsAreRefreshed()
        {
            BridgeExtension extension = BridgeApplication.Start(REXInterfaceType.Common);
            using (REX.Bridges.Common.Resources.Dialogs.Common.BComboBox box = new REX.Bridges.Common.Resources.Dialogs.Common.BComboBox())
            {
                box.Extension = extension;
                box.Items.AddRange(new object[] { "North", "South" });
                box.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
                box.SelectedIndex = 1;
                typeof(System.Windows.Forms.ComboBox).GetMethod("RefreshItems", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(box, null);
                Assert.Equal("South", box.Text);
                Assert.Equal(2, box.Items.Count);
            }
        }

        // A bridge extension in its own plug-in folder (in the folder two above the library's) whose assembly is named
        // otherwise than the folder is loaded from the folder's file.
        [Fact]
        public void BridgeExtensionNamedOtherwiseThanItsFolderIsLoadedFromItsFile()
        {
            string folder = Path.Combine(Path.GetDirectoryName(Path.GetDirectoryName(Path.GetDirectoryName(typeof(BEnvironment).Assembly.Location))), "RoadBridge");
            Directory.CreateDirectory(folder);
            try
            {
                System.Reflection.Emit.AssemblyBuilder extension = AppDomain.CurrentDomain.DefineDynamicAssembly(new System.Reflection.AssemblyName("RoadBridgeExtension"), System.Reflection.Emit.AssemblyBuilderAccess.Save, folder);
                extension.SetCustomAttribute(new System.Reflection.Emit.CustomAttributeBuilder(typeof(BridgeClassAttribute).GetConstructor(new[] { typeof(Type) }), new object[] { typeof(BBridge) }));
                extension.DefineDynamicModule("RoadBridge.dll", "RoadBridge.dll");
                extension.Save("RoadBridge.dll");

                BEnvironment.LoabrinoZaAssemblies();
                Assert.Contains(AppDomain.CurrentDomain.GetAssemblies(), a => a.GetName().Name == "RoadBridgeExtension" && !a.IsDynamic && a.Location == Path.Combine(folder, "RoadBridge.dll"));
            }
            finally { Directory.Delete(folder, true); }
        }

        /// <summary>An object of a support saved and loaded by the binary formatter, in the support's context, as the bridge's data holds it.</summary>
        private static T SavedAndLoaded<T>(T saved, BElement support)
        {
            System.Runtime.Serialization.Formatters.Binary.BinaryFormatter formatter = new System.Runtime.Serialization.Formatters.Binary.BinaryFormatter(null, support.NewStreamingContext());
            using (MemoryStream stream = new MemoryStream())
            {
                formatter.Serialize(stream, saved);
                stream.Position = 0;
                formatter.Context = support.NewStreamingContext();
                return (T)formatter.Deserialize(stream);
            }
        }

        // A new bearing set's pedestal width is its pedestals' width, both halves (0.7 m each by default).
        [Fact]
        public void BearingSetStartsWithTheFullPedestalWidth()
        {
            SampleBridge bridge = (SampleBridge)BridgeApplication.Start(REXInterfaceType.Common).Bridge;
            BBearingSet set = new BBearingSet(bridge.Piers[0], BElementSide.Both);
            Assert.Equal(BDefaultValue.Bridge.BBearingPedestal.DefaultBearingPedestalWidth1 + BDefaultValue.Bridge.BBearingPedestal.DefaultBearingPedestalWidth2, set.BearingPedestalWidth, 6);
        }
    }
}
