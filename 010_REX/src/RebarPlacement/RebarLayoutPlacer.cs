/*
 * Writes column reinforcement into the drawing element's reinforcement model from the extension's
 * column data. CreateReinforcement walks the added bars, extra bars, stirrups and secondary
 * reinforcement, and for each set chooses a path by the first item's label or mark. A non-empty
 * label (and, for stirrups, a mark other than "RoundStirrup") builds a parameter bar shape and a
 * distribution, then appends an item that links them. An empty label hands the work to inherited
 * creation methods instead. Every length is converted from UserUnit to InternalUnit, and the shape
 * and distribution helpers return 0 on any exception.
 */
using System;
using System.Collections.Generic;

namespace RebarPlacement
{
    internal class RebarLayoutPlacer : ColumnDrawing.ColumnDrawer3d
    {
        /// <summary>
        /// Set at the start of CreateReinforcement and read by GroupCongruentBars, so the grouping
        /// step only works after that assignment.
        /// </summary>
        private ReinforcedColumn.ColumnReinforcementData data;
        /// <summary>
        /// Filled by ClassifyBars, these are positions in the added-bar list that SelectBars uses
        /// to pick the main and extra bars.
        /// </summary>
        private int[] mainBarIndices;
        private int[] extraBarIndices;
        /// <summary>
        /// Results of SelectBars; extraBars stays null when ClassifyBars reports no extra bars.
        /// </summary>
        private RebarBars.RebarBar[] mainBars;
        private RebarBars.RebarBar[] extraBars;

        public RebarLayoutPlacer(Rcad.Common.RCADSystem _sys, System.Collections.SortedList _param, Rcad.Common.EUnit _unit, Rcad.Common.EUnit _massunit, REX.Common.REXExtensionObject ext, bool _debugMode) : base(_sys, _param, _unit, _massunit, ext, _debugMode)
        {
        }

        /// <summary>
        /// Same as the constructor above with debug mode turned off.
        /// </summary>
        public RebarLayoutPlacer(Rcad.Common.RCADSystem _sys, System.Collections.SortedList _param, Rcad.Common.EUnit _unit, Rcad.Common.EUnit _massunit, REX.Common.REXExtensionObject ext) : this(_sys, _param, _unit, _massunit, ext, false)
        {
        }

        public override void OnRefresh()
        {
            base.OnRefresh();
        }

