/*
 * Reads LandXML text written to temporary files and checks the project it gives: the road's name,
 * its alignment's elements and positions, a refused trim, refitting the axis when a grade is added
 * or deleted, cross-section edges, and the topology profile. ReadFrom100 builds a new project from
 * RoadFrom100 on each call, so a test that changes an alignment part reads the file again before
 * its next case. The assertions take the second number of each coordinate pair as X and the first
 * as Y, and FromArcCentre relies on that order.
 */
using System;
using System.Collections.Generic;
using System.IO;
using Autodesk.REX.Common;
using RoadDataModel;
using RoadDataModel.Common;
using RoadDataModel.Curves.Horizontal;
using RoadDataModel.Resources.Strings;
using RoadDataModel.Road;
using Host;
using Xunit;

namespace REX.Tests
{
    // 019: a LandXML file read into a project: its road, its alignment's elements, positions at stations.
    public class LandXmlTests
    {
        /// <summary>
        /// A straight of 100 m, then a quarter circle of radius 50 (50 × π / 2 = 78.5398), from
        /// station 0. Along the straight only the second number changes, 500 to 600, and the test
        /// below reads that change as X.
        /// </summary>
        private const string Road = @"<?xml version=""1.0""?>
<LandXML xmlns=""http://www.landxml.org/schema/LandXML-1.2"" version=""1.2"">
  <Units><Metric linearUnit=""meter"" areaUnit=""squareMeter"" volumeUnit=""cubicMeter"" angularUnit=""radians"" directionUnit=""radians""/></Units>
  <Alignments name=""Ring road"">
    <Alignment name=""Axis"" length=""178.5398"" staStart=""0"">
      <CoordGeom>
        <Line length=""100""><Start>1000 500</Start><End>1000 600</End></Line>
        <Curve rot=""ccw"" length=""78.5398"" radius=""50""><Start>1000 600</Start><Center>1050 600</Center><End>1050 650</End></Curve>
      </CoordGeom>
    </Alignment>
  </Alignments>
</LandXML>";

        [Fact]
        public void RoadIsReadWithItsAlignmentAndStations()
        {
            string file = Path.GetTempFileName();
            File.WriteAllText(file, Road);
            REXContext context;
            // The parser gets the extension of a newly started fixture application; the context
            // handed out is not used again.
            LandXMLParser parser = new LandXMLParser(FixtureApplication.Start(out context).GetExtension());
            LandXMLProject project = new LandXMLProject();

            Assert.True(parser.LoadRoadFromXML(file, ref project, new List<string>()));
            // Deleted once the load has returned and before the other assertions, so a failing
            // assertion does not leave the temporary file behind.
            File.Delete(file);
            Assert.Empty(parser.Errors);
            Alignment axis = project.Roads[0].Alignments[0];
            Assert.Equal("Ring road", project.Roads[0].Name);
            Assert.Equal(178.5398, axis.Length, 4);
            Assert.IsType<HorizontalLine>(axis.HorizontalProfile[0]);
            Assert.IsType<HorizontalArc>(axis.HorizontalProfile[1]);

            SpaceXYZ start = axis.GetPointAtLength(0), onLine = axis.GetPointAtLength(60), end = axis.GetPointAtLength(178.5398);
            Assert.Equal(60, onLine.X - start.X, 4);
            Assert.Equal(0, onLine.Y - start.Y, 4);
            // From start to end, X moves 650 − 500 = 150 and Y moves 1050 − 1000 = 50; three
            // decimals allow for the rounded arc length.
            Assert.Equal(150, end.X - start.X, 3);
            Assert.Equal(50, end.Y - start.Y, 3);
        }

        [Fact]
        public void AReversedTrimIsRefused()
        {
            // from station 250 back to 150
            List<UserMessage> errors = new List<UserMessage>();
            // Validation returns false and puts ER_StartLargerThanEnd in the first message list it
            // is given.
            Assert.False(ReadFrom100().ValidateAlignmentPart(new TrimDescriptor(0, 0, 250, 150, null), errors, new List<UserMessage>()));
            Assert.Contains(errors, e => e.Message == Texts.ER_StartLargerThanEnd);
        }

