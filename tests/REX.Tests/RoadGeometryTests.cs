/*
 * Builds small horizontal alignments, a clothoid, plan lines and cross-section lists in code, then
 * checks the positions, tangents, intersections and widths they give. LineThenArc is a 100 m
 * straight along +X followed by a quarter circle of radius 100 turning left. Its total length is
 * 100 + 50π, which puts station 150 at 0.5 rad into the arc. NewClothoid works out a spiral's end
 * point and tangent point from series.
 */
using System;
using REX.Bridges.Common;
using REX.Bridges.Common.Geometry;
using RoadDataModel.Common;
using RoadDataModel.Curves.Horizontal;
using RoadDataModel.Road;
using Xunit;

namespace REX.Tests
{
    // 019: an alignment of a straight and an arc gives the position and tangent at a station.
    public class RoadGeometryTests
    {
        private static AlignmentPart LineThenArc()
        {
            AlignmentPart part = new AlignmentPart(0, 100 + 50 * Math.PI);
            part.HorizontalProfile.Add(new HorizontalLine(new SpaceXYZ(0, 0), new SpaceXYZ(100, 0), 0));
            // The arguments are start, end, a length of 50π and a radius of 100. The centre is set
            // separately, at (100, 100), so the arc bends towards +Y.
            HorizontalArc arc = new HorizontalArc(new SpaceXYZ(100, 0), new SpaceXYZ(200, 100), 50 * Math.PI, 100);
            arc.Center = new SpaceXYZ(100, 100);
            part.HorizontalProfile.Add(arc);
            return part;
        }

        [Fact]
        public void StationsGivePositionsOnEachElement()
        {
            AlignmentPart part = LineThenArc();
            SpaceXYZ onLine = part.GetPointAtLength(50);
            Assert.Equal(50, onLine.X, 6);
            Assert.Equal(0, onLine.Y, 6);
            Assert.IsType<HorizontalLine>(onLine.HorizontalSegment);

            SpaceXYZ onArc = part.GetPointAtLength(150);
            // 50 m along a radius of 100 is 0.5 rad, so X = 100 + 100 sin 0.5 ≈ 147.94 and Y = 100
            // − 100 cos 0.5 ≈ 12.24.
            Assert.Equal(100 + 100 * Math.Sin(0.5), onArc.X, 4);
            Assert.Equal(100 - 100 * Math.Cos(0.5), onArc.Y, 4);
            Assert.IsType<HorizontalArc>(onArc.HorizontalSegment);

            // the tangent line a*x + b*y + c = 0 passes through the point, along the travel direction
            double[] t = onArc.HorizontalSegment.GetTangentParameters(onArc);
            Assert.Equal(0, t[0] * onArc.X + t[1] * onArc.Y + t[2], 3);
            // Atan2(−a, b) is the angle of the direction (b, −a) along the line. It must equal the
            // heading after a 0.5 rad left turn from +X.
            Assert.Equal(Math.Atan2(Math.Sin(0.5), Math.Cos(0.5)), Math.Atan2(-t[0], t[1]), 6);
        }

        [Fact]
        public void ClothoidRunsFromStraightIntoItsRadius()
        {
            Clothoid spiral = NewClothoid();
            // Near the start, y ≈ l³ / (6 R L) = 25³ / 30000 ≈ 0.5208, and x stays just short of
            // 25.
            SpaceXYZ middle = spiral.GetCenterCoordinates(25);
            Assert.Equal(24.9902, middle.X, 3);
            Assert.Equal(0.5207, middle.Y, 3);
            Assert.Equal(spiral.EndPoint.X, spiral.GetCenterCoordinates(50).X, 6);
            // A length beyond the spiral's 50 m gives no point.
            Assert.Null(spiral.GetCenterCoordinates(60));
        }

        [Fact]
        public void ACrossSectionLineMeetsAnOutlineEdgeAlongY()
        {
            // 006: an element's outline edge along Y (x = 5, y 0..10) and cross-section lines in plan
            BLine edge = new BLine(new BXyz(5, 0, 0), new BXyz(5, 10, 0));
            Assert.True(edge.IntersectsHorizontal(new BLine(new BXyz(0, 4, 0), new BXyz(10, 4, 0))), "across the edge");
            Assert.True(edge.IntersectsHorizontal(new BLine(new BXyz(0, -1, 0), new BXyz(10, 9, 0))), "skewed, at y = 4 on the edge");
            Assert.False(edge.IntersectsHorizontal(new BLine(new BXyz(0, 4, 0), new BXyz(10, 40, 0))), "skewed, at y = 22 past the edge");
            Assert.False(edge.IntersectsHorizontal(new BLine(new BXyz(0, 12, 0), new BXyz(10, 12, 0))), "beyond the edge's end");
            // the mirror: the edge along X, the line along Y
            Assert.True(new BLine(new BXyz(0, 5, 0), new BXyz(10, 5, 0)).IntersectsHorizontal(new BLine(new BXyz(4, 0, 0), new BXyz(4, 10, 0))), "mirror");
        }

        [Fact]
        public void ASectionAtAStationOfTheListTakesThatSectionsWidthsAndSlopes()
        {
            // 019: the list's section at station 100 alone, then with one after it
            CrossSectionCollection sections = new CrossSectionCollection { new CrossSection(100, 5, 7, 3, 1, 0) };
            for (int count = 1; count <= 2; count++)
            {
                // On the first pass the list holds only station 100. The second pass adds station
                // 200, and the section at 100 must still take 5, 7, 3, 1 rather than values from
                // the later section.
                CrossSection section = new CrossSection { Sta = 100 };
                section.SetAppropriateWidthAndSlopes(sections);
                Assert.Equal(new[] { 5.0, 7, 3, 1 }, new[] { section.LeftOffset, section.RightOffset, section.LeftSlope, section.RightSlope });
                sections.Add(new CrossSection(200, 6, 6, 2, 2, 0));
            }
        }

        private static Clothoid NewClothoid()
        {
            // straight into radius 100 over 50 m, turning left from the origin along +X
            double length = 50, radius = 100, theta = length * length / (radius * radius);
            double x = length * (1 - theta / 40 + theta * theta / 3456);
            double y = theta * radius / 6 * (1 - theta / 56 + theta * theta / 7040);
            Clothoid spiral = new Clothoid(new SpaceXYZ(0, 0), new SpaceXYZ(x, y), length, 0);
            spiral.RadiusStart = double.PositiveInfinity;
            spiral.RadiusEnd = radius;
            // The tangent point is where the end tangent, at 0.25 rad, meets the X axis: x − y /
            // tan 0.25 ≈ 49.689 − 16.25 ≈ 33.44.
            spiral.PI = new SpaceXYZ(x - y / Math.Tan(length / (2 * radius)), 0);
            return spiral;
        }
    }
}
