using System;
using System.Collections.Generic;
using System.IO;
using Autodesk.REX.Common;
using RoadDataModel;
using RoadDataModel.Common;
using RoadDataModel.Curves.Horizontal;
using RoadDataModel.Road;
using Xunit;

namespace REX.Tests
{
    // 019: a LandXML file read into a project: its road, its alignment's elements, positions at stations.
    public class LandXmlTests
    {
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
            LandXMLParser parser = new LandXMLParser(FixtureApplication.Start(out context).GetExtension());
            LandXMLProject project = new LandXMLProject();

            Assert.True(parser.LoadRoadFromXML(file, ref project, new List<string>()));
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
            Assert.Equal(150, end.X - start.X, 3);
            Assert.Equal(50, end.Y - start.Y, 3);
        }
    }
}
