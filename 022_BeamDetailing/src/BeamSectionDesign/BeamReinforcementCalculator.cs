/*
 * Builds the longitudinal bars and stirrups of a multi-span beam from a cross-section outline, the
 * support layout, and the bar, stirrup, end-section and steel settings, and returns them in a
 * ReinforcementObject. Calculate stores the five parameter sets in fields, then BuildReinforcement
 * orders the outline and makes one or two stirrup section placements depending on the layout mode.
 * It can add an end-section placement, spreads stirrup groups along supports and spans, and
 * finally lays out bars whose X positions come from a ReinforcementPattern and whose limits depend
 * on those placements. SetBarLayout only sorts ready bars and placements into a fresh result.
 * CalculateReinfAreas reads a finished result back and sums bar areas inside top and bottom bands
 * of the outline, using the bar offsets that Calculate left in the fields, so Calculate must have
 * run first.
 */
using System;
using System.Collections.Generic;
using REX.Common.Geometry;
using REX.Reinforcement.ReinfAreas.CalculationPoints;
using CoordinateArrays;
using BarGroups;
using BarLists;
using BarModels;
using ExportItems;
using ExportModels;
using GeometryModels;
using HookModels;
using ShrinkageModels;
using StirrupModels;
using DesignModes;
using RebarSpans;

namespace BeamSectionDesign
{
    using PlacementModels;
    /// <summary>
    /// One instance keeps the inputs and output of a run in instance fields. The coordinate helper,
    /// the vector helper and the solver are static, so every instance shares them.
    /// </summary>
    internal class BeamReinforcementCalculator
    {
        /// <summary>
        /// Holds the outline, the edge numbers of the top and bottom sides, the grouping corners
        /// and the support positions and widths. ReverseContour rewrites the outline, corners and
        /// side numbers in place during a run.
        /// </summary>
        private GeometryParams geometry;
        /// <summary>
        /// Holds the stirrup bar record, cover, layout mode and zone spacings. The support-zone
        /// spacings are read from the members vz and xqS5aOyWg as they stand.
        /// </summary>
        private StirrupParameters stirrupParams;
        /// <summary>
        /// Per-span and per-group bar indexes, counts and end offsets. CalculateReinfAreas reads
        /// the offsets from here too, so they must still match the result passed to it.
        /// </summary>
        private BarParameters barParams;
        /// <summary>
        /// End-section switches and bar records. EndSectionOn and SingleLayer together decide
        /// whether an extra stirrup placement is made and later trimmed.
        /// </summary>
        private ShrinkageParams shrinkageParams;
        /// <summary>
        /// Table of bar records, indexed by the record numbers held in the other parameter sets.
        /// Each record gives a diameter, bend diameters, hook angles and hook lengths.
        /// </summary>
        private SteelParameters steel;
        /// <summary>
        /// The object being filled. Calculate and SetBarLayout each replace it with a new one, and
        /// every build step writes into it.
        /// </summary>
        private ReinforcementObject result;
        /// <summary>
        /// Reads and writes points in flat double arrays, three values per point, with 1-based
        /// point indexes throughout this class.
        /// </summary>
        private static CoordinateArrayHelper coords;
        private static Geometry.AngleMath vectors;
        private static ReinforcementSolver solver;
        /// <summary>
        /// Scratch builders. Each use replaces the previous object, and only the result taken from
        /// it right away is kept.
        /// </summary>
        private SectionPolygon sectionPolygon;
        private ContourSegments contourSegments;
        private RebarSegmentBuilder segmentBuilder;

        /// <summary>
        /// Creates the three shared helpers once, before any instance method can use them.
        /// </summary>
        static BeamReinforcementCalculator()
        {
            coords = new CoordinateArrayHelper();
            vectors = new Geometry.AngleMath();
            solver = new ReinforcementSolver();
        }

        /// <summary>
        /// Runs a full build. The parameter sets must be stored before BuildReinforcement because
        /// every step reads them from the fields and not from arguments.
        /// </summary>
        public ReinforcementObject Calculate(GeometryParams geometry, StirrupParameters stirrupParams, BarParameters barParams, ShrinkageParams shrinkageParams, SteelParameters steel)
        {
            this.geometry = geometry;
            this.stirrupParams = stirrupParams;
            this.barParams = barParams;
            this.shrinkageParams = shrinkageParams;
            this.steel = steel;

            // A new result per call, so nothing from an earlier run leaks into this one.
            this.result = new ReinforcementObject();
            // The mode is copied into the result so later readers know whether one closed, one
            // open or two contours were built.
            this.result.StirrupLayoutMode = this.stirrupParams.StirrupLayoutMode;

            BuildReinforcement();

            return result;
        }

        /// <summary>
        /// Fills a new result from bars and stirrup data that already exist, with no geometry work.
        /// The parameter fields are left as a previous Calculate set them.
        /// </summary>
        public ReinforcementObject SetBarLayout(List<BarHookData> bars, List<RebarPlacement> placements, List<List<BarGroup>> groups)
        {
            this.result = new ReinforcementObject();

            // Sorting the bars and copying the stirrups are independent, so the order of these two
            // calls does not matter.
            SplitBars(bars);
            SetStirrups(placements, groups);

            return result;
        }

        /// <summary>
        /// Gets its result by building one new ReinfAreaBeam per input area at the same Position.
        /// It then adds the area pi times (d/2) squared of every bar whose straight run contains
        /// the Z value Position + offset and whose X,Y lies in the top or bottom band. Each input
        /// item must be a ReinfAreaBeam, because the cast result is used without a check.
        /// </summary>
        public List<ReinfArea> CalculateReinfAreas(ReinforcementObject reinforcement, GeometryParams geometryParams, List<ReinfArea> areas, double offset, double width)
        {
            var newAreas = new List<ReinfArea>();

            // With a null list no areas are computed and an empty list is returned.
            if (areas != null)
            {
                // Side 2 and side 4 pick two opposite corners of the outline's bounding rectangle
                // as band origins. The width argument sets the band's share of the first edge
                // used.
                double[] top = GetFaceContour(geometryParams, width, 2);
                double[] bottom = GetFaceContour(geometryParams, width, 4);

                // Each area is handled independently. The group loops below reuse firstIndex and
                // secondIndex, which are set again for every group before use.
                for (int index = 0; index < areas.Count; index++)
                {
                    // A non-beam item gives null here, and reading Position from it then throws.
                    var dr = (areas[index] as ReinfAreaBeam);
                    var newDr = new ReinfAreaBeam(dr.Position);

                    // The run tested for each bar is the segment from point firstIndex or
                    // secondIndex to the point nStep after it.
                    int nStep = 1;

                    int secondIndex = 1;
                    int firstIndex = 1;

                    for (int group = 0; group < reinforcement.BottomLayerBars.Length; group++)
                    {
                        // A bottom bar of the first span with a non-zero start offset is built
                        // with a hook leg as point 1 (shift 1 in BuildBars), so its straight run
                        // starts at point 2. Otherwise the run starts at point 1.
                        if (group == 0 && !REXGeomUtilityBase.IsZero(barParams.BottomBarStartOffsets[group]))
                            firstIndex = 2;
                        else
                            firstIndex = 1;

                        // Groups here are the spans of BuildBars. With BarsPerSpan off there is
                        // only group 0.
                        for (int bar = 0; bar < reinforcement.BottomLayerBars[group].Length; bar++)
                        {
                            // BarPoints holds the bar's polyline three values per point. The two
                            // points read here bound its straight run along the beam.
                            var prevPoint = coords.GetPoint(reinforcement.BottomLayerBars[group][bar].BarPoints, firstIndex);
                            var nextPoint = coords.GetPoint(reinforcement.BottomLayerBars[group][bar].BarPoints, firstIndex + nStep);

                            // The test point takes the bar's own X and Y and the area's Z. It lies
                            // on the run only if that Z falls inside the bar's length.
                            double[] reinfLinePoint = new double[] { prevPoint[0], prevPoint[1], newDr.Position + offset };

                            // Bars that do not reach the area's position add nothing to it.
                            if (REXGeomUtilityBase.PointOnLine(prevPoint, nextPoint, reinfLinePoint))
                            {
                                if (REXGeomUtilityBase.InsideObjectXY(top, reinfLinePoint))
                                {
                                    // The same bar can count for both top and bottom if the two
                                    // bands overlap. For example, a bar of diameter 20 adds 314.16
                                    // to each band that holds its point.
                                    newDr.ReinfAlongTop += Math.PI * Math.Pow(reinforcement.BottomLayerBars[group][bar].ShapeDiameter / 2, 2);
                                }
                                if (REXGeomUtilityBase.InsideObjectXY(bottom, reinfLinePoint))
                                {
                                    newDr.ReinfAlongBottom += Math.PI * Math.Pow(reinforcement.BottomLayerBars[group][bar].ShapeDiameter / 2, 2);
                                }
                            }
                        }
                    }

                    // Top bars in BuildBars are stored end first, so a hook at the beam end is
                    // their point 1. That is why only the last group can move the straight run to
                    // point 2.
                    for (int group = 0; group < reinforcement.TopLayerBars.Length; group++)
                    {
                        // This test uses barParams.TopBarEndOffsets.Length while the loop runs over
                        // reinforcement.TopLayerBars. With the single group from SplitBars, the last
                        // group is group 0.
                        if (group == barParams.TopBarEndOffsets.Length - 1 && !REXGeomUtilityBase.IsZero(barParams.TopBarEndOffsets[group]))
                            secondIndex = 2;
                        else
                            secondIndex = 1;

                        for (int bar = 0; bar < reinforcement.TopLayerBars[group].Length; bar++)
                        {
                            // Same run test as for the bottom layer, reading the top bar's
                            // straight run.
                            var prevPoint = coords.GetPoint(reinforcement.TopLayerBars[group][bar].BarPoints, secondIndex);
                            var nextPoint = coords.GetPoint(reinforcement.TopLayerBars[group][bar].BarPoints, secondIndex + nStep);

                            double[] reinfLinePoint = new double[] { prevPoint[0], prevPoint[1], newDr.Position + offset };

                            if (REXGeomUtilityBase.PointOnLine(prevPoint, nextPoint, reinfLinePoint))
                            {
                                if (REXGeomUtilityBase.InsideObjectXY(top, reinfLinePoint))
                                {
                                    newDr.ReinfAlongTop += Math.PI * Math.Pow(reinforcement.TopLayerBars[group][bar].ShapeDiameter / 2, 2);
                                }
                                if (REXGeomUtilityBase.InsideObjectXY(bottom, reinfLinePoint))
                                {
                                    newDr.ReinfAlongBottom += Math.PI * Math.Pow(reinforcement.TopLayerBars[group][bar].ShapeDiameter / 2, 2);
                                }
                            }
                        }
                    }

                    // BuildBars fills AdditionalTopBars from the bottom-face group points and
                    // hooks group 0 when AdditionalBottomBarStartOffsets[0] is positive. That is
                    // why this hook test reads the AdditionalBottomBar offsets.
                    for (int group = 0; group < reinforcement.AdditionalTopBarCounts.Length; group++)
                    {
                        // A hooked group 0 has its hook leg as point 1, so the run starts at point
                        // 2.
                        if (group == 0 && !REXGeomUtilityBase.IsZero(barParams.AdditionalBottomBarStartOffsets[group]))
                            firstIndex = 2;
                        else
                            firstIndex = 1;

                        // AdditionalTopBarCounts holds bar counts per group, not arrays. The loop bound comes from
                        // AdditionalTopBarCounts while the bars come from AdditionalTopBars.
                        for (int bar = 0; bar < reinforcement.AdditionalTopBarCounts[group]; bar++)
                        {
                            // Groups with a count of zero are never read, so their null bar arrays
                            // are not touched.
                            var prevPoint = coords.GetPoint(reinforcement.AdditionalTopBars[group][bar].BarPoints, firstIndex);
                            var nextPoint = coords.GetPoint(reinforcement.AdditionalTopBars[group][bar].BarPoints, firstIndex + nStep);

                            double[] reinfLinePoint = new double[] { prevPoint[0], prevPoint[1], newDr.Position + offset };

                            if (REXGeomUtilityBase.PointOnLine(prevPoint, nextPoint, reinfLinePoint))
                            {
                                if (REXGeomUtilityBase.InsideObjectXY(top, reinfLinePoint))
                                {
                                    newDr.ReinfAlongTop += Math.PI * Math.Pow(reinforcement.AdditionalTopBars[group][bar].ShapeDiameter / 2, 2);
                                }
                                if (REXGeomUtilityBase.InsideObjectXY(bottom, reinfLinePoint))
                                {
                                    newDr.ReinfAlongBottom += Math.PI * Math.Pow(reinforcement.AdditionalTopBars[group][bar].ShapeDiameter / 2, 2);
                                }
                            }
                        }
                    }

                    // AdditionalBottomBarCounts has 2·spanCount+1 entries, so Length/2 equals
                    // spanCount, the last support group. For example, with 2 spans the length is 5
                    // and group 2 is tested.
                    for (int group = 0; group < reinforcement.AdditionalBottomBarCounts.Length; group++)
                    {
                        // In BuildBars the last support group's hook is added as point 3 and the
                        // segment is then reversed. That puts the hook at point 1, so the run
                        // starts at point 2. Group 0's start hook ends up last after the reversal,
                        // and its run starts at point 1.
                        if (group == reinforcement.AdditionalBottomBarCounts.Length / 2 && !REXGeomUtilityBase.IsZero(barParams.AdditionalTopBarEndOffsets[group]))
                            secondIndex = 2;
                        else
                            secondIndex = 1;

                        // The counts come from AdditionalBottomBarCounts and the bars from AdditionalBottomBars. The two
                        // arrays must stay sized together, as BuildBars creates them.
                        for (int bar = 0; bar < reinforcement.AdditionalBottomBarCounts[group]; bar++)
                        {
                            // Entries from spanCount+1 onward are the intermediate groups, which
                            // have no hooks and keep secondIndex 1.
                            var prevPoint = coords.GetPoint(reinforcement.AdditionalBottomBars[group][bar].BarPoints, secondIndex);
                            var nextPoint = coords.GetPoint(reinforcement.AdditionalBottomBars[group][bar].BarPoints, secondIndex + nStep);

                            double[] reinfLinePoint = new double[] { prevPoint[0], prevPoint[1], newDr.Position + offset };

                            if (REXGeomUtilityBase.PointOnLine(prevPoint, nextPoint, reinfLinePoint))
                            {
                                if (REXGeomUtilityBase.InsideObjectXY(top, reinfLinePoint))
                                {
                                    newDr.ReinfAlongTop += Math.PI * Math.Pow(reinforcement.AdditionalBottomBars[group][bar].ShapeDiameter / 2, 2);
                                }
                                if (REXGeomUtilityBase.InsideObjectXY(bottom, reinfLinePoint))
                                {
                                    newDr.ReinfAlongBottom += Math.PI * Math.Pow(reinforcement.AdditionalBottomBars[group][bar].ShapeDiameter / 2, 2);
                                }
                            }
                        }
                    }
                    // One output area per input area, in input order, even when no bar reached it.
                    newAreas.Add(newDr);
                }
            }
            return newAreas;
        }