        /// <summary>
        /// Builds every reinforcement item for the column in one pass: added bars first, then
        /// secondary stirrups, then secondary bars, each writing into the same DrawingElement.
        /// </summary>
        protected override void CreateReinforcement()
        {
            data = ((ColumnReinforcement.Calculation.ColumnReinforcementExtension)this.HostExtension.ThisExtension).GetExtensionData();
            // Added bars are processed only when enabled and HasExtraData is false; the secondary
            // reinforcement block below runs independently of this check.
            if (data.AddedBars.IsEnabled() && !data.HasExtraData)
            {
                bool hasExtraBars = false;
                // Besides the index arrays, this fills the inherited MainBars and backUpValues2
                // fields, which the empty-label fallback calls below pass on.
                ReinforcementColumnDrawing.ColumnSectionDrawer.ClassifyBars(ColumnParams, columnSection.Nodes, out MainBars, out backUpValues2, out mainBarIndices, out extraBarIndices, out hasExtraBars);
                SelectBars(data.AddedBars.Bars(), extraBarIndices, mainBarIndices, hasExtraBars, out extraBars, out mainBars);
                if (mainBars != null)
                {
                    // Only the first bar's label decides the path for the whole set; an empty
                    // label sends the set to the inherited free-bar creation.
                    if (mainBars[0].Label != "")
                    {
                        PlaceBarSet(mainBars);
                    }
                    else
                    {
                        CreateFreeBar(MainBars);
                    }
                }

                if (hasExtraBars && extraBars != null)
                {
                    if (extraBars[0].Label != "")
                    {
                        PlaceBarSet(extraBars);
                    }
                    else
                    {
                        CreateFreeBar(backUpValues2);
                    }
                }

                // Extra bars from the added-bar data are a separate list from the extra bars
                // picked by SelectBars, and they are placed as one set.
                if (data.AddedBars.ExtraBars().Count > 0)
                {
                    if (data.AddedBars.ExtraBars()[0].Label != "")
                    {
                        PlaceBarSet(data.AddedBars.ExtraBars().ToArray());
                    }
                    else
                    {
                        CreateFreeBar(columnSection.Edges);
                    }
                }

                // Stirrups are written only when there is exactly one zone layout per stirrup,
                // because PlaceStirrups pairs stirrup i with layout i; with unequal counts neither
                // path runs.
                if (data.AddedBars.Stirrups().Count > 0 && data.AddedBars.Zones().Count == data.AddedBars.Stirrups().Count)
                {
                    // A "RoundStirrup" mark is treated like an empty mark and goes to the
                    // inherited group creation instead of a parameter shape.
                    if (data.AddedBars.Stirrups()[0].Mark != "" && data.AddedBars.Stirrups()[0].Mark != "RoundStirrup")
                    {
                        PlaceStirrups(data.AddedBars.Stirrups().ToArray(), data.AddedBars.Zones().ToArray());
                    }
                    else
                    {
                        CreateBarGroups(columnSection.Parts, columnSection.Cells);
                    }
                }
            }

            if (data.SecondaryReinf.IsEnabled())
            {
                for (int i = 0; i < data.SecondaryReinf.Stirrups().Count; i++)
                {
                    Stirrups.StirrupShape stirrup = data.SecondaryReinf.Stirrups()[i];
                    // Stirrup i uses zone layout i; when the zone list is shorter or that layout
                    // has no zones, the stirrup is placed without zones.
                    if (data.SecondaryReinf.Zones().Count > i && data.SecondaryReinf.Zones()[i].GetZoneCount() > 0)
                    {
                        if (stirrup.Mark != "" && stirrup.Mark != "RoundStirrup")
                        {
                            PlaceZonedStirrup(stirrup, data.SecondaryReinf.Zones()[i]);
                        }
                        else
                        {
                            CreateGroupBars(stirrup.GetGeometryState(), data.SecondaryReinf.Zones()[i].GetZones());
                        }
                    }
                    else if (stirrup.Mark != "" && stirrup.Mark != "RoundStirrup")
                    {
                        // PlaceSingleStirrup wraps the stirrup in a one-zone layout and still
                        // places it through the zoned path.
                        PlaceSingleStirrup(stirrup);
                    }
                    else
                    {
                        CreateDefaultGroupBars(stirrup.GetGeometryState());
                    }
                }

                if (data.SecondaryReinf.Bars().Count > 0)
                {
                    List<List<RebarBars.RebarBar>> list;
                    List<int> order;
                    // Grouping succeeds only when at least one bar has no zones; if every bar is
                    // zoned, the loop at the else branch places each bar by its own layout.
                    if (GroupCongruentBars(out list, out order))
                    {
                        if (list.Count > 0)
                        {
                            int groupIndex = 0;
                            foreach (List<RebarBars.RebarBar> group in list)
                            {
                                // Group 0 holds the zoned bars, and order maps a bar's position in
                                // this group back to its index in Bars(). For example, with bars 1
                                // and 3 zoned, order is [1, 3] and the second bar uses
                                // BarZones()[3].
                                if (groupIndex == 0)
                                {
                                    int barIndex = 0;
                                    foreach (RebarBars.RebarBar bar in group)
                                    {
                                        if (bar.Label != "")
                                        {
                                            PlaceZonedBar(bar, data.SecondaryReinf.BarZones()[order[barIndex]]);
                                        }
                                        else
                                        {
                                            CreateSpacedBars(bar.GetShapeData(), data.SecondaryReinf.BarZones()[order[barIndex]].GetZones());
                                        }

                                        barIndex++;
                                    }
                                }
                                else if (groupIndex == 1)
                                {
                                    foreach (RebarBars.RebarBar bar in group)
                                    {
                                        if (bar.Label != "")
                                        {
                                            PlaceSingleBar(bar);
                                        }
                                        else
                                        {
                                            CreateSingleBar(bar.GetShapeData());
                                        }
                                    }
                                }
                                else if (group[0].Label != "")
                                {
                                    PlaceBarSet(group.ToArray());
                                }
                                else
                                {
                                    // Fallback for an unlabeled congruent group: the shape data of
                                    // every bar is collected so the set is still created as one
                                    // free-bar call.
                                    RebarGeometry.PointPattern[] patterns = new RebarGeometry.PointPattern[group.Count];
                                    for (int k = 0; k < group.Count; k++)
                                    {
                                        patterns[k] = group[k].GetShapeData();
                                    }

                                    CreateFreeBar(patterns);
                                }

                                groupIndex++;
                            }
                        }
                    }
                    else
                    {
                        // No grouping happened, so each bar is paired with its own zone layout by
                        // index, as the stirrups are above.
                        for (int j = 0; j < data.SecondaryReinf.Bars().Count; j++)
                        {
                            RebarBars.RebarBar bar = data.SecondaryReinf.Bars()[j];
                            if (data.SecondaryReinf.BarZones().Count > j && data.SecondaryReinf.BarZones()[j].GetZoneCount() > 0)
                            {
                                if (bar.Label != "")
                                {
                                    PlaceZonedBar(bar, data.SecondaryReinf.BarZones()[j]);
                                }
                                else
                                {
                                    CreateSpacedBars(bar.GetShapeData(), data.SecondaryReinf.BarZones()[j].GetZones());
                                }
                            }
                            else if (bar.Label != "")
                            {
                                PlaceSingleBar(bar);
                            }
                            else
                            {
                                CreateSingleBar(bar.GetShapeData());
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Splits the secondary bars into groups: element 0 holds bars whose zone layout has zones
        /// (group id 0), element 1 holds bars with an empty zone layout or none (id -1) that
        /// found no congruent partner, and each later element holds one set of mutually congruent
        /// bars that share the z axis.
        /// </summary>
        private bool GroupCongruentBars(out List<List<RebarBars.RebarBar>> groups, out List<int> order)
        {
            // Both outputs start empty, so on a false return the caller receives empty lists
            // rather than null.
            groups = new List<List<RebarBars.RebarBar>>();
            order = new List<int>();
            if (data.SecondaryReinf.Bars().Count > 0)
            {
                // Ids start at 0, so a bar is "zoned" when its layout has zones; a bar past the
                // end of the zone list has no layout and counts as unzoned.
                int[] groupIds = new int[data.SecondaryReinf.Bars().Count];
                // Counts bars left at id -1; the array's default of 0 marks every other bar as
                // zoned.
                int unzonedCount = 0;
                for (int i = 0; i < data.SecondaryReinf.Bars().Count; i++)
                {
                    if (data.SecondaryReinf.BarZones().Count <= i || data.SecondaryReinf.BarZones()[i].GetZoneCount() == 0)
                    {
                        groupIds[i] = -1;
                        unzonedCount++;
                    }
                }

                // Grouping runs only when some bar is unzoned; with all bars zoned, nothing is
                // assigned and the method returns false.
                if (unzonedCount > 0)
                {
                    bool changed = true;
                    int nextGroupId = 1;
                    // Each pass assigns the first qualifying pair it finds and then restarts the
                    // scan, and the loop ends when a full scan finds none. For example, with
                    // unzoned congruent bars A, B and C: pass 1 gives A and B id 1; pass 2 starts
                    // from A (now 1) and gives C id 1; pass 3 finds nothing, leaving one group [A,
                    // B, C].
                    while (changed)
                    {
                        changed = false;
                        int firstIndex = -1;
                        foreach (RebarBars.RebarBar first in data.SecondaryReinf.Bars())
                        {
                            firstIndex++;
                            int secondIndex = -1;
                            foreach (RebarBars.RebarBar second in data.SecondaryReinf.Bars())
                            {
                                secondIndex++;
                                // Only bars still at -1 can be absorbed as the second of a pair,
                                // so a bar joins at most one group; the first bar may be any bar
                                // except one at id 0, whose zones the second bar does not have.
                                if (!object.ReferenceEquals(first, second) && groupIds[firstIndex] != 0 && groupIds[secondIndex] == -1 && first.IsCongruentTo(second) && first.MatchesAxis(second, "z"))
                                {
                                    // A first bar still at -1 opens a new group together with its
                                    // partner; a first bar already grouped pulls the partner into
                                    // its own group.
                                    if (groupIds[firstIndex] == -1)
                                    {
                                        groupIds[firstIndex] = nextGroupId;
                                        groupIds[secondIndex] = nextGroupId;
                                        nextGroupId++;
                                    }
                                    else
                                    {
                                        groupIds[secondIndex] = groupIds[firstIndex];
                                    }

                                    changed = true;
                                    // Both breaks restart the outer scan from the first bar, so
                                    // each pass changes at most one bar's id.
                                    break;
                                }
                            }

                            if (changed)
                            {
                                break;
                            }
                        }
                    }

                    // Zoned bars are collected in their original order, and order records each
                    // one's index so the caller can look up its zone layout.
                    List<RebarBars.RebarBar> zonedBars = new List<RebarBars.RebarBar>();
                    for (int j = 0; j < data.SecondaryReinf.Bars().Count; j++)
                    {
                        if (groupIds[j] == 0)
                        {
                            zonedBars.Add(data.SecondaryReinf.Bars()[j]);
                            order.Add(j);
                        }
                    }

                    groups.Add(zonedBars);
                    List<RebarBars.RebarBar> singleBars = new List<RebarBars.RebarBar>();
                    for (int k = 0; k < data.SecondaryReinf.Bars().Count; k++)
                    {
                        if (groupIds[k] == -1)
                        {
                            singleBars.Add(data.SecondaryReinf.Bars()[k]);
                        }
                    }

                    groups.Add(singleBars);
                    // Ids from 1 to nextGroupId - 1 are each given to at least two bars, because a
                    // new id is only created together with a partner.
                    for (int l = 1; l < nextGroupId; l++)
                    {
                        List<RebarBars.RebarBar> group = new List<RebarBars.RebarBar>();
                        for (int m = 0; m < data.SecondaryReinf.Bars().Count; m++)
                        {
                            if (groupIds[m] == l)
                            {
                                group.Add(data.SecondaryReinf.Bars()[m]);
                            }
                        }

                        groups.Add(group);
                    }

                    return true;
                }

                // Reached when no bar is unzoned; the caller then places every bar from its own
                // zone layout.
                return false;
            }

            return false;
        }

        /// <summary>
        /// Copies the bars at the given positions into new arrays. main is always an array,
        /// possibly empty, while extra is left null when withExtra is false.
        /// </summary>
        private void SelectBars(List<RebarBars.RebarBar> bars, int[] extraIndices, int[] mainIndices, bool withExtra, out RebarBars.RebarBar[] extra, out RebarBars.RebarBar[] main)
        {
            extra = null;
            main = null;
            List<RebarBars.RebarBar> list = new List<RebarBars.RebarBar>();
            List<RebarBars.RebarBar> list2 = new List<RebarBars.RebarBar>();
            if (withExtra)
            {
                for (int i = 0; i < extraIndices.Length; i++)
                {
                    list.Add(bars[extraIndices[i]]);
                }

                extra = list.ToArray();
            }

            for (int j = 0; j < mainIndices.Length; j++)
            {
                list2.Add(bars[mainIndices[j]]);
            }

            main = list2.ToArray();
        }

        /// <summary>
        /// Writes a whole set as one item: the shape comes from the first bar, and the distribution
        /// holds every bar's offset and angle relative to that first bar.
        /// </summary>
        private void PlaceBarSet(RebarBars.RebarBar[] _Bar)
        {
            if (_Bar != null)
            {
                RebarBars.RebarBar bar = _Bar[0];
                int shapeIndex = CreateBarShape(bar);
                // The distribution is written before the shape check, so it is created even when
                // the shape fails and no item is appended.
                int distributionIndex = CreateBarDistribution(bar, _Bar);
                if (shapeIndex > 0)
                {
                    RO3dDataLib.IRO3dReItem item = this.DrawingElement.Reinforcement.Items.Append();
                    item.ShapeIdx = shapeIndex;
                    Rcad.Common.RCADPoint origin = base.RcadSystem.Pref.Convert(BarShapes.BarShapeBuilder.PlacementOrigin(bar), this.UserUnit, this.InternalUnit);
                    Rcad.Common.RCADVector[] axes = BarShapes.BarShapeBuilder.PlacementAxes(bar);
                    base.ReinforcementModel.GetElementWriter().SetShapeCoordSystem(item, origin, axes);
                    // A distribution index of 0 means CreateBarDistribution failed, and it is
                    // stored as -1.
                    item.DistributionIdx = ((distributionIndex != 0) ? distributionIndex : (-1));
                    base.ApplyBarPosition(item, default(RO3dDataLib.EROReBarPositionType), new int[] { 1 });
                }
            }
        }

        /// <summary>
        /// Writes the bar as a parameter bar and returns the writer's shape index; any exception
        /// returns 0, which callers read as no shape.
        /// </summary>
        private int CreateBarShape(RebarBars.RebarBar x)
        {
            try
            {
                int result = 0;
                RebarGeometry.PointPattern shape = x.GetShapeData();
                x.GetDimensionValues(out System.Collections.Generic.SortedList<string, double> SortedDim);
                int index;
                // Replaces each value by key while walking by position; assigning to an existing
                // key in a SortedList keeps its key order, so the position index stays valid.
                for (index = 0; index < SortedDim.Values.Count; index++)
                {
                    SortedDim[SortedDim.Keys[index]] = RcadSystem.Pref.Convert(SortedDim.Values[index], UserUnit, InternalUnit);
                }

                // The shape is defined in a local identity frame; each item later sets its real
                // placement through SetShapeCoordSystem.
                Rcad.Common.RCADPoint origin = new Rcad.Common.RCADPoint(0.0, 0.0, 0.0);
                Rcad.Common.RCADVector[] axes = new Rcad.Common.RCADVector[3]
                {
                    new Rcad.Common.RCADVector(1.0, 0.0, 0.0),
                    new Rcad.Common.RCADVector(0.0, 1.0, 0.0),
                    new Rcad.Common.RCADVector(0.0, 0.0, 1.0)
                };

                ReinforcementModel.GetRebarWriter().AddParameterBar(this.DrawingElement, x.Label, shape.Label, RcadSystem.Pref.Convert(shape.Radius, this.UserUnit, this.InternalUnit), SortedDim, origin, axes, shape.StartIndex, shape.EndIndex, RcadSystem.Pref.Convert(shape.StartAngle, this.UserUnit, this.InternalUnit), RcadSystem.Pref.Convert(shape.EndAngle, this.UserUnit, this.InternalUnit), true, out result);
                return result;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Works like CreateBarShape, but uses the detailed writer call so the created bar can be
        /// given the requested stirrup type.
        /// </summary>
        private int CreateStirrupShape(Stirrups.StirrupShape x, RO3dDataLib.EROStirrupType Ebin)
        {
            try
            {
                int result = 0;
                GeometryModel.GeometryState geometry = x.GetGeometryState();
                x.GetDimensions(out System.Collections.Generic.SortedList<string, double> SortedDim);
                int index;
                for (index = 0; index < SortedDim.Values.Count; index++)
                {
                    SortedDim[SortedDim.Keys[index]] = RcadSystem.Pref.Convert(SortedDim.Values[index], UserUnit, InternalUnit);
                }

                Rcad.Common.RCADPoint origin = new Rcad.Common.RCADPoint(0.0, 0.0, 0.0);
                Rcad.Common.RCADVector[] axes = new Rcad.Common.RCADVector[3]
                {
                    new Rcad.Common.RCADVector(1.0, 0.0, 0.0),
                    new Rcad.Common.RCADVector(0.0, 1.0, 0.0),
                    new Rcad.Common.RCADVector(0.0, 0.0, 1.0)
                };

                RO3dDataLib.IRO3dReBar value;
                ReinforcementModel.GetRebarWriter().AddParameterBarDetailed(this.DrawingElement, x.Mark, geometry.Label, RcadSystem.Pref.Convert(geometry.OriginX, this.UserUnit, this.InternalUnit), SortedDim, origin, axes, geometry.StartIndex, geometry.EndIndex, RcadSystem.Pref.Convert(geometry.MinParameter, this.UserUnit, this.InternalUnit), RcadSystem.Pref.Convert(geometry.MaxParameter, this.UserUnit, this.InternalUnit), true, out result, out value); // the bar type: a stirrup is ordinary reinforcement, not prestress
                // Set after creation; if the writer throws, the catch returns 0 and no type is
                // applied.
                value.StirrupType = Ebin;
                return result;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Builds a free distribution from offsets from x's origin to each bar's origin and angles
        /// between x's axis and each bar's axis. With x also first in the array, the first entry is
        /// a zero offset and zero angle; bars at (0,0,0) and (100,0,0) on the same axis give
        /// offsets (0,0,0) and (100,0,0) and angles [0, 0].
        /// </summary>
        private int CreateBarDistribution(RebarBars.RebarBar x, RebarBars.RebarBar[] Bari_o)
        {
            try
            {
                Rcad.Common.RCADPoint org = new Rcad.Common.RCADPoint(RcadSystem.Pref.Convert(x.Placement.Origin, this.UserUnit, this.InternalUnit));
                Rcad.Common.RCADVector zz = new Rcad.Common.RCADVector(x.GetShapeData().AxisVector);
                Rcad.Common.RCADVector[] offsets = new Rcad.Common.RCADVector[Bari_o.Length];
                double[] angles = new double[Bari_o.Length];
                for (int i = 0; i < Bari_o.Length; i++)
                {
                    Rcad.Common.RCADPoint org2 = new Rcad.Common.RCADPoint(RcadSystem.Pref.Convert(Bari_o[i].Placement.Origin, this.UserUnit, this.InternalUnit));
                    offsets[i] = new Rcad.Common.RCADVector(org, org2);
                    Rcad.Common.RCADVector axis = new Rcad.Common.RCADVector(Bari_o[i].GetShapeData().AxisVector);
                    angles[i] = Rcad.Common.RCADVector.Angle(zz, axis);
                }

                // The distribution's direction is the global z axis, whatever the bars' own axes
                // are.
                ReinforcementModel.GetRebarWriter().AddFreeDistribution(this.DrawingElement, offsets, angles, org, new Rcad.Common.RCADVector(0.0, 0.0, 1.0), out int nDist);
                return nDist;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Spreads the layout's zones along a vertical line that starts at the first section point
        /// and runs ColumnHeight - TopDepth upward, for example 3000 - 500 = 2500.
        /// </summary>
        private int CreateColumnDistribution(App.Zoning.ZoneLayout B)
        {
            try
            {
                Rcad.Common.Reinforcement.RCADDistrZone[] zones = BarZoning.BarZoneHelper.ToDistributionZones(B.GetZones(), base.RcadSystem, 0.0, this.UserUnit, this.InternalUnit);
                double Length = ColumnHeight - TopDepth;
                ReinforcementModel.GetRebarWriter().AddZoneDistribution(this.DrawingElement, SectionPoints[0], SectionPoints[0] + new Rcad.Common.RCADVector(0.0, 0.0, Length), 0.0, zones, out int DistributionIndex);
                return DistributionIndex;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Pairs stirrup i with layout i, so ERB must have at least as many entries as stirrups;
        /// the caller checks that the counts are equal.
        /// </summary>
        private void PlaceStirrups(Stirrups.StirrupShape[] stirrups, App.Zoning.ZoneLayout[] ERB)
        {
            if (stirrups != null)
            {
                for (int i = 0; i < stirrups.Length; i++)
                {
                    // Uses the inherited StirrupType here, while PlaceZonedStirrup always uses the
                    // open stirrup type.
                    int shapeIndex = CreateStirrupShape(stirrups[i], base.StirrupType);
                    int distributionIndex = CreateColumnDistribution(ERB[i]);
                    if (shapeIndex > 0)
                    {
                        RO3dDataLib.IRO3dReItem item = this.DrawingElement.Reinforcement.Items.Append();
                        item.ShapeIdx = shapeIndex;
                        Rcad.Common.RCADPoint origin = base.RcadSystem.Pref.Convert(BarShapes.BarShapeBuilder.FrameOrigin(stirrups[i]), this.UserUnit, this.InternalUnit);
                        Rcad.Common.RCADVector[] axes = BarShapes.BarShapeBuilder.FrameAxes(stirrups[i]);
                        base.ReinforcementModel.GetElementWriter().SetShapeCoordSystem(item, origin, axes);
                        item.DistributionIdx = ((distributionIndex != 0) ? distributionIndex : (-1));
                        base.ApplyBarPosition(item, default(RO3dDataLib.EROReBarPositionType), new int[] { 1 });
                    }
                }
            }
        }

        /// <summary>
        /// Places one stirrup along a zone distribution that starts at the first point of its
        /// primary curve and points along the unit vector of its control polygon. Returns true only
        /// when an item is appended; a null stirrup, a failed shape or any exception gives false.
        /// </summary>
        private bool PlaceZonedStirrup(Stirrups.StirrupShape stirrup, App.Zoning.ZoneLayout ERB)
        {
            try
            {
                if (stirrup == null)
                {
                    return false;
                }

                int shapeIndex = CreateStirrupShape(stirrup, RO3dDataLib.EROStirrupType.roStirrupOpen);
                Primitives.ProfilePoint[] slices = ERB.GetZones();
                Rcad.Common.Reinforcement.RCADDistrZone[] zones = BarZoning.BarZoneHelper.ToDistributionZones(slices, base.RcadSystem, 0.0, this.UserUnit, this.InternalUnit);
                double[] xYZ = base.RcadSystem.Pref.Convert(REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(stirrup.GetGeometryState().PrimaryCurve, 0), this.UserUnit, this.InternalUnit);
                double[] p = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(stirrup.GetGeometryState().ControlPolygon);
                // The line length is the first slice's X plus the sum of every slice's Y; for
                // example X = 50 and Y values 1000 and 500 give 1550.
                double length = base.RcadSystem.Pref.Convert(slices[0].X, this.UserUnit, this.InternalUnit);
                int index;
                for (index = 0; index < slices.Length; index++)
                {
                    length += base.RcadSystem.Pref.Convert(slices[index].Y, this.UserUnit, this.InternalUnit);
                }

                double[] xYZ2 = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(xYZ, REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(p, length));
                // The distribution is written before the shape check, so it exists even when no
                // item is appended.
                ReinforcementModel.GetRebarWriter().AddZoneDistribution(this.DrawingElement, new Rcad.Common.RCADPoint(xYZ), new Rcad.Common.RCADPoint(xYZ2), 0.0, zones, out int DistributionIndex);
                if (shapeIndex > 0)
                {
                    RO3dDataLib.IRO3dReItem item = this.DrawingElement.Reinforcement.Items.Append();
                    item.ShapeIdx = shapeIndex;
                    Rcad.Common.RCADPoint origin = base.RcadSystem.Pref.Convert(BarShapes.BarShapeBuilder.FrameOrigin(stirrup), this.UserUnit, this.InternalUnit);
                    Rcad.Common.RCADVector[] axes = BarShapes.BarShapeBuilder.FrameAxes(stirrup);
                    base.ReinforcementModel.GetElementWriter().SetShapeCoordSystem(item, origin, axes);
                    item.DistributionIdx = ((DistributionIndex != 0) ? DistributionIndex : (-1));
                    base.ApplyBarPosition(item, default(RO3dDataLib.EROReBarPositionType), new int[] { 1 });
                    return true;
                }

                return false;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Places one bar along a zone distribution running along the shape's normal vector, or
        /// along its axis vector when there is no normal. Returns true only when an item is
        /// appended.
        /// </summary>
        private bool PlaceZonedBar(RebarBars.RebarBar J, App.Zoning.ZoneLayout ERB)
        {
            try
            {
                if (J == null)
                {
                    return false;
                }

                int shapeIndex = CreateBarShape(J);
                Primitives.ProfilePoint[] slices = ERB.GetZones();
                Rcad.Common.Reinforcement.RCADDistrZone[] zones = BarZoning.BarZoneHelper.ToDistributionZones(slices, base.RcadSystem, 0.0, this.UserUnit, this.InternalUnit);
                RebarGeometry.PointPattern shape = J.GetShapeData();
                double[] xYZ = base.RcadSystem.Pref.Convert(REX.Common.Geometry.REXGeomUtilityBase.GetXYZ(shape.Points, 0), this.UserUnit, this.InternalUnit);
                double[] direction = null;
                direction = ((shape.NormalVector == null) ? REX.Common.Geometry.REXGeomUtilityBase.UnitVector(shape.AxisVector) : REX.Common.Geometry.REXGeomUtilityBase.UnitVector(shape.NormalVector));
                // The span starts at 0.001 and adds every slice's Y, so the end point lies that
                // far beyond the shape's first point.
                double length = 0.001;
                int index;
                for (index = 0; index < slices.Length; index++)
                {
                    length += base.RcadSystem.Pref.Convert(slices[index].Y, this.UserUnit, this.InternalUnit);
                }

                double[] xYZ2 = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(xYZ, REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(direction, length));
                // The start is moved back by the first slice's X only after the end is computed.
                // For example, X = 50 and a single Y of 1000 give a line from 50 before the first
                // point to 1000.001 after it.
                xYZ = REX.Common.Geometry.REXGeomUtilityBase.AddXYZ(xYZ, REX.Common.Geometry.REXGeomUtilityBase.MultiplyVector(direction, 0.0 - base.RcadSystem.Pref.Convert(slices[0].X, this.UserUnit, this.InternalUnit)));
                ReinforcementModel.GetRebarWriter().AddZoneDistribution(this.DrawingElement, new Rcad.Common.RCADPoint(xYZ), new Rcad.Common.RCADPoint(xYZ2), 0.0, zones, out int DistributionIndex);
                if (shapeIndex > 0)
                {
                    RO3dDataLib.IRO3dReItem item = this.DrawingElement.Reinforcement.Items.Append();
                    item.ShapeIdx = shapeIndex;
                    Rcad.Common.RCADPoint origin = base.RcadSystem.Pref.Convert(BarShapes.BarShapeBuilder.PlacementOrigin(J), this.UserUnit, this.InternalUnit);
                    Rcad.Common.RCADVector[] axes = BarShapes.BarShapeBuilder.PlacementAxes(J);
                    base.ReinforcementModel.GetElementWriter().SetShapeCoordSystem(item, origin, axes);
                    item.DistributionIdx = ((DistributionIndex != 0) ? DistributionIndex : (-1));
                    base.ApplyBarPosition(item, default(RO3dDataLib.EROReBarPositionType), new int[] { 1 });
                    return true;
                }

                return false;
            }
            catch (Exception)
            {
                return false;
            }
        }

        /// <summary>
        /// Places one bar with a single-entry free distribution holding a zero offset and zero
        /// angle, written only after its shape succeeds.
        /// </summary>
        private bool PlaceSingleBar(RebarBars.RebarBar J)
        {
            if (J == null)
            {
                return false;
            }

            int shapeIndex = CreateBarShape(J);
            if (shapeIndex > 0)
            {
                RO3dDataLib.IRO3dReItem item = this.DrawingElement.Reinforcement.Items.Append();
                item.ShapeIdx = shapeIndex;
                Rcad.Common.RCADPoint origin = base.RcadSystem.Pref.Convert(BarShapes.BarShapeBuilder.PlacementOrigin(J), this.UserUnit, this.InternalUnit);
                Rcad.Common.RCADVector[] axes = BarShapes.BarShapeBuilder.PlacementAxes(J);
                base.ReinforcementModel.GetElementWriter().SetShapeCoordSystem(item, origin, axes);
                int distributionIndex = CreateBarDistribution(J, new RebarBars.RebarBar[1]
                {
                J
                });
                item.DistributionIdx = ((distributionIndex != 0) ? distributionIndex : (-1));
                base.ApplyBarPosition(item, default(RO3dDataLib.EROReBarPositionType), new int[] { 1 });
                return true;
            }

            return false;
        }

        /// <summary>
        /// Gives the stirrup a single zone with Y and Z of 1 mm in the user unit, because
        /// PlaceZonedStirrup converts slice values from the user unit to the internal unit.
        /// </summary>
        private bool PlaceSingleStirrup(Stirrups.StirrupShape stirrup)
        {
            if (stirrup == null)
            {
                return false;
            }

            Primitives.ProfilePoint[] points = new Primitives.ProfilePoint[1];
            points[0].Y = base.RcadSystem.Pref.Convert(1.0, Rcad.Common.EUnit.MM, this.UserUnit);
            points[0].Z = base.RcadSystem.Pref.Convert(1.0, Rcad.Common.EUnit.MM, this.UserUnit);
            points[0].X = 0.0;
            points[0].Kind = 1;
            App.Zoning.ZoneLayout b = new App.Zoning.ZoneLayout(points);
            return PlaceZonedStirrup(stirrup, b);
        }
    }
}