        // From station 100: a straight of 100 m along +X, then an arc of radius 200 turning left; its profile has two grades, 100..250 and 250..304.72.
        private const string RoadFrom100 = @"<?xml version=""1.0""?>
<LandXML xmlns=""http://www.landxml.org/schema/LandXML-1.2"" version=""1.2"">
  <Units><Metric linearUnit=""meter"" areaUnit=""squareMeter"" volumeUnit=""cubicMeter"" angularUnit=""radians"" directionUnit=""radians""/></Units>
  <Alignments name=""Bypass"">
    <Alignment name=""Axis"" length=""204.7198"" staStart=""100"">
      <CoordGeom>
        <Line length=""100""><Start>500 1000</Start><End>500 1100</End></Line>
        <Curve rot=""ccw"" length=""104.7198"" radius=""200""><Start>500 1100</Start><Center>700 1100</Center><End>526.7949 1200</End></Curve>
      </CoordGeom>
      <Profile name=""Design"">
        <ProfAlign name=""Grade""><PVI>100 100</PVI><PVI>250 103</PVI><PVI>304.7198 104.0944</PVI></ProfAlign>
      </Profile>
      <CrossSects name=""Typical"">
        <CrossSect sta=""100"" name=""Start""><DesignCrossSectSurf name=""Top""><CrossSectPnt code=""ETW"" side=""left"">-6 -0.02</CrossSectPnt><CrossSectPnt code=""ETW"" side=""right"">6 -0.02</CrossSectPnt></DesignCrossSectSurf></CrossSect>
        <CrossSect sta=""304.7198"" name=""End""><DesignCrossSectSurf name=""Top""><CrossSectPnt code=""ETW"" side=""left"">-6 -0.02</CrossSectPnt><CrossSectPnt code=""ETW"" side=""right"">6 -0.02</CrossSectPnt></DesignCrossSectSurf></CrossSect>
      </CrossSects>
    </Alignment>
  </Alignments>
</LandXML>";

        [Fact]
        public void AddingOrDeletingAGradeRefitsTheAxisFromItsStartStation()
        {
            // a grade added after the last: the arc runs on to the profile's new end
            AlignmentPart part = ReadFrom100().SelectedAlignmentParts[0];
            part.AddVerticalElement();
            // 359.4396 is the old end, 304.7198, plus 54.7198, which is the length of the last
            // grade from 250 to 304.7198. The added grade is expected to be as long as the one
            // before it, and the arc's end moves with it.
            Assert.Equal(359.4396, part.End, 3);
            Assert.Equal(part.Start + part.Length, part.End, 6);
            Assert.Equal(part.End, part.HorizontalProfile[1].EndLength, 6);

            // the last grade deleted: the axis ends with the profile at 250, 50 m into the arc
            part = ReadFrom100().SelectedAlignmentParts[0];
            part.DeleteVerticalElement();
            Assert.Equal(250, part.End, 6);
            Assert.Equal(2, part.HorizontalProfile.Count);
            // The arc starts at station 200, after the 100 m straight, so ending at 250 leaves 50
            // m of it. The point asked for at 240 must still lie on the arc, 200 from its centre.
            Assert.Equal(50, part.HorizontalProfile[1].Length, 3);
            Assert.Equal(200, FromArcCentre(part.GetPointAtLength(240)), 3);
        }

        [Fact]
        public void ARoadPartOfOneCrossSectionHasItsEdgesEitherSide()
        {
            // the part's only section lies 50 m into the arc, which turns left: its left edge on the centre's side
            RoadPart road = ReadFrom100().SelectedRoadParts[0];
            // The arguments are station 250, left and right offsets of 6, left and right slopes of
            // 2, and a last 0; this is the order the width test in RoadGeometryTests checks. The
            // radius 200 minus 6 gives 194 on the left, and plus 6 gives 206 on the right.
            road.FullCrossSections = new CrossSectionCollection { new CrossSection(250, 6, 6, 2, 2, 0) };
            road.PrepareCrossSections();
            Assert.Equal(194, FromArcCentre(road.FullCrossSections[0].LeftPoint), 2);
            Assert.Equal(206, FromArcCentre(road.FullCrossSections[0].RightPoint), 2);
        }

        [Fact]
        public void ARoadPartMovedWithoutAnElevationKeepsItsTopologyProfile()
        {
            // the design grades taken as the topology profile too; the part moved by a point that has no Z
            AlignmentPart part = ReadFrom100().SelectedAlignmentParts[0];
            // Makes group 0, profile 0 the topology profile, and the two indexes set next select
            // that same pair for the road part.
            part.DefineTopologyProfile(0, 0);
            part.TopologyGroupIndex = 0;
            part.TopologyProfileIndex = 0;
            RoadPart road = new RoadPart(part, new SpaceXYZ(0, 0));
            Assert.NotNull(road.TopologyProfile);
            Assert.Equal(part.TopologyProfile.Count, road.TopologyProfile.Count);
            // The first grade ends at the PVI of station 250, elevation 103. A move point with no
            // Z must leave that elevation unchanged.
            Assert.Equal(103, road.TopologyProfile[0].EndPoint.Y, 3);
        }

        private static double FromArcCentre(SpaceXYZ point)
        {
            // The file gives the arc's centre as 700 1100, which the alignment holds as X 1100, Y
            // 700.
            return Math.Sqrt(Math.Pow(point.X - 1100, 2) + Math.Pow(point.Y - 700, 2));
        }

        private static LandXMLProject ReadFrom100()
        {
            string file = Path.GetTempFileName();
            File.WriteAllText(file, RoadFrom100);
            REXContext context;
            LandXMLProject project;
            List<UserMessage> errors = new List<UserMessage>();
            BridgeHost.ReadRoad(FixtureApplication.Start(out context).GetExtension(), file, out project, errors);
            File.Delete(file);
            // Any message from reading fails the test here, so callers can take the project as
            // completely read.
            Assert.Empty(errors);
            return project;
        }
    }
}