        /// <summary>
        /// Gets its result by building a four-point band from the outline's bounding box. It
        /// returns null when the box is null.
        /// </summary>
        double[] GetFaceContour(GeometryParams geometryParams, double width, int side)
        {
            double[] faceVertex = null;
            // The box is read as two corner points, and the rectangle below is made from their X
            // and Y.
            double[] box = REXGeomUtilityBase.GetBoundaryBox(geometryParams.outline);
            if (box != null)
            {
                // Twelve values hold the four band vertices.
                faceVertex = new double[12];

                double[] profileContour = new double[12];

                // Rectangle corners in order: (x1,y1), (x1,y2), (x2,y2), (x2,y1), where x1,y1 come
                // from box point 1 and x2,y2 from box point 2.
                coords.SetPoint(profileContour, 1, coords.GetPointX(box, 1), coords.GetPointY(box, 1), coords.GetPointZ(box, 1));
                coords.SetPoint(profileContour, 2, coords.GetPointX(box, 1), coords.GetPointY(box, 2), coords.GetPointZ(box, 1));
                coords.SetPoint(profileContour, 3, coords.GetPointX(box, 2), coords.GetPointY(box, 2), coords.GetPointZ(box, 2));
                coords.SetPoint(profileContour, 4, coords.GetPointX(box, 2), coords.GetPointY(box, 1), coords.GetPointZ(box, 2));

                // With four corners, side % 4 + 1 maps side 2 to corner 3 and side 4 to corner 1.
                // The following corners come from (side+1) and (side+2) wrapped the same way.
                int num = profileContour.Length / 3;
                // For side 2 the first edge runs between corners 3 and 4 and the second between
                // corners 4 and 1. For side 4 they are corners 1–2 and 2–3.
                double[] v1 = coords.GetPoint(profileContour, side % num + 1);
                double[] v2 = coords.GetPoint(profileContour, (side + 1) % num + 1);
                // The edge vector is normalized and later scaled back by its own length times
                // width, which makes the step width times the edge vector.
                double[] direction = vectors.Subtract(v1, v2);
                double[] orth = vectors.Normalize(direction);

                // The band's first vertex is the chosen rectangle corner itself.
                coords.CopyPoint(faceVertex, 1, v1, 1);
                // The second vertex lies along the edge from the first, at width times the edge's
                // length (width is the band's share of the edge).
                coords.CopyPoint(faceVertex, 2, vectors.Add(v1, vectors.Scale(orth, vectors.Magnitude(direction) * width)), 1);

                // The second edge sets how far the band reaches across the section. The full
                // length of that edge is used, with no width factor.
                v1 = coords.GetPoint(profileContour, (side + 1) % num + 1);
                v2 = coords.GetPoint(profileContour, (side + 2) % num + 1);

                direction = vectors.Subtract(v1, v2);
                orth = vectors.Normalize(direction);

                // Vertices 3 and 4 are vertices 2 and 1 moved by the whole second edge, so the
                // band is a parallelogram.
                coords.CopyPoint(faceVertex, 3, vectors.Add(coords.GetPoint(faceVertex, 2), vectors.Scale(orth, vectors.Magnitude(direction))), 1);
                coords.CopyPoint(faceVertex, 4, vectors.Add(coords.GetPoint(faceVertex, 1), vectors.Scale(orth, vectors.Magnitude(direction))), 1);
            }
            return faceVertex;
        }

        /// <summary>
        /// The sign of the second component of each bar's Directions decides the side: positive goes
        /// to the TopLayerBars list and negative to the BottomLayerBars list. Bars where it is exactly zero
        /// are dropped.
        /// </summary>
        void SplitBars(List<BarHookData> bars)
        {
            // Each bar goes to at most one of these lists, depending on the sign of its
            // direction's Y component.
            List<BarHookData> upperBars = new List<BarHookData>();
            List<BarHookData> lowerBars = new List<BarHookData>();

            // With an empty list nothing on the result is set.
            if (bars.Count != 0)
            {
                for (int i = 0; i < bars.Count; i++)
                {
                    if (bars[i].Directions[1] > 0)
                    {
                        upperBars.Add(bars[i]);
                    }
                    else if (bars[i].Directions[1] < 0)
                    {
                        lowerBars.Add(bars[i]);
                    }
                }

                // The counts include only bars that were placed in a list, so bars with a zero Y
                // direction are missing from both counts.
                result.BottomLayerCount = lowerBars.Count;
                result.TopLayerCount = upperBars.Count;

                // There is always exactly one group per layer here, unlike BuildBars which can
                // make one per span.
                result.TopLayerBars = new BarHookData[1][];
                result.BottomLayerBars = new BarHookData[1][];

                // A layer with no bars keeps a null entry at group 0.
                if (upperBars.Count != 0)
                {
                    result.TopLayerBars[0] = new BarHookData[upperBars.Count];

                    for (int j = 0; j < upperBars.Count; j++)
                    {
                        result.TopLayerBars[0][j] = upperBars[j];
                    }
                }
                if (lowerBars.Count != 0)
                {
                    result.BottomLayerBars[0] = new BarHookData[lowerBars.Count];
                    for (int j = 0; j < lowerBars.Count; j++)
                    {
                        result.BottomLayerBars[0][j] = lowerBars[j];
                    }
                }
            }
        }

        void SetStirrups(List<RebarPlacement> placements, List<List<BarGroup>> groups)
        {
            // Stirrups are copied only when there is at least one placement and exactly one group
            // list per placement. Otherwise the result keeps no stirrups.
            if (placements.Count != 0 && placements.Count == groups.Count)
            {
                // Placement references are copied as they are, so the result shares them with the
                // caller's list.
                result.StirrupPlacementCount = placements.Count;
                result.StirrupPlacements = new RebarPlacement[placements.Count];
                result.StirrupZones = new BarGroup[groups.Count][][];

                for (int i = 0; i < placements.Count; i++)
                {
                    result.StirrupPlacements[i] = placements[i];
                }

                for (int i = 0; i < groups.Count; i++)
                {
                    var groupList = groups[i];
                    if (groupList.Count != 0)
                    {
                        // Each group is wrapped in its own one-element array, so
                        // StirrupZones[i][j][0] is the j-th group of placement i. An empty list
                        // leaves StirrupZones[i] null.
                        result.StirrupZones[i] = new BarGroup[groupList.Count][];
                        for (int j = 0; j < groupList.Count; j++)
                        {
                            result.StirrupZones[i][j] = new BarGroup[1];
                            result.StirrupZones[i][j][0] = groupList[j];
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Runs the build steps in a fixed order: outline order, stirrup contours, end section,
        /// stirrup groups, then bars. Each step reads what the previous ones left in result.
        /// </summary>
        void BuildReinforcement()
        {
            // The contour is reversed before any stirrup contour is built, because every builder
            // below reads point order and stored indexes from geometry.outline.
            if (!geometry.outlineInOrder)
            {
                ReverseContour();
            }

            // ClosedStirrup builds one closed contour over the whole outline, and PinStirrup
            // builds one open contour. Every other mode builds two contours from the two grouping
            // corners.
            if (stirrupParams.StirrupLayoutMode == DesignMode.ClosedStirrup) // use only bottom reinforcement
            {
                CreateBottomContour();
            }
            else if (stirrupParams.StirrupLayoutMode == DesignMode.PinStirrup) // use only top reinforcement
            {
                CreateTopContour();
            }
            else // use both reinforcements
            {
                CreateBothContours();
            }
            // The temporary-support section must exist before CreateStirrupGroups runs. That
            // method sizes its loops from result.StirrupPlacementCount, and this call can overwrite the last
            // placement in result.StirrupPlacements.
            if (shrinkageParams.EndSectionOn)
            {
                CreateTemporarySupportSection();
            }

            // Stirrup groups are built before the bars because BuildBars reads the stirrup
            // contours in result.StirrupPlacements for the bar limits. CreateStirrupGroups also trims the
            // extra placement that the end section added.
            CreateStirrupGroups();
            // Separate end-section links are placed only when the end section does not replace the
            // last placement. When it does replace it, CreateStirrupGroups already fills LinkZones
            // from the last placement.
            if (shrinkageParams.EndSectionOn && !shrinkageParams.SingleLayer)
                PlaceEndSectionLinks(); // links check if using end section
            // Bars come last because their limits and positions are read from the stirrup
            // placements made above.
            CreateBars();
        }

        /// <summary>
        /// Builds end-section link zones for the first support, each span and the last support,
        /// using one spacing, BarSpacing, for every zone. It replaces any LinkZones set earlier.
        /// </summary>
        void PlaceEndSectionLinks()
        {
            double[] positions = new double[2];
            double[] spacings;

            // The link diameter comes from EndSectionBarRecord, which can differ from EndBarRecord
            // used for the end-section contour.
            double diameter = this.steel.BarRecords[shrinkageParams.EndSectionBarRecord].BarDiameter;

            spacings = new double[1];
            spacings[0] = shrinkageParams.BarSpacing;

            double cover = stirrupParams.ConcreteCover;
            int placementCount = this.result.StirrupPlacementCount;

            // One placement row, with one zone per support and span: spanCount spans plus the two
            // end supports.
            result.LinkZones = new BarGroup[1][][];
            result.LinkZones[0] = new BarGroup[geometry.spanCount + 2][]; // first part + last part

            double position = 0;

            // The starting position is the link diameter plus one stirrup diameter per placement.
            // For example, with 2 placements, stirrups of 10 and links of 12 it is 32.
            position += diameter;

            // Only the first support zone and the first span use this accumulated shift, because
            // position is reset to a support face inside the span loop.
            for (int i = 0; i < placementCount; i++)
                position += steel.BarRecords[stirrupParams.StirrupBarRecord].BarDiameter;

            // The first support zone is made only when the first support has a width and vz is
            // positive. Otherwise its entry stays null.
            if (geometry.supportWidths[0] > 0 && stirrupParams.vz > 0)
            {
                // The start is the larger of cover plus half the link diameter and StartDistance.
                // For example, cover 30 and diameter 12 against StartDistance 50 gives 50.
                positions[0] = position + coords.Max(cover + diameter / 2, stirrupParams.StartDistance);
                // The end sits before the far face of the first support by the larger of cover
                // plus half the diameter and vz.
                positions[1] = position + geometry.supportWidths[0] - coords.Max(cover + diameter / 2, stirrupParams.vz);

                contourSegments = new ContourSegments(positions, spacings);

                result.LinkZones[0][0] = contourSegments.GetGroups();
            }
            // Each span zone starts SpanOffsets[i] after a support and ends SpanEndOffsets[i]
            // before the near face of the next support.
            for (int i = 0; i < geometry.spanCount; i++)
            {
                // Adding the support width moves from the zone start to the support's far face,
                // measured from the same zero.
                position += geometry.supportWidths[i];

                positions[0] = position + stirrupParams.SpanOffsets[i];
                // position becomes the near face of the next support, supportPositions[i+1] minus
                // half its width, no matter what was added before.
                position = geometry.supportPositions[i + 1] - geometry.supportWidths[i + 1] / 2;
                positions[1] = position - stirrupParams.SpanEndOffsets[i];

                contourSegments = new ContourSegments(positions, spacings);

                result.LinkZones[0][i + 1] = contourSegments.GetGroups();
            }

            // The last support zone is made only when the last support has a width and xqS5aOyWg
            // is positive. position still holds the near face of that support.
            if (geometry.supportWidths[geometry.spanCount] > 0 && stirrupParams.xqS5aOyWg > 0)
            {
                // The start uses the larger of cover plus half the diameter and xqS5aOyWg. The end
                // uses EndDistance, mirrored from the first support.
                positions[0] = position + coords.Max(cover + diameter / 2, stirrupParams.xqS5aOyWg);
                positions[1] = position + geometry.supportWidths[geometry.spanCount] - coords.Max(cover + diameter / 2, stirrupParams.EndDistance);

                contourSegments = new ContourSegments(positions, spacings);

                result.LinkZones[0][geometry.spanCount + 1] = contourSegments.GetGroups();
            }
        }

        #region check distance from contour
        /// <summary>
        /// Gets its result by building, for every stirrup placement, zone groups for the first
        /// support, each span and the last support, in that order. Each placement is shifted along
        /// the beam by dProfPos so that neighbouring placements do not coincide.
        /// </summary>
        void CreateStirrupGroups()
        {
            double[] positions;
            double[] spacingLengths;
            double[] spacings;

            double position = 0;
            double nextPosition = 0;

            double overlap;

            double cover = stirrupParams.ConcreteCover;

            // The count includes the extra end-section placement when single-layer mode added one.
            // It is trimmed at the end of this method.
            int placementCount = result.StirrupPlacementCount;

            double[] diameters;

            int k;

            // Every placement uses the stirrup diameter, except that in single-layer end-section
            // mode the last one uses the EndBarRecord diameter. That last one is the placement
            // CreateTemporarySupportSection wrote.
            diameters = new double[placementCount];
            for (k = 0; k < placementCount; k++)
            {
                diameters[k] = steel.BarRecords[stirrupParams.StirrupBarRecord].BarDiameter;
            }
            if (shrinkageParams.EndSectionOn & shrinkageParams.SingleLayer)
                diameters[diameters.Length - 1] = this.steel.BarRecords[shrinkageParams.EndBarRecord].BarDiameter;

            // Replaces any zones from SetStirrups or an earlier call, with one row per placement.
            result.StirrupZones = new BarGroup[placementCount][][];
            // LinkZones is allocated here so the single-layer branches below can copy the last
            // placement's zones into it. PlaceEndSectionLinks allocates its own when separate
            // links are used.
            if (shrinkageParams.EndSectionOn)
            {
                result.LinkZones = new BarGroup[1][][];
                result.LinkZones[0] = new BarGroup[geometry.spanCount + 2][]; // first part + last part
            }

            // ниже определяем смещения осей и внутреннего контура с разных сторон для отрезания части хомутов за торец!!
            double startInset = 0;

            // When a bottom or top bar has a start hook (offset over 0.001), the first stirrups
            // keep clear of it by the larger of the two bars' diameter plus half bend diameter.
            // For example, a 16 bar with bend 64 gives 16 + 32 = 48.
            if (barParams.BottomBarStartOffsets[0] > 0.001)
            {
                startInset = steel.BarRecords[barParams.BottomBarIndexes[0]].BarDiameter + steel.BarRecords[barParams.BottomBarIndexes[0]].BarBendDiameter / 2;
            }
            double topInset;
            if (barParams.TopBarStartOffsets[0] > 0.001)
            {
                topInset = steel.BarRecords[barParams.TopBarIndexes[0]].BarDiameter + steel.BarRecords[barParams.TopBarIndexes[0]].BarBendDiameter / 2;
                if (startInset < topInset)
                    startInset = topInset;
            }
            // Same rule at the beam end, using the end offsets of the first bar records.
            double endInset = 0;
            if (barParams.BottomBarEndOffsets[0] > 0.001)
            {
                endInset = steel.BarRecords[barParams.BottomBarIndexes[0]].BarDiameter + steel.BarRecords[barParams.BottomBarIndexes[0]].BarBendDiameter / 2;
            }
            if (barParams.TopBarEndOffsets[0] > 0.001)
            {
                double topEndInset = steel.BarRecords[barParams.TopBarIndexes[0]].BarDiameter + steel.BarRecords[barParams.TopBarIndexes[0]].BarBendDiameter / 2;
                if (endInset < topEndInset)
                    endInset = topEndInset;
            }

            // Zone positions are rebuilt from zero for each placement. Only dProfPos differs
            // between placements.
            for (int jj = 0; jj < placementCount; jj++)
            {
                position = 0;
                nextPosition = 0;

                double dProfPos = 0;

                // dProfPos adds half the sum of each pair of neighbouring diameters before this
                // placement. For example, diameters 10, 10, 12 give placement 2 a shift of 10 + 11
                // = 21.
                for (int p = 0; p < jj; p++)
                {
                    dProfPos += 0.5 * (diameters[p] + diameters[p + 1]);
                }

                // Slot 0 is the first support, slots 1..spanCount the spans and the last slot the
                // end support. Skipped support zones stay null.
                result.StirrupZones[jj] = new BarGroup[geometry.spanCount + 2][];

                if (geometry.supportWidths[0] > 0 && stirrupParams.vz > 0)
                {
                    positions = new double[2];

                    // The first stirrup sits at cover plus the hook inset, or cover plus half a
                    // diameter when there is no hook, but never before StartDistance. For example,
                    // cover 30, inset 48 and StartDistance 50 give max(78, 50) = 78.
                    positions[0] = position + coords.Max(cover + (startInset > 0 ? startInset : 0.5 * diameters[0]), stirrupParams.StartDistance) + dProfPos;
                    // The zone ends cover plus half a diameter before the support's far face.
                    positions[1] = position + geometry.supportWidths[0] - (cover + diameters[0] / 2) + dProfPos;

                    double[] spacing = new double[1];
                    spacing[0] = stirrupParams.vz;

                    // The support zone is laid out from its start end, with vz as the single
                    // spacing.
                    contourSegments = new ContourSegments(positions, spacing, false, ContourSegments.ElementKind.FromStart);

                    result.StirrupZones[jj][0] = contourSegments.GetGroups();

                    // Only the last placement's zones are copied to LinkZones, and only in
                    // single-layer end-section mode, where that placement is the end section.
                    if (jj == placementCount - 1 && shrinkageParams.EndSectionOn && shrinkageParams.SingleLayer)
                    {
                        result.LinkZones[0][0] = contourSegments.GetGroups();
                    }
                }

                // overlap is set to zero at the start of each span. Its value is kept between the
                // start and end checks below.
                for (int span = 0; span < geometry.spanCount; span++)
                {
                    overlap = 0;

                    // Spacings and zone lengths are copied so the trimming below does not change
                    // the stirrup parameters.
                    spacings = new double[stirrupParams.SpanZoneSpacings[span].Length];
                    stirrupParams.SpanZoneSpacings[span].CopyTo(spacings, 0);
                    // An empty zone list still gives one length slot, which stays zero, and two
                    // boundaries. That makes one zero-length zone at the span start.
                    spacingLengths = new double[stirrupParams.SpanZonePositions[span].Length > 0 ? stirrupParams.SpanZonePositions[span].Length : 1];
                    stirrupParams.SpanZonePositions[span].CopyTo(spacingLengths, 0);
                    positions = new double[stirrupParams.SpanZonePositions[span].Length > 0 ? stirrupParams.SpanZonePositions[span].Length + 1 : 2];

                    // Clear span between the two support faces. For example, supports at 0 and
                    // 6000 with widths 400 give 6000 − 200 − 0 − 200 = 5600.
                    double spanLength = geometry.supportPositions[span + 1] - geometry.supportWidths[span + 1] / 2 - geometry.supportPositions[span] - geometry.supportWidths[span] / 2;
                    // position is built up from zero by adding support widths and clear spans, so
                    // after this step it stands at the far face of support span.
                    position += geometry.supportWidths[span];
                    nextPosition = position + spanLength;

                    if (span == 0)
                    {
                        // In the first span, overlap is how far the hook inset plus cover reaches
                        // past the support width and the span offset. For example, 48 + 30 − 0 −
                        // 50 = 28.
                        overlap = startInset + cover - geometry.supportWidths[span] - stirrupParams.SpanOffsets[span];
                    }
                    // Values below 0.001, including negatives, count as no overlap.
                    if (overlap < 0.001)
                        overlap = 0;

                    // The first zone is shortened by the overlap and, in the next step, starts
                    // that much later, so the zone still ends at the same place.
                    if (overlap > 0.001)
                        spacingLengths[0] -= overlap;

                    position += stirrupParams.SpanOffsets[span] + overlap;

                    // In the last span the same check is made against the end inset, the last
                    // support width and SpanEndOffsets, and the last zone is shortened.
                    if (span == geometry.spanCount - 1)
                    {
                        overlap = endInset + cover - geometry.supportWidths[span + 1] - stirrupParams.SpanEndOffsets[span];
                    }
                    if (overlap < 0.001)
                        overlap = 0;

                    if (overlap > 0.001)
                        spacingLengths[spacingLengths.Length - 1] -= overlap;

                    for (int s = 0; s < spacingLengths.Length; s++)
                    {
                        // Each boundary is the start of a zone, and the last one follows the last
                        // length. For example, start 450 with lengths 1000, 3600, 1000 gives 450,
                        // 1450, 5050, 6050.
                        positions[s] = position + dProfPos;

                        position += spacingLengths[s];
                    }

                    positions[positions.Length - 1] = position + dProfPos;

                    // The next span starts from the support face reached by the span length, no
                    // matter how the zone lengths added up.
                    position = nextPosition;

                    // Custom spans are laid out from their start and others from their end, which
                    // decides where the odd remainder of a zone falls.
                    contourSegments = new ContourSegments(positions, spacings, false,
                        stirrupParams.SpanIsCustom[span] ? ContourSegments.ElementKind.FromStart : ContourSegments.ElementKind.FromEnd);

                    result.StirrupZones[jj][span + 1] = contourSegments.GetGroups();

                    if (jj == placementCount - 1 && shrinkageParams.EndSectionOn && shrinkageParams.SingleLayer)
                    {
                        result.LinkZones[0][span + 1] = contourSegments.GetGroups();
                    }
                }
                // The end-support zone starts cover plus half a diameter after the near face of
                // the last support.
                if (geometry.supportWidths[geometry.spanCount] > 0 && stirrupParams.xqS5aOyWg > 0)
                {
                    positions = new double[2];
                    positions[0] = position + cover + diameters[0] / 2 + dProfPos;
                    // It ends before the far face by the larger of cover plus the end hook inset
                    // (or half a diameter) and EndDistance.
                    positions[1] = position + geometry.supportWidths[geometry.spanCount] - coords.Max(cover + (endInset > 0 ? endInset : 0.5 * diameters[0]), stirrupParams.EndDistance) + dProfPos;

                    double[] endSpacing = new double[1];
                    endSpacing[0] = stirrupParams.xqS5aOyWg;

                    contourSegments = new ContourSegments(positions, endSpacing, false,
                        ContourSegments.ElementKind.FromEnd);

                    result.StirrupZones[jj][geometry.spanCount + 1] = contourSegments.GetGroups();

                    if (jj == placementCount - 1 && shrinkageParams.EndSectionOn && shrinkageParams.SingleLayer)
                    {
                        result.LinkZones[0][geometry.spanCount + 1] = contourSegments.GetGroups();
                    }
                }
            }

            // The extra end-section placement added by the contour builders is removed after its
            // stirrups were copied to LinkZones.
            if (shrinkageParams.EndSectionOn && shrinkageParams.SingleLayer) // remove last support
            {
                // The end-section placement was only needed to make LinkZones, so it is removed
                // from the stirrup placements and zones, and the count drops back.
                this.result.StirrupPlacementCount--;
                this.result.StirrupPlacements = RemoveLastPlacement(result.StirrupPlacements);
                this.result.StirrupZones = RemoveLastGroup(result.StirrupZones);
            }
        }
        /// <summary>
        /// Returns a new array holding every element but the last. The input must have at least one
        /// element.
        /// </summary>
        RebarPlacement[] RemoveLastPlacement(RebarPlacement[] placements)
        {
            // Copies references only, so the kept placements are the same objects as before.
            var trimmed = new RebarPlacement[placements.Length - 1];

            for (int i = 0; i < trimmed.Length; i++)
            {
                trimmed[i] = placements[i];
            }

            return trimmed;
        }
        /// <summary>
        /// Returns the outer rows without the last one. Each row and zone array is new, but the
        /// BarGroup objects inside are shared.
        /// </summary>
        BarGroup[][][] RemoveLastGroup(BarGroup[][][] groups)
        {
            BarGroup[][][] trimmed = new BarGroup[groups.Length - 1][][];

            for (int i = 0; i < trimmed.Length; i++)
            {
                trimmed[i] = new BarGroup[groups[i].Length][];

                for (int j = 0; j < trimmed[i].Length; j++)
                {
                    // Null zones, such as support zones that were skipped, stay null in the copy.
                    if (groups[i][j] != null)
                    {
                        trimmed[i][j] = new BarGroup[groups[i][j].Length];
                        groups[i][j].CopyTo(trimmed[i][j], 0);
                    }
                }
            }
            return trimmed;
        }
        #endregion

        #region use group of stirrups near temporary support

        /// <summary>
        /// Builds the two-point end-section contour across the section at the bottom side, then
        /// stores it as the single link placement. In single-layer mode it also becomes the last
        /// stirrup placement.
        /// </summary>
        void CreateTemporarySupportSection()
        {
            // Six values, which is two points, so the contour is one open segment.
            double[] profileContour = new double[6 * 2 / 2];

            // The contour's cover is the stirrup cover plus the stirrup diameter minus the end bar
            // diameter. For example, 30 + 10 − 12 = 28.
            double TempSectX = stirrupParams.ConcreteCover + this.steel.BarRecords[stirrupParams.StirrupBarRecord].BarDiameter - this.steel.BarRecords[shrinkageParams.EndBarRecord].BarDiameter;
            // Each end point is pulled back by half of (bend diameter + diameter) plus that cover.
            // For example, with bend 48 and diameter 12, 30 + 28 = 58.
            double offset = 0.5 * (steel.BarRecords[shrinkageParams.EndBarRecord].BarBendDiameter + steel.BarRecords[shrinkageParams.EndBarRecord].BarDiameter) + TempSectX;

            var vertex = geometry.bottomSide;

            // The edge that ends at vertex bottomSide is used, with the previous vertex wrapping
            // from 1 to the last outline point.
            int num = vertex - 1 == 0 ? geometry.outline.Length / 3 : vertex - 1;
            double[] shift = vectors.Subtract(coords.GetPoint(geometry.outline, vertex), coords.GetPoint(geometry.outline, num));

            // The offset point is the middle of the edge moved back along the edge by the offset.
            shift = vectors.Add(vectors.Scale(shift, 0.5), vectors.Scale(vectors.Normalize(shift), -offset));

            // First contour point, on the edge before the bottom-side vertex.
            coords.CopyPoint(profileContour, 1, vectors.Add(coords.GetPoint(geometry.outline, vertex), shift), 1);

            // The second point uses the edge from vertex bottomSide+1 to the vertex after it, both
            // wrapping past the last point to 1. That is the edge on the other side of the bottom
            // side.
            vertex = geometry.bottomSide + 1 > geometry.outline.Length / 3 ? 1 : geometry.bottomSide + 1;
            num = vertex + 1 > geometry.outline.Length / 3 ? 1 : vertex + 1;

            shift = vectors.Subtract(coords.GetPoint(geometry.outline, vertex), coords.GetPoint(geometry.outline, num));

            shift = vectors.Add(vectors.Scale(shift, 0.5), vectors.Scale(vectors.Normalize(shift), -offset));

            coords.CopyPoint(profileContour, 2, vectors.Add(coords.GetPoint(geometry.outline, vertex), shift), 1);

            // The contour is open (false) and uses the end-section bar record for diameter, bends
            // and hooks.
            sectionPolygon = new SectionPolygon(profileContour, 2, false,
                 steel.BarRecords[shrinkageParams.EndBarRecord].BarDiameter, steel.BarRecords[shrinkageParams.EndBarRecord].SteelName,
                 TempSectX, steel.BarRecords[shrinkageParams.EndBarRecord].BarBendDiameter, steel.BarRecords[shrinkageParams.EndBarRecord].BarHookBendDiameter, steel.BarRecords[shrinkageParams.EndBarRecord].StartHookDegrees, steel.BarRecords[shrinkageParams.EndBarRecord].EndHookDegrees,
                 shrinkageParams.EndBarRecord,
                 steel.BarRecords[shrinkageParams.EndBarRecord].StartHookLength,
                 steel.BarRecords[shrinkageParams.EndBarRecord].EndHookLength);

            // This slot was reserved by the contour builders when single-layer mode is on, so the
            // overwrite does not go past the array.
            if (shrinkageParams.SingleLayer) // replace the last placement with the end section
                this.result.StirrupPlacements[result.StirrupPlacementCount - 1] = sectionPolygon.GetPlacement();

            // The link placement is set in both modes. CreateEndSectionBars reads it when laying
            // the two end-section bars.
            result.LinkPlacementCount = 1;
            result.LinkPlacements = new RebarPlacement[1] { sectionPolygon.GetPlacement() };
        }

        #endregion

        #region Створення арматури(контурних стержнів)
        //============Тільки верхня арматура
        void CreateTopContour()
        {
            // The open pin contour needs n + 2 points, so the path starts and ends on the edge at
            // cornerIndices[0]. For example, n = 4 and corner 2 give points 2, 3, 4, 1, 2, 3.
            double[] profileContour = new double[geometry.outline.Length + 6];

            // One pin placement, plus a slot for the end section in single-layer mode that
            // CreateTemporarySupportSection fills later.
            this.result.StirrupPlacementCount = 1;
            if (shrinkageParams.EndSectionOn && shrinkageParams.SingleLayer)
                this.result.StirrupPlacementCount++;

            this.result.StirrupPlacements = new RebarPlacement[this.result.StirrupPlacementCount];

            int pointIndex = 1;

            // Starts the walk at the point before cornerIndices[0], runs to the end of the outline,
            // then wraps from point 1 to cornerIndices[0]+1. This gives an open path of n+2 points.
            for (int i = geometry.cornerIndices[0] - 1; i < geometry.outline.Length / 3; i++)
            {
                // Copies outline points cornerIndices[0] to n. The loop needs cornerIndices[0] to
                // be at least 1.
                coords.SetPoint(profileContour, pointIndex++, coords.GetPointX(geometry.outline, i + 1), coords.GetPointY(geometry.outline, i + 1), coords.GetPointZ(geometry.outline, i + 1));
            }

            // Wraps around and copies outline points 1 to cornerIndices[0]+1.
            for (int i = 0; i < geometry.cornerIndices[0] + 1; i++)
            {
                coords.SetPoint(profileContour, pointIndex++, coords.GetPointX(geometry.outline, i + 1), coords.GetPointY(geometry.outline, i + 1), coords.GetPointZ(geometry.outline, i + 1));
            }

            // The last argument false makes the contour open, and all bar data comes from the
            // stirrup bar record.
            sectionPolygon = new SectionPolygon(profileContour, geometry.outline.Length / 3 + 2, false,
                this.steel.BarRecords[stirrupParams.StirrupBarRecord].BarDiameter, this.steel.BarRecords[stirrupParams.StirrupBarRecord].SteelName,
                stirrupParams.ConcreteCover,
                this.steel.BarRecords[stirrupParams.StirrupBarRecord].BarBendDiameter, this.steel.BarRecords[stirrupParams.StirrupBarRecord].BarHookBendDiameter, this.steel.BarRecords[stirrupParams.StirrupBarRecord].StartHookDegrees, this.steel.BarRecords[stirrupParams.StirrupBarRecord].EndHookDegrees,
                stirrupParams.StirrupBarRecord,
                this.steel.BarRecords[stirrupParams.StirrupBarRecord].StartHookLength,
                this.steel.BarRecords[stirrupParams.StirrupBarRecord].EndHookLength);

            this.result.StirrupPlacements[0] = sectionPolygon.GetPlacement();
        }
        //=============Тільки нижня арматура
        void CreateBottomContour()
        {
            // The closed stirrup is a plain copy of every outline point.
            double[] profileContour = new double[geometry.outline.Length];

            this.result.StirrupPlacementCount = 1;
            if (shrinkageParams.EndSectionOn && shrinkageParams.SingleLayer)
                this.result.StirrupPlacementCount++;

            this.result.StirrupPlacements = new RebarPlacement[this.result.StirrupPlacementCount];

            for (int i = 0; i < geometry.outline.Length / 3; i++)
            {
                coords.CopyPoint(profileContour, i + 1, geometry.outline, i + 1);
            }
            // The flag true makes the contour closed over the whole outline.
            sectionPolygon = new SectionPolygon(profileContour, geometry.outline.Length / 3, true,
                this.steel.BarRecords[stirrupParams.StirrupBarRecord].BarDiameter, this.steel.BarRecords[stirrupParams.StirrupBarRecord].SteelName,
                stirrupParams.ConcreteCover,
                this.steel.BarRecords[stirrupParams.StirrupBarRecord].BarBendDiameter, this.steel.BarRecords[stirrupParams.StirrupBarRecord].BarHookBendDiameter, this.steel.BarRecords[stirrupParams.StirrupBarRecord].StartHookDegrees, this.steel.BarRecords[stirrupParams.StirrupBarRecord].EndHookDegrees,
                stirrupParams.StirrupBarRecord,
                this.steel.BarRecords[stirrupParams.StirrupBarRecord].StartHookLength,
                this.steel.BarRecords[stirrupParams.StirrupBarRecord].EndHookLength);

            this.result.StirrupPlacements[0] = sectionPolygon.GetPlacement();
        }
        #endregion

        #region Use: both top and bottom reinforcements
        /// <summary>
        /// Builds two contours that each cover part of the outline between the two grouping
        /// corners. The ends of each contour are moved to points on the corner edges, which sets
        /// how far the two stirrups reach into each other.
        /// </summary>
        void CreateBothContours()
        {
            double[][] startPoint = new double[2][];
            double[][] direction = new double[2][];
            double[][] cornerPoint = new double[2][];

            double[] profileContour = null;
            double[] shiftedPoint;

            double iShift;
            double angle;
            double contourZ;

            int num1;

            int numS = geometry.outline.Length / 3;

            int[][] groupNums = new int[2][];
            int[][] groupIndex = new int[2][];

            // Two placements, plus one for the end section in single-layer mode. If the checks
            // below return early, the allocated slots stay null.
            this.result.StirrupPlacementCount = 2;
            if (shrinkageParams.EndSectionOn && shrinkageParams.SingleLayer)
                this.result.StirrupPlacementCount++;

            this.result.StirrupPlacements = new RebarPlacement[this.result.StirrupPlacementCount];

            if (geometry.cornerIndices.Length != 2) // wrong settings of bars grouping
                return;

            if (Math.Abs(geometry.cornerIndices[0] - geometry.cornerIndices[1]) < 2) // too small number of bars in a group
                return;

            // The corners are sorted ascending so that the group walk in PrepareContourGroups can
            // assume cornerIndices[0] < cornerIndices[1].
            if (geometry.cornerIndices[1] < geometry.cornerIndices[0])
                coords.ReverseArray(ref geometry.cornerIndices);

            PrepareContourGroups(ref startPoint, ref direction, ref cornerPoint, ref groupNums, ref groupIndex, numS);

            // The end shift is half the link spacing plus half a stirrup diameter plus cover. For
            // example, 100, 10 and 30 give 50 + 5 + 30 = 85.
            iShift = 0.5 * stirrupParams.LinkSpacing + 0.5 * steel.BarRecords[stirrupParams.StirrupBarRecord].BarDiameter
                     + stirrupParams.ConcreteCover;

            for (int n = 0; n < 2; n++)
            {
                // Every moved point gets the outline's first Z, so the contour stays in one
                // section plane.
                contourZ = coords.GetPointZ(geometry.outline, 1);

                // Each contour holds the outline points listed for its group, in walk order.
                profileContour = new double[groupNums[n].Length * 3];

                for (num1 = 0; num1 < groupNums[n].Length; num1++)
                {
                    coords.CopyPoint(profileContour, num1 + 1, geometry.outline, groupNums[n][num1]);
                }
                // Each contour has two moved points, one per corner edge. Their slots in the
                // contour come from groupIndex.
                for (num1 = 0; num1 < 2; num1++)
                {
                    // The angle is measured between the line joining the two edge points and the
                    // corner edge's direction.
                    angle = vectors.AngleBetween(cornerPoint[n], direction[num1]);

                    // Dividing by the cosine makes the shift, measured along the line joining the
                    // two edge points, equal iShift. For example, a cosine of 0.5 gives a step of
                    // 170 for iShift 85. When the cosine is 0.01 or less the point is left
                    // unmoved.
                    if (Math.Abs(Math.Cos(angle)) > 0.01)
                    {
                        shiftedPoint = vectors.Add(startPoint[num1],
                            vectors.Scale(vectors.Normalize(direction[num1]), iShift / Math.Cos(angle)));
                        coords.SetPoint(profileContour, groupIndex[n][num1],
                            coords.GetPointX(shiftedPoint, 1), coords.GetPointY(shiftedPoint, 1), contourZ);
                    }
                }
                // Only ClosedStirrupGroups makes closed contours. The other two-contour modes make
                // open ones.
                sectionPolygon = new SectionPolygon(profileContour, profileContour.Length / 3,
                    stirrupParams.StirrupLayoutMode == DesignMode.ClosedStirrupGroups,
                    this.steel.BarRecords[stirrupParams.StirrupBarRecord].BarDiameter, this.steel.BarRecords[stirrupParams.StirrupBarRecord].SteelName,
                    stirrupParams.ConcreteCover,
                    this.steel.BarRecords[stirrupParams.StirrupBarRecord].BarBendDiameter, this.steel.BarRecords[stirrupParams.StirrupBarRecord].BarHookBendDiameter, this.steel.BarRecords[stirrupParams.StirrupBarRecord].StartHookDegrees, this.steel.BarRecords[stirrupParams.StirrupBarRecord].EndHookDegrees,
                    stirrupParams.StirrupBarRecord,
                    this.steel.BarRecords[stirrupParams.StirrupBarRecord].StartHookLength,
                    this.steel.BarRecords[stirrupParams.StirrupBarRecord].EndHookLength);

                this.result.StirrupPlacements[n] = sectionPolygon.GetPlacement();
            }
        }
        /// <summary>
        /// Gets its result by filling, for each corner, the corner-edge direction, the edge start
        /// point and the list of outline points for each contour, plus the contour slots of the two
        /// points that CreateBothContours moves.
        /// </summary>
        void PrepareContourGroups(ref double[][] startPoint, ref double[][] direction,
            ref double[][] cornerPoint, ref int[][] groupNums, ref int[][] groupIndex, int numS)
        {
            int[] numOfSteelPerSide = new int[2];
            // Point counts per contour, including the corner points. For example, 8 outline points
            // with corners {3,6} give 8 − 6 + 3 + 2 = 7 and 6 − 3 + 2 = 5.
            numOfSteelPerSide[0] = numS - geometry.cornerIndices[1] + geometry.cornerIndices[0] + 2;
            numOfSteelPerSide[1] = geometry.cornerIndices[1] - geometry.cornerIndices[0] + 2;

            int num, num1, num2, num3;

            for (num1 = 0; num1 < 2; num1++)
            {
                 // Each direction is taken between a corner and the outline point after it,
                 // wrapping the last point to 1.
                 direction[num1] = vectors.Subtract(coords.GetPoint(geometry.outline, geometry.cornerIndices[num1]),
                      coords.GetPoint(geometry.outline, (geometry.cornerIndices[num1] + 1) > numS ? 1 : geometry.cornerIndices[num1] + 1));

                 // The start point is the corner plus half of that direction.
                 startPoint[num1] = vectors.Add(coords.GetPoint(geometry.outline, geometry.cornerIndices[num1]),
                       vectors.Scale(direction[num1], 0.5));

                 groupNums[num1] = new int[numOfSteelPerSide[num1]];

                 // In ClosedStirrupGroups both walks begin at cornerIndices[0]. Otherwise contour
                 // 0 begins at cornerIndices[1] and contour 1 at cornerIndices[0].
                 num = stirrupParams.StirrupLayoutMode == DesignMode.ClosedStirrupGroups ?
                     geometry.cornerIndices[0] : geometry.cornerIndices[1 - num1];

                 // When the walk reaches corner+1 it jumps to the other corner and wraps past the
                 // last point to 1. For example, with 8 points and {3,6}, open mode gives contour
                 // 0 as 6,7,8,1,2,3,4 and contour 1 as 3,4,5,6,7. ClosedStirrupGroups gives
                 // contour 0 as 3,4,6,7,8,1,2.
                 for (num2 = 0; num2 < numOfSteelPerSide[num1]; num2++)
                 {
                     groupNums[num1][num2] = num;

                     if (num == geometry.cornerIndices[num1] + 1)
                     {
                         num = geometry.cornerIndices[1 - num1] - 1;
                     }

                     num++;

                     if (num > numS)
                     {
                         num = 1;
                     }
                 }
            }
            // Unit vectors along the line joining the two start points, one for each direction of
            // travel.
            for (num3 = 0; num3 < 2; num3++)
            {
                cornerPoint[num3] = vectors.Normalize(vectors.Subtract(startPoint[1 - num3], startPoint[num3]));
            }
            // Contour 0 moves the slots holding vertices cornerIndices[0]+1 and cornerIndices[1]:
            // the last and first slot in open mode, or slots 2 and 3 in ClosedStirrupGroups. In
            // the example these are vertices 4 and 6.
            groupIndex[0] = new int[2] { (stirrupParams.StirrupLayoutMode != DesignMode.ClosedStirrupGroups)
                                          ? groupNums[0].Length : 2, (stirrupParams.StirrupLayoutMode != DesignMode.ClosedStirrupGroups) ? 1 : 3 };
            // Contour 1 moves its first and last slots, which in the example hold vertices 3 and
            // 7.
            groupIndex[1] = new int[2] { 1, groupNums[1].Length };
        }
        #endregion

        #region Вспомогательные Функции
        /// <summary>
        /// Reverses the order of the contour points (keeping the first one) and
        /// remaps the point indexes that refer to the contour.
        /// </summary>
        void ReverseContour()
        {
            // Holds one point while two outline points are swapped.
            double[] temp = new double[3];
            int num = geometry.outline.Length / 3;

            // Point i is swapped with point num − i + 2 up to the middle, and point 1 stays. For
            // example, num = 6 swaps 2↔6 and 3↔5 and keeps 4, and num = 5 swaps 2↔5 and 3↔4.
            for (int i = 2; i <= (int)(num / 2d + 0.5); i++)
            {
                coords.CopyPoint(temp, 1, geometry.outline, i);
                coords.CopyPoint(geometry.outline, i, geometry.outline, num - i + 2);
                coords.CopyPoint(geometry.outline, num - i + 2, temp, 1);
            }

            // With a single corner index nothing is remapped here.
            if (geometry.cornerIndices.Length > 1)
            {
                // The two grouping indexes are mirrored and also swap places, so cornerIndices[0]
                // stays the smaller one. With num = 6 and {2,4}, the new values are {6-4+1, 6-2+1}
                // = {3,5}.
                int first = geometry.cornerIndices[0];
                geometry.cornerIndices[0] = num - geometry.cornerIndices[1] + 1;
                geometry.cornerIndices[1] = num - first + 1;
            }

            // A side s, the edge from point s to s+1, becomes the edge starting at num − s + 1
            // after the reversal. For example, num 6 with bottom side 2 gives 5.
            geometry.bottomSide = num - geometry.bottomSide + 1;
            geometry.topSide = num - geometry.topSide + 1;
        }

        /// <summary>
        /// Gets its result by laying bar start points and directions along the stirrup placements,
        /// normalizing directions, laying out the group bars, adding end-section bars, and then
        /// passing everything to BuildBars.
        /// </summary>
        void CreateBars()
        {
            double[][] startPoint = null;
            double[][] direction = null;
            double[][] normalVector = null;
            double[][] leftVector = null;
            double[][] firstPoints = null;
            double[][] firstDirections = null;
            double[][] secondPoints = null;
            double[][] secondDirections = null;
            double[][] middlePoints = null;
            double[][] middleDirections = null;
            double[] endPoints = null;
            double[] endDirections = null;
            // One bar count per outline edge, with edges numbered from 0 here.
            int[] barCounts = new int[geometry.outline.Length / 3];
            int[][] groupNums = null;

            groupNums = new int[barCounts.Length][];

            int num = 0;

            // Zero-based edge indexes of the bottom and top sides, used to pick those faces out of
            // the solver arrays.
            int travE = geometry.bottomSide - 1;
            int travZ = geometry.topSide - 1;
            // The bottom and top edges take their configured counts. Every other edge gets 2,
            // which is one bar at each end.
            for (int i = 0; i < barCounts.Length; i++)
            {
                if (i == travE)
                {
                    barCounts[i] = barParams.BottomBarCount;
                }
                else if (i == travZ)
                {
                    barCounts[i] = barParams.TopBarCount;
                }
                else
                {
                    barCounts[i] = 2;
                }
            }

            // Each solver call fills one point array and one direction array per edge. Its return
            // value sizes the side-bar buffers in BuildBars.
            switch (stirrupParams.StirrupLayoutMode)
            {
                case DesignMode.ClosedStirrup:
                    // The closed stirrup lays bars inside the single closed placement.
                    num = solver.LayOutInClosedStirrup(ref startPoint, ref direction, ref normalVector,
                        ref leftVector, result.StirrupPlacements[0], barCounts,
                      steel.BarRecords[barParams.BottomBarIndexes[0]].BarDiameter);
                    break;

                case DesignMode.PinStirrup:
                    // The pin stirrup lays bars along the single open placement.
                    num = solver.LayOutInStirrup(ref startPoint, ref direction, ref normalVector,
                        ref leftVector, result.StirrupPlacements[0], barCounts,
                        steel.BarRecords[barParams.BottomBarIndexes[0]].BarDiameter, true);
                    break;

                default:
                    // The two-contour modes use both placements and the corners, and also fill
                    // groupNums for the group layouts below.
                    num = solver.LayOutInWidestStirrup(ref startPoint, ref direction, ref normalVector, ref leftVector,
                        ref groupNums, result.StirrupPlacements, stirrupParams.StirrupLayoutMode, barCounts, geometry.cornerIndices, steel.BarRecords[barParams.BottomBarIndexes[0]].BarDiameter);
                    break;
            }

            // After this loop every direction is a unit vector along Y. A Y component below
            // −0.00001 becomes (0,−1,0), and anything else, zero included, becomes (0,1,0).
            for (int i = 0; i < direction.GetLength(0); i++)
            {
                bool hasDirections = direction[i] != null;

                if (hasDirections)
                {
                    // Integer division gives the point count, since the arrays hold whole points.
                    int num2 = (direction[i].GetLength(0) + 1) / 3;

                    for (int j = 0; j < num2; j++)
                    {
                        double[] v3 = coords.GetPoint(direction[i], j + 1);

                        if (v3[1] < -0.00001)
                        {
                            v3 = new double[3] { 0, -1, 0 };
                        }
                        else
                        {
                            v3 = new double[3] { 0, 1, 0 };
                        }

                        coords.SetPoint(direction[i], j + 1, v3[0], v3[1], v3[2]);
                    }
                }
            }

            // Support-group bars on the bottom face, one array per group, counted by
            // AdditionalBottomBarCounts.
            solver.LayOutGroupBars(ref firstPoints, ref firstDirections, normalVector[travE], leftVector[travE],
              barParams.AdditionalBottomBarCounts, startPoint[travE], groupNums[travE]);

            // Support-group bars on the top face.
            solver.LayOutGroupBars(ref secondPoints, ref secondDirections, normalVector[travZ], leftVector[travZ],
              barParams.AdditionalTopBarCounts, startPoint[travZ], groupNums[travZ]);

            // The intermediate groups are laid out from the top-face data and
            // AdditionalTopBarCounts. BuildBars reads them from index spanCount+1 onward.
            solver.LayOutGroupBars(ref middlePoints, ref middleDirections, normalVector[travZ], leftVector[travZ],
              barParams.AdditionalTopBarCounts, startPoint[travZ], groupNums[travZ]);

            // End-section bars need the link placement, which exists only when EndSectionOn made
            // CreateTemporarySupportSection run.
            if (shrinkageParams.EndSectionOn)
            {
                CreateEndSectionBars(ref endPoints, ref endDirections);
            }

            // pointCount is the solver's return value and sizes the side-bar buffers.
            BuildBars(startPoint, direction, firstPoints, firstDirections, secondPoints, secondDirections,
              middlePoints, middleDirections, endPoints, endDirections, num);
        }

        /// <summary>
        /// Lays two bars along the link placement, with the end-section bar diameter.
        /// </summary>
        void CreateEndSectionBars(ref double[] points, ref double[] directions)
        {
            int[] barCounts = new int[] { 2 };

            solver.LayOutAlongLink(ref points, ref directions, this.result.LinkPlacements[0],
              barCounts, steel.BarRecords[shrinkageParams.EndSectionBarRecord].BarDiameter);
        }

        /// <summary>
        /// Gets its result in two passes. The first registers every run with a
        /// ReinforcementPattern, which sets the X of each bar. The second builds the BarHookData of
        /// each bar with that X, and the registration and build orders must match because X values
        /// are read back by position.
        /// </summary>
        void BuildBars(double[][] startPoints, double[][] directions, double[][] firstPoints, double[][] firstDirections,
          double[][] secondPoints, double[][] secondDirections, double[][] middlePoints, double[][] middleDirections,
          double[] endPoints, double[] endDirections, int pointCount)
        {
            // Default bar limits: the beam start plus cover, and the far face of the last support
            // minus cover, both offset by the outline's first Z.
            double start = coords.GetPointZ(geometry.outline, 1) + stirrupParams.ConcreteCover;
            double end = coords.GetPointZ(geometry.outline, 1) + geometry.supportPositions[geometry.spanCount] + geometry.supportWidths[geometry.spanCount] / 2 - stirrupParams.ConcreteCover;
            double[] segment = new double[6];
            double[] point;
            // Side bars are gathered here, three values each, up to the solver's count.
            double[] otherPoints = new double[3 * pointCount];
            double[] otherDirections = new double[3 * pointCount];
            int otherCount = 0;
            int shift;
            bool hasStart;
            bool hasEnd;
            bool hasHook;
            double[] startDirection = new double[3];
            double[] endDirection = new double[3];
            double[] direction;
            double[] sideDirection;
            double hookLength;
            double startOffset;
            double endOffset;
            double xPosition;
            int intermediateStart;
            int travE = geometry.bottomSide - 1;
            int travZ = geometry.topSide - 1;
            // With BarsPerSpan each span gets its own bar set. Otherwise one set runs the whole
            // beam.
            int spanCount = barParams.BarsPerSpan ? geometry.spanCount : 1;

            // Layer counts come from the laid-out start points of the bottom and top edges.
            result.BottomLayerCount = startPoints[travE].Length / 3;
            result.BottomLayerBars = new BarHookData[spanCount][];
            result.TopLayerCount = startPoints[travZ].Length / 3;
            result.TopLayerBars = new BarHookData[spanCount][];

            // The solver laid every bar out for the first bottom diameter. Moving along the bar
            // direction by half the diameter difference corrects for the top bar size. For
            // example, top 20 and bottom 16 move it by 2.
            point = vectors.Add(coords.GetPoint(startPoints[travZ], startPoints[travZ].Length / 3),
              vectors.Scale(coords.GetPoint(directions[travZ], startPoints[travZ].Length / 3),
              0.5 * (steel.BarRecords[barParams.TopBarIndexes[0]].BarDiameter - steel.BarRecords[barParams.BottomBarIndexes[0]].BarDiameter)));
            double topLastX = point[0];

            point = vectors.Add(coords.GetPoint(startPoints[travZ], 1),
              vectors.Scale(coords.GetPoint(directions[travZ], 1),
              0.5 * (steel.BarRecords[barParams.TopBarIndexes[0]].BarDiameter - steel.BarRecords[barParams.BottomBarIndexes[0]].BarDiameter)));
            double topFirstX = point[0];

            ReinforcementPattern pattern = null;

            // Only ClosedStirrupGroups needs inner limits, because its two stirrups overlap and
            // bars between them are placed separately.
            if (stirrupParams.StirrupLayoutMode == DesignMode.ClosedStirrupGroups)
            {
                double bendSize = this.steel.BarRecords[barParams.TopBarIndexes[0]].BarBendDiameter;
                double diameter = this.steel.BarRecords[barParams.TopBarIndexes[0]].BarDiameter;
                // Inset from each stirrup edge: 0.9 × (d + bend − (bend − bottom d)·cos 45°). For
                // example, d 20, bend 80 and bottom 16 give 0.9 × (100 − 45.25) ≈ 49.3.
                double inset = 0.9 * (diameter + bendSize - (bendSize - this.steel.BarRecords[barParams.BottomBarIndexes[0]].BarDiameter) * Math.Cos(Math.PI / 4));

                // Limits of stirrup 0 and stirrup 1, each moved inward by the inset.
                double[] leftLimits = new double[] { coords.MinX(result.StirrupPlacements[0].OutlinePoints) + inset,
                                                     coords.MinX(result.StirrupPlacements[1].OutlinePoints) + inset };

                double[] rightLimits = new double[] { coords.MaxX(result.StirrupPlacements[0].OutlinePoints) - inset,
                                                      coords.MaxX(result.StirrupPlacements[1].OutlinePoints) - inset };

                int firstBottom = 0;
                int lastBottom = 0;
                int firstTop = 0;
                int lastTop = 0;

                // FindNearestByX returns a 0-based index. The first bottom bar near the second
                // stirrup's left limit is kept off index 0, the corner bar.
                firstBottom = FindNearestByX(startPoints[travE], leftLimits[1]);
                if (firstBottom == 0) firstBottom = 1;
                lastBottom = FindNearestByX(startPoints[travE], rightLimits[0]);
                // The last bottom bar near the first stirrup's right limit is kept off the last
                // index.
                if (lastBottom == result.BottomLayerCount - 1) lastBottom = result.BottomLayerCount - 2;

                // The top clamps are mirrored: firstTop is kept off the last index and lastTop off
                // index 0.
                firstTop = FindNearestByX(startPoints[travZ], leftLimits[1]);
                if (firstTop == result.TopLayerCount - 1) firstTop = result.TopLayerCount - 2;
                lastTop = FindNearestByX(startPoints[travZ], rightLimits[0]);
                if (lastTop == 0) lastTop = 1;

                // Slots 0–2 are the bottom bar counts for left, middle and right, and slots 3–5
                // the top ones.
                int[] counts = new int[6];
                // Inner bars are split in proportion to the three gaps only on a face of more than 4
                // bars. The counts of any other face stay zero.
                if (result.BottomLayerCount > 4 || result.TopLayerCount > 4)
                {
                    double[] gaps = new double[3];
                    // Gaps: left edges of the two stirrups, second stirrup's left to first
                    // stirrup's right, and right edges of the two.
                    gaps[0] = Math.Abs(leftLimits[0] - leftLimits[1]);
                    gaps[1] = Math.Abs(rightLimits[0] - leftLimits[1]);
                    gaps[2] = Math.Abs(rightLimits[1] - rightLimits[0]);

                    double sum = gaps[0] + gaps[1] + gaps[2];

                    double[] ratios = new double[6];
                    if (sum > 0)
                    {
                        ratios[0] = gaps[0] / sum;
                        ratios[1] = gaps[1] / sum;
                        ratios[2] = gaps[2] / sum;
                    }

                    if (result.BottomLayerCount > 4)
                    {
                        // Odd bottom count: the middle gets its share minus one, capped at count −
                        // 4, made odd and at least 1, and the two sides split what is left. For
                        // example, 9 bars with ratios .25/.5/.25 give round(3.5) = 4, which
                        // becomes 5, with 0 on each side: 4 corners + 5 = 9.
                        if ((result.BottomLayerCount % 2) == 1)
                        {
                            counts[1] = (int)Math.Round(ratios[1] * result.BottomLayerCount - 1);
                            if (counts[1] > (result.BottomLayerCount - 4)) counts[1] = result.BottomLayerCount - 4;
                            if (counts[1] % 2 == 0) counts[1]++;
                            if (counts[1] < 0) counts[1] = 1;

                            // Both sides get half of what remains after the four corner bars and
                            // the middle.
                            counts[0] = (int)(0.5 * Math.Round(result.BottomLayerCount - 4d - counts[1]));
                            if (counts[0] < 0) counts[0] = 0;
                            counts[2] = (int)(0.5 * Math.Round(result.BottomLayerCount - 4d - counts[1]));
                            if (counts[2] < 0) counts[2] = 0;

                            // If halving left one bar over, each side gets one more.
                            if (result.BottomLayerCount - 4 - counts[1] - counts[0] - counts[2] != 0)
                            {
                                counts[0]++;
                                counts[2]++;
                            }
                        }
                        else
                        {
                            // Even bottom count: each side gets its share minus one and the middle
                            // takes the rest. For example, 8 bars with ratios .25/.5/.25 give 1,
                            // 2, 1.
                            counts[0] = (int)Math.Round(ratios[0] * result.BottomLayerCount - 1);
                            if (counts[0] < 0) counts[0] = 0;
                            counts[2] = (int)Math.Round(ratios[2] * result.BottomLayerCount - 1);
                            if (counts[2] < 0) counts[2] = 0;
                            counts[1] = result.BottomLayerCount - 4 - counts[0] - counts[2];
                            // If the sides took too much, each gives one back and the middle is
                            // recounted.
                            if (counts[1] < 0)
                            {
                                counts[0]--;
                                counts[2]--;
                                counts[1] = result.BottomLayerCount - 4 - counts[0] - counts[2];
                            }
                        }
                    }

                    if (result.TopLayerCount > 4)
                    {
                        if ((result.TopLayerCount % 2) == 1)
                        {
                            // Odd top count, same rule as the bottom, with the results in slots
                            // 3–5.
                            counts[4] = (int)Math.Round(ratios[1] * result.TopLayerCount - 1);
                            if (counts[4] > (result.TopLayerCount - 4)) counts[4] = result.TopLayerCount - 4;
                            if (counts[4] % 2 == 0) counts[4]++;
                            if (counts[4] < 0) counts[4] = 1;
                            counts[3] = (int)Math.Round(0.5 * (result.TopLayerCount - 4 - counts[4]));
                            if (counts[3] < 0) counts[3] = 0;
                            counts[5] = (int)Math.Round(0.5 * (result.TopLayerCount - 4 - counts[4]));
                            if (counts[5] < 0) counts[5] = 0;
                            if (result.TopLayerCount - 4 - counts[4] - counts[3] - counts[5] != 0)
                            {
                                counts[3]++;
                                counts[5]++;
                            }
                        }
                        else
                        {
                            // Even top count: slot 3 uses the right-gap ratio and slot 5 the
                            // left-gap ratio, mirroring the bottom order.
                            counts[3] = (int)Math.Round(ratios[2] * result.TopLayerCount - 1);
                            if (counts[3] < 0) counts[3] = 0;
                            counts[5] = (int)Math.Round(ratios[0] * result.TopLayerCount - 1);
                            if (counts[5] < 0) counts[5] = 0;
                            counts[4] = result.TopLayerCount - 4 - counts[3] - counts[5];
                            if (counts[4] < 0)
                            {
                                counts[3]--;
                                counts[5]--;
                                counts[4] = result.TopLayerCount - 4 - counts[3] - counts[5];
                            }
                        }
                    }
                }
                else
                {
                    // Faces of four bars or fewer have no inner bars, so every count stays zero.
                    counts[0] = 0;
                    counts[1] = 0;
                    counts[2] = 0;
                    counts[3] = 0;
                    counts[4] = 0;
                    counts[5] = 0;
                }

                // X of the inner top bars, corrected for the top diameter as above. The +1
                // converts the 0-based index to a point index.
                point = vectors.Add(coords.GetPoint(startPoints[travZ], firstTop + 1),
                  vectors.Scale(coords.GetPoint(directions[travZ], firstTop + 1),
                  0.5 * (steel.BarRecords[barParams.TopBarIndexes[0]].BarDiameter - steel.BarRecords[barParams.BottomBarIndexes[0]].BarDiameter)));
                double topInnerFirstX = point[0];

                point = vectors.Add(coords.GetPoint(startPoints[travZ], lastTop + 1),
                  vectors.Scale(coords.GetPoint(directions[travZ], lastTop + 1),
                  0.5 * (steel.BarRecords[barParams.TopBarIndexes[0]].BarDiameter - steel.BarRecords[barParams.BottomBarIndexes[0]].BarDiameter)));
                double topInnerLastX = point[0];

                // The pattern gets outer and inner X limits of both faces plus the six counts.
                pattern = new ReinforcementPattern(
                    coords.GetPoint(startPoints[travE], 1)[0],
                    coords.GetPoint(startPoints[travE], startPoints[travE].Length / 3)[0],
                    topLastX,
                    topFirstX,
                    coords.GetPoint(startPoints[travE], firstBottom + 1)[0],
                    coords.GetPoint(startPoints[travE], lastBottom + 1)[0],
                    topInnerFirstX,
                    topInnerLastX,
                    counts);
            }
            else
            {
                // Other modes give only the outer X limits of the two faces.
                pattern = new ReinforcementPattern(
                  coords.GetPoint(startPoints[travE], 1)[0],
                  coords.GetPoint(startPoints[travE], startPoints[travE].Length / 3)[0],
                  topLastX,
                  topFirstX);
            }

            // Section size, cover and stirrup data let the pattern fit the bars inside the
            // stirrup.
            pattern.SetStartSpan(0);
            pattern.SetWidth(geometry.width);
            pattern.SetHeight(geometry.height);

            // The counts are set before any run is added.
            pattern.BottomBarCount = result.BottomLayerCount;
            pattern.TopBarCount = result.TopLayerCount;

            pattern.SetCover(stirrupParams.ConcreteCover);
            pattern.SetStirrupDiameter(steel.BarRecords[stirrupParams.StirrupBarRecord].BarDiameter);
            pattern.SetStirrupBendDiameter(steel.BarRecords[stirrupParams.StirrupBarRecord].BarBendDiameter);

            // longitudinal bars of every span
            for (int span = 0; span < spanCount; span++)
            {
                // Spans after the first start at the far face of their first support.
                if (span > 0)
                {
                    start = coords.GetPointZ(geometry.outline, 1)
                               + geometry.supportPositions[span] + geometry.supportWidths[span] / 2;
                }
                // Spans before the last end at the near face of their next support.
                if (span < spanCount - 1)
                {
                    end = coords.GetPointZ(geometry.outline, 1)
                               + geometry.supportPositions[span + 1] - geometry.supportWidths[span + 1] / 2;
                }
                // The last span always ends at the beam end minus cover, so a single run covers
                // the whole beam.
                if (span == spanCount - 1)
                {
                    end = coords.GetPointZ(geometry.outline, 1)
                               + geometry.supportPositions[geometry.spanCount] + geometry.supportWidths[geometry.spanCount] / 2 - stirrupParams.ConcreteCover;
                }
                startOffset = 0;
                endOffset = 0;
                // A start offset on span 0 means a hooked end, shortened by half a diameter. On
                // later spans the run is extended back by the offset. For example, 300 starts it
                // 300 before the support face.
                if (Math.Abs(barParams.BottomBarStartOffsets[span]) > 0)
                {
                    if (span == 0)
                    {
                        startOffset = 0.5 * steel.BarRecords[barParams.BottomBarIndexes[span]].BarDiameter;
                    }
                    else
                    {
                        startOffset = -barParams.BottomBarStartOffsets[span];
                    }
                }
                // Same rule at the end: the last span is shortened by half a diameter, and inner
                // spans reach past the next face by the offset.
                if (Math.Abs(barParams.BottomBarEndOffsets[span]) > 0)
                {
                    if (span == spanCount - 1)
                    {
                        endOffset = 0.5 * steel.BarRecords[barParams.BottomBarIndexes[span]].BarDiameter;
                    }
                    else
                    {
                        endOffset = -barParams.BottomBarEndOffsets[span];
                    }
                }

                double barDiameter = steel.BarRecords[barParams.BottomBarIndexes[span]].BarDiameter;

                // The top run is shortened by the bottom diameter at both ends, matching the top
                // bars built below.
                pattern.AddBottomRun(barDiameter, start + startOffset, end - endOffset);
                pattern.AddTopRun(steel.BarRecords[barParams.TopBarIndexes[span]].BarDiameter, start + startOffset + barDiameter, end - endOffset - barDiameter);
            }

            // bars of the stirrup groups at the supports
            for (int group = 0; group < geometry.spanCount + 1; group++)
            {
                // One support group per support, spanCount + 1 in all. Groups with no bars add
                // nothing.
                if (barParams.AdditionalBottomBarCounts[group] > 0)
                {
                    startOffset = 0;
                    endOffset = 0;
                    // The first support group starts at the support's outer face plus cover and
                    // runs AdditionalBottomBarEndOffsets[0].
                    if (group == 0)
                    {
                        start = geometry.supportPositions[group] - geometry.supportWidths[group] / 2 + stirrupParams.ConcreteCover;
                        end = start + barParams.AdditionalBottomBarEndOffsets[group];
                    }
                    else if (group == geometry.spanCount)
                    {
                        // The last group ends at its far face minus cover and runs back
                        // AdditionalBottomBarStartOffsets.
                        start = geometry.supportPositions[group] + geometry.supportWidths[group] / 2 - stirrupParams.ConcreteCover - barParams.AdditionalBottomBarStartOffsets[group];
                        end = start + barParams.AdditionalBottomBarStartOffsets[group];
                    }
                    else
                    {
                        // An inner group runs from StartOffset before the support's centre to
                        // EndOffset after it.
                        start = geometry.supportPositions[group] - barParams.AdditionalBottomBarStartOffsets[group];
                        end = start + barParams.AdditionalBottomBarStartOffsets[group] + barParams.AdditionalBottomBarEndOffsets[group];
                    }
                    // The bar count comes from the laid-out group points, not from the configured
                    // count.
                    int count = firstPoints[group].Length / 3;

                    if (group == 0 && barParams.AdditionalBottomBarStartOffsets[group] > 0)
                    {
                        startOffset = 0.5 * steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].BarDiameter;
                    }
                    if (group == geometry.spanCount && barParams.AdditionalBottomBarEndOffsets[group] > 0)
                    {
                        endOffset = steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].BarDiameter;
                    }
                    for (int bar = 0; bar < count; bar++)
                    {
                        direction = coords.GetPoint(firstDirections[group], bar + 1);
                        // Each group bar is moved by half its diameter's difference from the first
                        // bottom diameter, the diameter used for the layout.
                        point = vectors.Add(coords.GetPoint(firstPoints[group], bar + 1),
                          vectors.Scale(direction, 0.5 * (steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].BarDiameter - steel.BarRecords[barParams.BottomBarIndexes[0]].BarDiameter)));
                        // Bottom-face group bars are registered as FirstGroup, in group and bar
                        // order. The build pass reads them back in the same order.
                        pattern.AddFirstGroupBar(RebarType.FirstGroup, steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].BarDiameter,
                          start + startOffset, end - endOffset, coords.GetPointX(point, 1), coords.GetPointY(point, 1));
                    }
                }
                // Top-face support group bars, with the same limits as the bottom groups but the
                // top offsets.
                if (barParams.AdditionalTopBarCounts[group] > 0)
                {
                    startOffset = 0;
                    endOffset = 0;
                    if (group == 0)
                    {
                        start = geometry.supportPositions[group] - geometry.supportWidths[group] / 2 + stirrupParams.ConcreteCover;
                        end = start + barParams.AdditionalTopBarEndOffsets[group];
                    }
                    else if (group == geometry.spanCount)
                    {
                        start = geometry.supportPositions[group] + geometry.supportWidths[group] / 2 - stirrupParams.ConcreteCover - barParams.AdditionalTopBarStartOffsets[group];
                        end = start + barParams.AdditionalTopBarStartOffsets[group];
                    }
                    else
                    {
                        start = geometry.supportPositions[group] - barParams.AdditionalTopBarStartOffsets[group];
                        end = start + barParams.AdditionalTopBarStartOffsets[group] + barParams.AdditionalTopBarEndOffsets[group];
                    }
                    // Top-face counts come from the top-face group points.
                    int count = secondPoints[group].Length / 3;

                    if (group == 0 && barParams.AdditionalTopBarStartOffsets[group] > 0)
                    {
                        startOffset = 0.5 * steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].BarDiameter;
                    }
                    if (group == geometry.spanCount && barParams.AdditionalTopBarEndOffsets[group] > 0)
                    {
                        endOffset = 0.5 * steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].BarDiameter;
                    }
                    for (int bar = 0; bar < count; bar++)
                    {
                        direction = coords.GetPoint(secondDirections[group], bar + 1);
                        point = vectors.Add(coords.GetPoint(secondPoints[group], bar + 1),
                          vectors.Scale(direction, 0.5 * (steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].BarDiameter - steel.BarRecords[barParams.TopBarIndexes[0]].BarDiameter)));
                        pattern.AddOtherGroupBar(RebarType.SecondGroup, steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].BarDiameter,
                          start + startOffset, end - endOffset, coords.GetPointX(point, 1), coords.GetPointY(point, 1));
                    }
                }
            }

            // bars of the intermediate stirrup groups
            intermediateStart = geometry.spanCount + 1;
            // Intermediate groups sit in the slots after the spanCount+1 support groups, one per
            // span.
            for (int span = 0; span < geometry.spanCount; span++)
            {
                if (barParams.AdditionalTopBarCounts[intermediateStart + span] > 0)
                {
                    // Centred on the middle of the clear span. For example, faces at 200 and 5800
                    // with offsets 500 and 500 give 2500 to 3500.
                    start = 0.5 * (geometry.supportPositions[span] + geometry.supportWidths[span] / 2 + geometry.supportPositions[span + 1] - geometry.supportWidths[span + 1] / 2)
                        - barParams.AdditionalTopBarStartOffsets[intermediateStart + span];
                    end = start + barParams.AdditionalTopBarStartOffsets[intermediateStart + span] + barParams.AdditionalTopBarEndOffsets[intermediateStart + span];
                    int count = middlePoints[intermediateStart + span].Length / 3;
                    for (int bar = 0; bar < count; bar++)
                    {
                        direction = coords.GetPoint(middleDirections[intermediateStart + span], bar + 1);
                        point = vectors.Add(coords.GetPoint(middlePoints[intermediateStart + span], bar + 1),
                          vectors.Scale(direction, 0.5 * (steel.BarRecords[barParams.AdditionalTopBarIndexes[intermediateStart + span]].BarDiameter
                          - steel.BarRecords[barParams.AdditionalTopBarIndexes[0]].BarDiameter)));
                        pattern.AddOtherGroupBar(RebarType.Intermediate, steel.BarRecords[barParams.AdditionalTopBarIndexes[intermediateStart + span]].BarDiameter,
                          start, end, coords.GetPointX(point, 1), coords.GetPointY(point, 1));
                    }
                }
            }
            // Computes the X of every registered bar. The GetBottomBars, GetTopBars,
            // GetFirstGroupBars and GetOtherGroupBars lists read below depend on it.
            pattern.LayOutBars();

            // Limits reset to the whole beam for the build pass.
            start = coords.GetPointZ(geometry.outline, 1) + stirrupParams.ConcreteCover;
            end = coords.GetPointZ(geometry.outline, 1) + geometry.supportPositions[geometry.spanCount] + geometry.supportWidths[geometry.spanCount] / 2 - stirrupParams.ConcreteCover;

            // Bar positions are laid out for the first bottom diameter and moved in place on every
            // pass by half the change of diameter from the span before, so each span's bars lie
            // half their diameter's difference from that first bottom diameter off the layout.
            for (int span = 0; span < spanCount; span++)
            {
                // Start points are moved in place, so each pass adds only the step from the
                // previous span's diameter.
                for (int k = 0; k < startPoints[travE].Length / 3; k++)
                {
                    point = vectors.Add(coords.GetPoint(startPoints[travE], k + 1),
                      vectors.Scale(coords.GetPoint(directions[travE], k + 1),
                      0.5 * (steel.BarRecords[barParams.BottomBarIndexes[span]].BarDiameter - steel.BarRecords[barParams.BottomBarIndexes[Math.Max(span - 1, 0)]].BarDiameter)));
                    coords.CopyPoint(startPoints[travE], k + 1, point, 1);
                }
                // For the first span the top step is measured from the first bottom diameter, the
                // diameter used for the layout.
                for (int k = 0; k < startPoints[travZ].Length / 3; k++)
                {
                    point = vectors.Add(coords.GetPoint(startPoints[travZ], k + 1),
                      vectors.Scale(coords.GetPoint(directions[travZ], k + 1),
                      0.5 * (steel.BarRecords[barParams.TopBarIndexes[span]].BarDiameter - steel.BarRecords[span > 0 ? barParams.TopBarIndexes[span - 1] : barParams.BottomBarIndexes[0]].BarDiameter)));
                    coords.CopyPoint(startPoints[travZ], k + 1, point, 1);
                }
                // Same span limits as in the registration pass.
                if (span > 0)
                {
                    start = coords.GetPointZ(geometry.outline, 1) + geometry.supportPositions[span] + geometry.supportWidths[span] / 2;
                }
                if (span < spanCount - 1)
                {
                    end = coords.GetPointZ(geometry.outline, 1) + geometry.supportPositions[span + 1] - geometry.supportWidths[span + 1] / 2;
                }
                if (span == spanCount - 1)
                {
                    end = coords.GetPointZ(geometry.outline, 1) + geometry.supportPositions[geometry.spanCount] + geometry.supportWidths[geometry.spanCount] / 2 - stirrupParams.ConcreteCover;
                }

                // bottom bars
                segment = new double[6];
                // A plain bar has two points. A hook at one end adds a third, and hooks at both
                // ends give four.
                hasStart = false;
                hasEnd = false;
                shift = 0;
                // One array per span, with BottomLayerCount bars in each.
                result.BottomLayerBars[span] = new BarHookData[result.BottomLayerCount];
                startOffset = 0;
                endOffset = 0;
                // A start hook puts its leg at point 1 (shift 1), so the straight run moves to
                // points 2 and 3.
                if (Math.Abs(barParams.BottomBarStartOffsets[span]) > 0)
                {
                    if (span == 0)
                    {
                        shift = 1;
                        hasStart = true;
                        segment = new double[9];
                        startOffset = 0.5 * steel.BarRecords[barParams.BottomBarIndexes[span]].BarDiameter;
                    }
                    else
                    {
                        startOffset = -barParams.BottomBarStartOffsets[span];
                    }
                }
                // An end hook adds a point after the straight run.
                if (Math.Abs(barParams.BottomBarEndOffsets[span]) > 0)
                {
                    if (span == spanCount - 1)
                    {
                        hasEnd = true;
                        segment = new double[9];
                        endOffset = 0.5 * steel.BarRecords[barParams.BottomBarIndexes[span]].BarDiameter;
                    }
                    else
                    {
                        endOffset = -barParams.BottomBarEndOffsets[span];
                    }
                }
                // With both hooks the segment holds four points.
                if (hasStart && hasEnd)
                {
                    segment = new double[12];
                }
                // The hook leg follows the first and last bar directions (their sum, made a unit
                // vector): across the face, as the X of every point is the bar's own below.
                sideDirection = vectors.Normalize(vectors.Add(coords.GetPoint(directions[travE], 1), coords.GetPoint(directions[travE], result.BottomLayerCount)));
                for (int bar = 0; bar < result.BottomLayerCount; bar++)
                {
                    direction = coords.GetPoint(directions[travE], bar + 1);
                    direction.CopyTo(startDirection, 0);
                    direction.CopyTo(endDirection, 0);
                    // The straight run uses the same start and end Z as the registered run.
                    coords.SetPoint(segment, 1 + shift, coords.GetPointX(startPoints[travE], bar + 1), coords.GetPointY(startPoints[travE], bar + 1), start + startOffset);
                    coords.SetPoint(segment, 2 + shift, coords.GetPointX(startPoints[travE], bar + 1), coords.GetPointY(startPoints[travE], bar + 1), end - endOffset);
                    if (hasStart)
                    {
                        // The start hook leg runs from the run's start point along sideDirection
                        // by the offset, and the start direction becomes +Z.
                        point = vectors.Add(coords.GetPoint(segment, 2), vectors.Scale(sideDirection, barParams.BottomBarStartOffsets[span]));
                        coords.CopyPoint(segment, 1, point, 1);
                        // Without an end hook, the end direction follows sideDirection.
                        coords.SetPoint(startDirection, 1, 0, 0, 1);
                        if (!hasEnd)
                        {
                            sideDirection.CopyTo(endDirection, 0);
                        }
                    }
                    // The end hook leg runs from the run's end point, and the end direction
                    // becomes −Z.
                    if (hasEnd)
                    {
                        point = vectors.Add(coords.GetPoint(segment, 2 + shift), vectors.Scale(sideDirection, barParams.BottomBarEndOffsets[span]));
                        coords.CopyPoint(segment, 3 + shift, point, 1);
                        coords.SetPoint(endDirection, 1, 0, 0, -1);
                        if (!hasStart)
                        {
                            sideDirection.CopyTo(startDirection, 0);
                        }
                    }
                    // X comes from the pattern, whose bottom bars are stored span after span. For
                    // example, with 4 bars per span, bar 2 of span 1 is entry 6. Every point, hook
                    // legs included, gets that X.
                    xPosition = pattern.GetBottomBars()[bar + span * result.BottomLayerCount].X;
                    for (int k = 0; k < segment.GetLength(0) / 3; k++)
                    {
                        segment[k * 3] = xPosition;
                    }
                    // The point count is 2 plus one per hook, matching the segment size chosen
                    // above.
                    segmentBuilder = new RebarSegmentBuilder(
                      segment, direction, startDirection, endDirection, 2 + (hasStart ? 1 : 0) + (hasEnd ? 1 : 0),
                      steel.BarRecords[barParams.BottomBarIndexes[span]].StartHookDegrees, steel.BarRecords[barParams.BottomBarIndexes[span]].EndHookDegrees,
                      steel.BarRecords[barParams.BottomBarIndexes[span]].BarDiameter, steel.BarRecords[barParams.BottomBarIndexes[span]].SteelName,
                      steel.BarRecords[barParams.BottomBarIndexes[span]].BarBendDiameter, steel.BarRecords[barParams.BottomBarIndexes[span]].BarHookBendDiameter, barParams.BottomBarIndexes[span],
                      steel.BarRecords[barParams.BottomBarIndexes[span]].StartHookLength,
                      steel.BarRecords[barParams.BottomBarIndexes[span]].EndHookLength);
                    result.BottomLayerBars[span][bar] = segmentBuilder.GetBar();
                }

                // top bars
                segment = new double[6];
                // Top bars are stored end first: point 1+shift is at the end Z and point 2+shift
                // at the start Z. That is why an end hook is checked first and sets shift.
                hasStart = false;
                hasEnd = false;
                shift = 0;
                result.TopLayerBars[span] = new BarHookData[result.TopLayerCount];
                startOffset = 0;
                endOffset = 0;
                // An end hook on the last span becomes point 1. An inner span is extended past its
                // next support face.
                if (Math.Abs(barParams.TopBarEndOffsets[span]) > 0)
                {
                    if (span == spanCount - 1)
                    {
                        shift = 1;
                        hasEnd = true;
                        segment = new double[9];
                        endOffset = 0.5 * steel.BarRecords[barParams.TopBarIndexes[span]].BarDiameter;
                    }
                    else
                    {
                        endOffset = -barParams.TopBarEndOffsets[span];
                    }
                }
                // A start hook on span 0 becomes the last point.
                if (Math.Abs(barParams.TopBarStartOffsets[span]) > 0)
                {
                    if (span == 0)
                    {
                        hasStart = true;
                        segment = new double[9];
                        startOffset = 0.5 * steel.BarRecords[barParams.TopBarIndexes[span]].BarDiameter;
                    }
                    else
                    {
                        startOffset = -barParams.TopBarStartOffsets[span];
                    }
                }
                if (hasStart && hasEnd)
                {
                    segment = new double[12];
                }
                sideDirection = vectors.Normalize(vectors.Add(coords.GetPoint(directions[travZ], 1), coords.GetPoint(directions[travZ], result.TopLayerCount)));
                // Top runs are shortened at both ends by the first bottom bar's ShapeDiameter.
                // This needs at least one bottom bar in span 0.
                double barOffset = result.BottomLayerBars[0][0].ShapeDiameter;
                for (int bar = 0; bar < result.TopLayerCount; bar++)
                {
                    direction = coords.GetPoint(directions[travZ], bar + 1);
                    direction.CopyTo(startDirection, 0);
                    direction.CopyTo(endDirection, 0);
                    // Point 1+shift is the end of the run and point 2+shift its start.
                    coords.SetPoint(segment, 1 + shift, coords.GetPointX(startPoints[travZ], bar + 1), coords.GetPointY(startPoints[travZ], bar + 1), end - endOffset - barOffset);
                    coords.SetPoint(segment, 2 + shift, coords.GetPointX(startPoints[travZ], bar + 1), coords.GetPointY(startPoints[travZ], bar + 1), start + startOffset + barOffset);
                    if (hasEnd)
                    {
                        // The end hook leg runs from point 2, the end of the run, and the start
                        // direction becomes −Z.
                        point = vectors.Add(coords.GetPoint(segment, 2), vectors.Scale(sideDirection, barParams.TopBarEndOffsets[span]));
                        coords.CopyPoint(segment, 1, point, 1);
                        coords.SetPoint(startDirection, 1, 0, 0, -1);
                        if (!hasStart)
                        {
                            sideDirection.CopyTo(endDirection, 0);
                        }
                    }
                    if (hasStart)
                    {
                        // The start hook leg runs from the run's start point, and the end
                        // direction becomes +Z.
                        point = vectors.Add(coords.GetPoint(segment, 2 + shift), vectors.Scale(sideDirection, barParams.TopBarStartOffsets[span]));
                        coords.CopyPoint(segment, 3 + shift, point, 1);
                        coords.SetPoint(endDirection, 1, 0, 0, 1);
                        if (!hasEnd)
                        {
                            sideDirection.CopyTo(startDirection, 0);
                        }
                    }
                    // Top X values are read in reverse within each span. For example, with 4 bars,
                    // bar 0 of span 1 reads entry 3 + 4 = 7.
                    xPosition = pattern.GetTopBars()[result.TopLayerCount - bar - 1 + span * result.TopLayerCount].X;
                    for (int k = 0; k < segment.GetLength(0) / 3; k++)
                    {
                        segment[k * 3] = xPosition;
                    }
                    segmentBuilder = new RebarSegmentBuilder(
                      segment, direction, startDirection, endDirection, 2 + (hasStart ? 1 : 0) + (hasEnd ? 1 : 0),
                      steel.BarRecords[barParams.TopBarIndexes[span]].StartHookDegrees, steel.BarRecords[barParams.TopBarIndexes[span]].EndHookDegrees,
                      steel.BarRecords[barParams.TopBarIndexes[span]].BarDiameter, steel.BarRecords[barParams.TopBarIndexes[span]].SteelName,
                      steel.BarRecords[barParams.TopBarIndexes[span]].BarBendDiameter, steel.BarRecords[barParams.TopBarIndexes[span]].BarHookBendDiameter, barParams.TopBarIndexes[span],
                      steel.BarRecords[barParams.TopBarIndexes[span]].StartHookLength,
                      steel.BarRecords[barParams.TopBarIndexes[span]].EndHookLength);
                    result.TopLayerBars[span][bar] = segmentBuilder.GetBar();
                }
            }

            // side bars
            start = coords.GetPointZ(geometry.outline, 1) + stirrupParams.ConcreteCover;
            // Side bars run the full beam length.
            end = coords.GetPointZ(geometry.outline, 1) + geometry.supportPositions[geometry.spanCount] + geometry.supportWidths[geometry.spanCount] / 2 - stirrupParams.ConcreteCover;
            for (int side = 0; side < startPoints.Length; side++)
            {
                // Every edge other than the bottom and top sides adds side bars.
                if (side != travE && side != travZ)
                {
                    // Points 1 and n of each edge are the corner bars, already built, so only
                    // points 2 to n−1 are taken. For example, 4 points give points 2 and 3.
                    for (int k = 2; k < startPoints[side].Length / 3; k++)
                    {
                        otherCount++;
                        coords.CopyPoint(otherDirections, otherCount, directions[side], k);
                        // Each point is corrected by half the side bar diameter minus the first
                        // bottom diameter.
                        point = vectors.Add(coords.GetPoint(startPoints[side], k),
                          vectors.Scale(coords.GetPoint(directions[side], k),
                          0.5 * (steel.BarRecords[barParams.SideBarIndex].BarDiameter - steel.BarRecords[barParams.BottomBarIndexes[0]].BarDiameter)));
                        coords.CopyPoint(otherPoints, otherCount, point, 1);
                    }
                }
            }
            // Side bars are straight two-point runs with one direction for the body and both ends.
            segment = new double[6];
            if (otherCount > 0)
            {
                result.SideFaceBarCount = otherCount;
                result.SideFaceBars = new BarHookData[result.SideFaceBarCount];
                for (int bar = 0; bar < result.SideFaceBarCount; bar++)
                {
                    coords.SetPoint(segment, 1, coords.GetPointX(otherPoints, bar + 1), coords.GetPointY(otherPoints, bar + 1), start);
                    coords.SetPoint(segment, 2, coords.GetPointX(otherPoints, bar + 1), coords.GetPointY(otherPoints, bar + 1), end);
                    direction = coords.GetPoint(otherDirections, bar + 1);
                    segmentBuilder = new RebarSegmentBuilder(
                      segment, direction, direction, direction, 2,
                      steel.BarRecords[barParams.SideBarIndex].StartHookDegrees, steel.BarRecords[barParams.SideBarIndex].EndHookDegrees,
                      steel.BarRecords[barParams.SideBarIndex].BarDiameter, steel.BarRecords[barParams.SideBarIndex].SteelName,
                      steel.BarRecords[barParams.SideBarIndex].BarBendDiameter, steel.BarRecords[barParams.SideBarIndex].BarHookBendDiameter, barParams.SideBarIndex,
                      steel.BarRecords[barParams.SideBarIndex].StartHookLength,
                      steel.BarRecords[barParams.SideBarIndex].EndHookLength);
                    result.SideFaceBars[bar] = segmentBuilder.GetBar();
                }
            }

            // end section bars
            if (shrinkageParams.EndSectionOn)
            {
                // Each end-section bar is a straight run over the whole beam along the link.
                result.EndSectionBarCount = endPoints.Length / 3;
                result.EndSectionBars = new BarHookData[result.EndSectionBarCount];
                for (int bar = 0; bar < result.EndSectionBarCount; bar++)
                {
                    coords.SetPoint(segment, 1, coords.GetPointX(endPoints, bar + 1), coords.GetPointY(endPoints, bar + 1), start);
                    coords.SetPoint(segment, 2, coords.GetPointX(endPoints, bar + 1), coords.GetPointY(endPoints, bar + 1), end);
                    direction = coords.GetPoint(endDirections, bar + 1);
                    segmentBuilder = new RebarSegmentBuilder(
                      segment, direction, direction, direction, 2,
                      steel.BarRecords[shrinkageParams.EndSectionBarRecord].StartHookDegrees, steel.BarRecords[shrinkageParams.EndSectionBarRecord].EndHookDegrees,
                      steel.BarRecords[shrinkageParams.EndSectionBarRecord].BarDiameter, steel.BarRecords[shrinkageParams.EndSectionBarRecord].SteelName,
                      steel.BarRecords[shrinkageParams.EndSectionBarRecord].BarBendDiameter, steel.BarRecords[shrinkageParams.EndSectionBarRecord].BarHookBendDiameter, shrinkageParams.EndSectionBarRecord,
                      steel.BarRecords[shrinkageParams.EndSectionBarRecord].StartHookLength,
                      steel.BarRecords[shrinkageParams.EndSectionBarRecord].EndHookLength);
                    result.EndSectionBars[bar] = segmentBuilder.GetBar();
                }
            }

            // bars of the stirrup groups
            double baseZ = coords.GetPointZ(geometry.outline, 1);
            // Group bar Z values are measured from the outline's first Z, added as baseZ below.
            int firstCounter = 0;
            int secondCounter = 0;
            // AdditionalTopBarCounts and AdditionalTopBars get one slot per support, filled from
            // the bottom-face group points.
            result.AdditionalTopBarCounts = new int[geometry.spanCount + 1];
            result.AdditionalTopBars = new BarHookData[geometry.spanCount + 1][];
            // AdditionalBottomBar arrays get 2·spanCount+1 slots: support groups from the top-face
            // points first, then one intermediate group per span.
            result.AdditionalBottomBarCounts = new int[geometry.spanCount + 1 + geometry.spanCount];
            result.AdditionalBottomBars = new BarHookData[geometry.spanCount + 1 + geometry.spanCount][];
            for (int group = 0; group < geometry.spanCount + 1; group++)
            {
                // Groups with no bars keep a count of zero and a null array.
                if (barParams.AdditionalBottomBarCounts[group] > 0)
                {
                    startOffset = 0;
                    endOffset = 0;
                    segment = new double[6];
                    shift = 0;
                    hasHook = false;
                    hookLength = 0;
                    // Same limits as in the registration pass.
                    if (group == 0)
                    {
                        start = geometry.supportPositions[group] - geometry.supportWidths[group] / 2 + stirrupParams.ConcreteCover;
                        end = start + barParams.AdditionalBottomBarEndOffsets[group];
                    }
                    else if (group == geometry.spanCount)
                    {
                        start = geometry.supportPositions[group] + geometry.supportWidths[group] / 2 - stirrupParams.ConcreteCover - barParams.AdditionalBottomBarStartOffsets[group];
                        end = start + barParams.AdditionalBottomBarStartOffsets[group];
                    }
                    else
                    {
                        start = geometry.supportPositions[group] - barParams.AdditionalBottomBarStartOffsets[group];
                        end = start + barParams.AdditionalBottomBarStartOffsets[group] + barParams.AdditionalBottomBarEndOffsets[group];
                    }
                    // Count taken from the bottom-face group points, as registered.
                    result.AdditionalTopBarCounts[group] = firstPoints[group].Length / 3;
                    result.AdditionalTopBars[group] = new BarHookData[result.AdditionalTopBarCounts[group]];

                    // A start hook on group 0 takes point 1 (shift 1), and its leg length is the
                    // start offset.
                    if (group == 0 && barParams.AdditionalBottomBarStartOffsets[group] > 0)
                    {
                        shift = 1;
                        hasHook = true;
                        hookLength = barParams.AdditionalBottomBarStartOffsets[group];
                        startOffset = 0.5 * steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].BarDiameter;
                    }
                    // An end hook on the last group becomes point 3, after the run.
                    if (group == geometry.spanCount && barParams.AdditionalBottomBarEndOffsets[group] > 0)
                    {
                        hasHook = true;
                        hookLength = barParams.AdditionalBottomBarEndOffsets[group];
                        endOffset = 0.5 * steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].BarDiameter;
                    }

                    // Either hook needs three points. One group cannot get both hooks unless
                    // spanCount is 0.
                    if (hasHook)
                    {
                        segment = new double[9];
                    }
                    for (int bar = 0; bar < result.AdditionalTopBarCounts[group]; bar++)
                    {
                        direction = coords.GetPoint(firstDirections[group], bar + 1);
                        direction.CopyTo(startDirection, 0);
                        direction.CopyTo(endDirection, 0);

                        // Same half-diameter correction as in the registration pass.
                        point = vectors.Add(coords.GetPoint(firstPoints[group], bar + 1),
                          vectors.Scale(direction, 0.5 * (steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].BarDiameter - steel.BarRecords[barParams.BottomBarIndexes[0]].BarDiameter)));
                        coords.SetPoint(segment, 1 + shift, coords.GetPointX(point, 1), coords.GetPointY(point, 1),
                                 baseZ + start + startOffset);
                        coords.SetPoint(segment, 2 + shift, coords.GetPointX(point, 1), coords.GetPointY(point, 1),
                                 baseZ + end - endOffset);
                        if (hasHook)
                        {
                            // The leg starts at point 2 and runs along the bar's own direction by
                            // hookLength. Point 2 is the run's start when shift is 1, and the
                            // run's end when shift is 0.
                            point = vectors.Add(coords.GetPoint(segment, 2), vectors.Scale(startDirection, hookLength));
                            // −2·shift+3 gives slot 1 for the start hook and slot 3 for the end
                            // hook.
                            coords.CopyPoint(segment, -2 * shift + 3, point, 1);
                            // The first group's start leg points +Z, and the last group's end leg
                            // points −Z.
                            if (group == 0)
                            {
                                coords.SetPoint(startDirection, 1, 0, 0, 1);
                                direction.CopyTo(endDirection, 0);
                            }
                            else
                            {
                                coords.SetPoint(endDirection, 1, 0, 0, -1);
                                direction.CopyTo(startDirection, 0);
                            }
                        }

                        // The counter runs across all groups in the order they were registered as
                        // FirstGroup.
                        xPosition = pattern.GetFirstGroupBars()[firstCounter++].X;
                        for (int k = 0; k < segment.GetLength(0) / 3; k++)
                        {
                            segment[k * 3] = xPosition;
                        }

                        segmentBuilder = new RebarSegmentBuilder(
                          segment, direction, startDirection, endDirection, 2 + (hasHook ? 1 : 0),
                          steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].StartHookDegrees, steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].EndHookDegrees,
                          steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].BarDiameter, steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].SteelName,
                          steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].BarBendDiameter, steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].BarHookBendDiameter, barParams.AdditionalBottomBarIndexes[group],
                          steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].StartHookLength,
                          steel.BarRecords[barParams.AdditionalBottomBarIndexes[group]].EndHookLength);

                        result.AdditionalTopBars[group][bar] = segmentBuilder.GetBar();
                    }
                }
                // Top-face support groups go into AdditionalBottomBars at the same group index.
                if (barParams.AdditionalTopBarCounts[group] > 0)
                {
                    segment = new double[6];
                    hasHook = false;
                    shift = 0;
                    startOffset = 0;
                    endOffset = 0;
                    hookLength = 0;
                    if (group == 0)
                    {
                        start = geometry.supportPositions[group] - geometry.supportWidths[group] / 2 + stirrupParams.ConcreteCover;
                        end = start + barParams.AdditionalTopBarEndOffsets[group];
                    }
                    else if (group == geometry.spanCount)
                    {
                        start = geometry.supportPositions[group] + geometry.supportWidths[group] / 2 - stirrupParams.ConcreteCover - barParams.AdditionalTopBarStartOffsets[group];
                        end = start + barParams.AdditionalTopBarStartOffsets[group];
                    }
                    else
                    {
                        start = geometry.supportPositions[group] - barParams.AdditionalTopBarStartOffsets[group];
                        end = start + barParams.AdditionalTopBarStartOffsets[group] + barParams.AdditionalTopBarEndOffsets[group];
                    }
                    // Count taken from the top-face group points.
                    result.AdditionalBottomBarCounts[group] = secondPoints[group].Length / 3;
                    result.AdditionalBottomBars[group] = new BarHookData[result.AdditionalBottomBarCounts[group]];

                    // Hook rule as for the bottom-face groups, using the top offsets.
                    if (group == 0 && barParams.AdditionalTopBarStartOffsets[group] > 0)
                    {
                        shift = 1;
                        hasHook = true;
                        hookLength = barParams.AdditionalTopBarStartOffsets[group];
                        startOffset = 0.5 * steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].BarDiameter;
                    }
                    if (group == geometry.spanCount && barParams.AdditionalTopBarEndOffsets[group] > 0)
                    {
                        hasHook = true;
                        hookLength = barParams.AdditionalTopBarEndOffsets[group];
                        endOffset = 0.5 * steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].BarDiameter;
                    }

                    if (hasHook)
                    {
                        segment = new double[9];
                    }
                    for (int bar = 0; bar < result.AdditionalBottomBarCounts[group]; bar++)
                    {
                        direction = coords.GetPoint(secondDirections[group], bar + 1);
                        direction.CopyTo(startDirection, 0);
                        direction.CopyTo(endDirection, 0);

                        point = vectors.Add(coords.GetPoint(secondPoints[group], bar + 1),
                          vectors.Scale(direction, 0.5 * (steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].BarDiameter - steel.BarRecords[barParams.BottomBarIndexes[0]].BarDiameter)));
                        coords.SetPoint(segment, 1 + shift, coords.GetPointX(point, 1), coords.GetPointY(point, 1),
                                 baseZ + start + startOffset);
                        coords.SetPoint(segment, 2 + shift, coords.GetPointX(point, 1), coords.GetPointY(point, 1),
                                 baseZ + end - endOffset);
                        if (hasHook)
                        {
                            // The leg uses the bar's direction, but the direction at the hooked
                            // end is then set to +Y (0,1,0) rather than to the bar's direction.
                            point = vectors.Add(coords.GetPoint(segment, 2), vectors.Scale(startDirection, hookLength));
                            coords.CopyPoint(segment, -2 * shift + 3, point, 1);
                            // Group 0 gets +Z at the start, and the last group −Z at the end.
                            if (group == 0)
                            {
                                coords.SetPoint(startDirection, 1, 0, 0, 1);
                                coords.SetPoint(endDirection, 1, 0, 1, 0);
                            }
                            else
                            {
                                coords.SetPoint(endDirection, 1, 0, 0, -1);
                                coords.SetPoint(startDirection, 1, 0, 1, 0);
                            }
                        }

                        // This counter is shared with the intermediate groups, which were
                        // registered after all support groups, so the order matches.
                        xPosition = pattern.GetOtherGroupBars()[secondCounter++].X;
                        for (int k = 0; k < segment.GetLength(0) / 3; k++)
                        {
                            segment[k * 3] = xPosition;
                        }
                        // The points are reversed, so the start and end directions, hook angles
                        // and hook lengths are passed in swapped order to match.
                        coords.ReversePoints(ref segment);

                        segmentBuilder = new RebarSegmentBuilder(
                          segment, direction, endDirection, startDirection, 2 + (hasHook ? 1 : 0),
                          steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].EndHookDegrees, steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].StartHookDegrees,
                          steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].BarDiameter, steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].SteelName,
                          steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].BarBendDiameter, steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].BarHookBendDiameter, barParams.AdditionalTopBarIndexes[group],
                          steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].EndHookLength, steel.BarRecords[barParams.AdditionalTopBarIndexes[group]].StartHookLength);

                        result.AdditionalBottomBars[group][bar] = segmentBuilder.GetBar();
                    }
                }
            }

            // bars of the intermediate stirrup groups
            segment = new double[6];
            // Intermediate groups start after the spanCount+1 support slots.
            intermediateStart = geometry.spanCount + 1;
            for (int span = 0; span < geometry.spanCount; span++)
            {
                if (barParams.AdditionalTopBarCounts[intermediateStart + span] > 0)
                {
                    // Centred on the middle of the clear span, as in the registration pass, with
                    // no hooks.
                    start = 0.5 * (geometry.supportPositions[span] + geometry.supportWidths[span] / 2 + geometry.supportPositions[span + 1] - geometry.supportWidths[span + 1] / 2)
                        - barParams.AdditionalTopBarStartOffsets[intermediateStart + span];
                    end = start + barParams.AdditionalTopBarStartOffsets[intermediateStart + span] + barParams.AdditionalTopBarEndOffsets[intermediateStart + span];
                    // Count taken from the intermediate layout points.
                    result.AdditionalBottomBarCounts[intermediateStart + span] = middlePoints[intermediateStart + span].Length / 3;
                    result.AdditionalBottomBars[intermediateStart + span] = new BarHookData[result.AdditionalBottomBarCounts[intermediateStart + span]];
                    for (int bar = 0; bar < result.AdditionalBottomBarCounts[intermediateStart + span]; bar++)
                    {
                        direction = coords.GetPoint(middleDirections[intermediateStart + span], bar + 1);
                        point = vectors.Add(coords.GetPoint(middlePoints[intermediateStart + span], bar + 1),
                          vectors.Scale(direction, 0.5 * (steel.BarRecords[barParams.AdditionalTopBarIndexes[intermediateStart + span]].BarDiameter
                          - steel.BarRecords[barParams.AdditionalTopBarIndexes[0]].BarDiameter)));
                        coords.SetPoint(segment, 1, coords.GetPointX(point, 1), coords.GetPointY(point, 1),
                                 baseZ + start);
                        coords.SetPoint(segment, 2, coords.GetPointX(point, 1), coords.GetPointY(point, 1),
                                 baseZ + end);

                        // Continues the shared counter after the support groups.
                        xPosition = pattern.GetOtherGroupBars()[secondCounter++].X;
                        for (int k = 0; k < segment.GetLength(0) / 3; k++)
                        {
                            segment[k * 3] = xPosition;
                        }
                        // Reversed like the support groups, with the hook data swapped to match.
                        coords.ReversePoints(ref segment);

                        segmentBuilder = new RebarSegmentBuilder(
                          segment, direction, direction, direction, 2,
                          steel.BarRecords[barParams.AdditionalTopBarIndexes[intermediateStart + span]].EndHookDegrees, steel.BarRecords[barParams.AdditionalTopBarIndexes[intermediateStart + span]].StartHookDegrees,
                          steel.BarRecords[barParams.AdditionalTopBarIndexes[intermediateStart + span]].BarDiameter, steel.BarRecords[barParams.AdditionalTopBarIndexes[intermediateStart + span]].SteelName,
                          steel.BarRecords[barParams.AdditionalTopBarIndexes[intermediateStart + span]].BarBendDiameter, steel.BarRecords[barParams.AdditionalTopBarIndexes[intermediateStart + span]].BarHookBendDiameter, barParams.AdditionalTopBarIndexes[intermediateStart + span],
                          steel.BarRecords[barParams.AdditionalTopBarIndexes[intermediateStart + span]].EndHookLength,
                          steel.BarRecords[barParams.AdditionalTopBarIndexes[intermediateStart + span]].StartHookLength);

                        result.AdditionalBottomBars[intermediateStart + span][bar] = segmentBuilder.GetBar();
                    }
                }
            }
        }

        /// <summary>
        /// Returns the 0-based index of the point whose X is closest to a. A tie keeps the earlier
        /// point, and an empty array gives −1. For example, X values 0, 100 and 200 with a = 130
        /// give 1.
        /// </summary>
        int FindNearestByX(double[] points, double a)
        {
            int result = -1;
            // With no points the loop is skipped and −1 is returned.
            if (points.GetLength(0) > 0)
            {
                int nP = points.GetLength(0) / 3;
                double distance = 0;
                double minDistance = 0;

                for (int i = 0; i < nP; i++)
                {
                    distance = Math.Abs(coords.GetPoint(points, i + 1)[0] - a);

                    // The first point sets the starting minimum.
                    if (i == 0)
                    {
                        minDistance = distance;
                        result = 0;
                    }
                    else if (distance < minDistance)
                    {
                        // Only a strictly smaller distance replaces the best point.
                        minDistance = distance;
                        result = i;
                    }
                }
            }
            // The index is 0-based, so callers add 1 before using it as a point index.
            return result;
        }
        #endregion
    }
}
