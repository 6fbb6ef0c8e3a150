/*
 * Turns the current extension data of a footing into reinforcement items in the 3D model.
 * BuildRebarLayout loads that data into a field, then places the primary link, bar and anchor
 * sets, followed by the secondary bar and stirrup items. Secondary items are first grouped by
 * whether they have hook diameters and by matching shape and geometry. Each element with a shape
 * name goes through one pattern: register a shape class, write a zone or free distribution, append
 * an item that holds both indices, and store a distribution index of 0 as -1. Elements with an
 * empty shape name go to the base Add* methods.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using REX.Common;
using REX.Common.Geometry;
using RO3dDataLib;
using Rcad.Common;
using Rcad.Common.Reinforcement;

using FootingReinforcement;
namespace RebarPlacement
{
    using BarGeometry = FootingReinforcement.BarGeometry;
    /// <summary>
    /// Overrides only the layout step of PlacementBase. Its helpers use inherited members such as
    /// system, unit, modelUnit, ro3dModel, mainElement, startPoints, endPoints and height, and they
    /// convert lengths from unit to modelUnit before writing.
    /// </summary>
    internal class RebarPlacementTool : PlacementBase
    {
        /// <summary>
        /// Null until BuildRebarLayout assigns it at its start. The grouping helpers read it, so
        /// they work only after that assignment.
        /// </summary>
        private RebarLayout extension_data;

        /// <summary>
        /// Passes every argument to the base constructor and keeps no state of its own.
        /// </summary>
        public RebarPlacementTool(RCADSystem sys, SortedList listpar, EUnit unit, EUnit massunit, REXExtensionObject ext)
            : base(sys, listpar, unit, massunit, ext)
        {

        }


        /// <summary>
        /// Расстановка арматуры
        /// </summary>
        public override void PlaceRebars()
        {
            // Only calls the base implementation; this override adds no behavior.
            base.PlaceRebars();
        }

        /// <summary>
        /// Расстановка арматуры
        /// </summary>
        protected override void BuildRebarLayout()
        {
            // This is a direct cast, so it throws InvalidCastException if ThisExtension does not
            // implement IRebarHost. Nothing below is guarded against that.
            this.extension_data = ((IRebarHost)extensionObject.ThisExtension).GetCurrentExtensionDataObject();


            var toolData = this.extension_data.BarSets;

            // The primary sets are placed only when enabled and not manually overridden. The
            // secondary section further down runs whatever the override flag says.
            if (toolData.DataEnabled() && !this.extension_data.IsManualOverride)
            {
                // Item i is paired by position with LinkHooks()[i] and LowerBarOffsets[i], so both
                // must be at least as long as LinkItems(). A named item gets a zone distribution
                // along its offset vector through PlaceElement. An unnamed item goes to
                // AddBarShape.
                for (int i = 0; i < toolData.LinkItems().Count; i++)
                {
                    if (toolData.LinkItems()[i].ShapeName != "")
                        PlaceElement(toolData.LinkItems()[i], toolData.LinkHooks()[i], reinforcementObject.LowerBarOffsets[i]);
                    else
                        AddBarShape(toolData.LinkItems()[i].GetRebarParams(), toolData.LinkHooks()[i].GetOldData(), reinforcementObject.LowerBarOffsets[i]);
                }
                // Only the first bar item and the first hook item are used. The name
                // "RoundStirrup" is routed the same way as an empty name, to AddStirrupShapes with
                // the upper offsets.
                if (toolData.BarItems().Count > 0)
                {
                    if (toolData.BarItems()[0].ShapeName != "" &&
                        toolData.BarItems()[0].ShapeName != "RoundStirrup")
                        InstallHighLogitundinalBar(toolData.BarItems()[0], toolData.HookItems()[0], reinforcementObject.UpperBarOffsets);
                    else
                        AddStirrupShapes(toolData.BarItems()[0].GetRebarParams(), toolData.HookItems()[0].GetOldData(), reinforcementObject.UpperBarOffsets);
                }
                // The first anchor item's shape name decides the path for the whole list: either
                // every group gets a free distribution, or the whole list goes to AddBarGroup.
                if (toolData.AnchorItems().Count > 0)
                {
                    if (toolData.AnchorItems()[0].ShapeName != "")
                    {
                        // Each returned group becomes one reinforcement item whose free
                        // distribution covers every member of the group.
                        RebarElement[][] ar = CreateUpChetKarks(toolData.AnchorItems());

                        if (ar != null)
                        {
                            for (int i = 0; i < ar.Length; i++)
                            {
                                InstallShearRebars(ar[i]);
                            }
                        }
                    }
                    else
                        AddBarGroup(ToPrimitiveArray(toolData.AnchorItems()));
                }
            }

            // Secondary bars are grouped first. If CreateRequestGroups reports that no grouping
            // applies, each item is placed on its own in the loop further down.
            if (this.extension_data.SecondaryBars.DataEnabled())
            {
                List<List<BarElement>> GrList = new List<List<BarElement>>();

                List<int> GrOffset = new List<int>();
                // When the call returns true, GrList[0] holds the items that have hook diameters,
                // and GrOffset holds their positions in BarItems(). GrList[1] holds free items
                // that matched nothing, and GrList[2] onward holds groups of matching free items.
                if (CreateRequestGroups(out GrList, out GrOffset))
                {
                    int GrIndx = 0;
                    foreach (List<BarElement> Gr in GrList)
                    {
                        // offsetIndx walks GrOffset alongside the group, so each item gets the
                        // hook set at its original position in BarItems(), not at its position
                        // within the group.
                        if (GrIndx == 0)
                        {
                            int offsetIndx = 0;
                            foreach (BarElement shp in Gr)
                            {
                                if (shp.ShapeName != "" &&
                                    shp.ShapeName != "RoundStirrup")
                                    InstallHighLogitundinalBar(shp, this.extension_data.SecondaryBars.HookItems()[GrOffset[offsetIndx]]);
                                else
                                    AddDistributedShapes(shp.GetRebarParams(), this.extension_data.SecondaryBars.HookItems()[GrOffset[offsetIndx]].GetOldData());

                                offsetIndx++;
                            }

                        }
                        else if (GrIndx == 1)
                        {
                            foreach (BarElement shp in Gr)
                            {
                                if (shp.ShapeName != "" &&
                                    shp.ShapeName != "RoundStirrup")
                                    HighLongBar(shp);
                                else
                                    AddDefaultShape(shp.GetRebarParams());

                            }
                        }
                        else
                        {
                            // Every group from index 2 on was created from a matching pair, so it
                            // has at least two items. After the reference is removed, at least one
                            // item remains as an offset and angle source.
                            if (Gr[0].ShapeName != "" &&
                                Gr[0].ShapeName != "RoundStirrup")
                            {
                                BarElement findShape = Gr[0];
                                // This removes the item from the group list built by
                                // CreateRequestGroups, not from BarItems().
                                Gr.RemoveAt(0);


                                CreateRadialDistribution(findShape, Gr.ToArray());

                            }
                            else
                            {
                                // Unnamed groups pass the parameters of all their members, the
                                // first included, to AddBarsWithDistribution.
                                HookParametersRecord[] rebarPrimitivesArr = new HookParametersRecord[Gr.Count];
                                for (int i = 0; i < Gr.Count; i++)
                                {
                                    rebarPrimitivesArr[i] = Gr[i].GetRebarParams();
                                }
                                AddBarsWithDistribution(rebarPrimitivesArr);
                            }

                        }

                        GrIndx++;
                    }
                }
                else
                {
                    // Reached when BarItems() is empty or every item has hook diameters at its own
                    // index. Each item is then placed individually.
                    for (int i = 0; i < this.extension_data.SecondaryBars.BarItems().Count; i++)
                    {
                        BarElement shp = this.extension_data.SecondaryBars.BarItems()[i];

                        // The index check comes before the indexer, so items beyond the end of
                        // HookItems() count as unhooked. This is the same test the grouping uses
                        // to mark items as free.
                        if ((i < this.extension_data.SecondaryBars.HookItems().Count) && (this.extension_data.SecondaryBars.HookItems()[i].GetDiametersCount() > 0))
                        {
                            if (shp.ShapeName != "" &&
                                    shp.ShapeName != "RoundStirrup")
                                InstallHighLogitundinalBar(shp, this.extension_data.SecondaryBars.HookItems()[i]);
                            else
                                AddDistributedShapes(shp.GetRebarParams(), this.extension_data.SecondaryBars.HookItems()[i].GetOldData());
                        }
                        else
                        {
                            if (shp.ShapeName != "" &&
                                    shp.ShapeName != "RoundStirrup")
                                HighLongBar(shp);
                            else
                                AddDefaultShape(shp.GetRebarParams());
                        }
                    }
                }

                // Stirrup items follow the same scheme as the bar items, using StirrupHooks and
                // the lower-bar placement methods. Here only an empty name selects the base
                // methods; "RoundStirrup" is not checked.
                if (this.extension_data.SecondaryBars.StirrupItems().Count > 0)
                {
                    List<List<RebarElement>> gr = new List<List<RebarElement>>();

                    // This reset does not matter for correctness, because the out parameter below
                    // assigns GrOffset anyway.
                    GrOffset = new List<int>();
                    if (CreateLowerRequestGroups(out gr, out GrOffset))
                    {
                        int GrIndx = 0;
                        foreach (List<RebarElement> Gr in gr)
                        {
                            if (GrIndx == 0)
                            {
                                int offsetIndx = 0;
                                // As with the bar items, offsetIndx maps each item to its hook set
                                // at its original position in StirrupItems() through GrOffset.
                                foreach (RebarElement shp in Gr)
                                {
                                    if (shp.ShapeName != "")
                                        InstallLowerLongBar(shp, this.extension_data.SecondaryBars.StirrupHooks()[GrOffset[offsetIndx]]);
                                    else
                                        AddBarsWithSpacing(shp.GetRebarParams(), this.extension_data.SecondaryBars.StirrupHooks()[GrOffset[offsetIndx]].GetOldData());

                                    offsetIndx++;
                                }

                            }
                            else if (GrIndx == 1)
                            {
                                foreach (RebarElement shp in Gr)
                                {
                                    if (shp.ShapeName != "")
                                        LowerLongBar(shp);
                                    else
                                        AddSingleBar(shp.GetRebarParams());
                                }
                            }
                            else
                            {
                                // Same layout as the bar groups: the first item is the reference
                                // for center and axis, and the rest supply offsets and angles.
                                if (Gr[0].ShapeName != "")
                                {
                                    RebarElement findShape = Gr[0];
                                    Gr.RemoveAt(0);
                                    CreateRadialDistribution(findShape, Gr.ToArray());

                                }
                                else
                                {
                                    BarGeometry[] rebarPrimitivesArr = new BarGeometry[Gr.Count];
                                    for (int i = 1; i < Gr.Count; i++)
                                    {
                                        rebarPrimitivesArr[i] = Gr[i].GetRebarParams();
                                    }
                                    // The first item's parameters go in separately as the
                                    // reference for ComputeAngleDistribution.
                                    ComputeAngleDistribution(Gr[0].GetRebarParams(), rebarPrimitivesArr);

                                }
                            }

                            GrIndx++;
                        }
                    }
                    else
                    {
                        // Fallback used when no stirrup item is free. Each item is placed with its
                        // own hook set when that set is present and non-empty.
                        for (int i = 0; i < this.extension_data.SecondaryBars.StirrupItems().Count; i++)
                        {
                            RebarElement shp = this.extension_data.SecondaryBars.StirrupItems()[i];

                            if ((i < this.extension_data.SecondaryBars.StirrupHooks().Count) && (this.extension_data.SecondaryBars.StirrupHooks()[i].GetDiametersCount() > 0))
                            {
                                if (shp.ShapeName != "")
                                    InstallLowerLongBar(shp, this.extension_data.SecondaryBars.StirrupHooks()[i]);
                                else
                                    AddBarsWithSpacing(shp.GetRebarParams(), this.extension_data.SecondaryBars.StirrupHooks()[i].GetOldData());
                            }
                            else
                            {
                                if (shp.ShapeName != "")
                                    LowerLongBar(shp);
                                else
                                    AddSingleBar(shp.GetRebarParams());
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Разбиение форм арматурных стержней на группы
        /// </summary>
        /// <param name="shps">формы арматурных стержней</param>
        private RebarElement[][] CreateUpChetKarks(List<RebarElement> shps)
        {
            // A null list and an empty list both give null, and the caller then places nothing.
            if (shps == null)
                return null;
            if (shps.Count == 0)
                return null;

            RebarElement[][] resList;

            // For the Radial shape kind, GroupShapesByDimension returns the groups and indexes[i],
            // the group number of shps[i]. For example, indexes {0,1,0} with two groups gives
            // [[s0,s2],[s1]], and input order is kept within each group.
            if (dowelParams.Shape == ShapeKind.Radial)
            {
                int[] indexes;
                BarGeometry[][] cl = GroupShapesByDimension(ToPrimitiveArray(shps), out indexes);

                resList = new RebarElement[cl.Length][];

                // Each group gets one list up front, so a group number with no members still
                // yields an empty array rather than null.
                List<RebarElement>[] hlp = new List<RebarElement>[cl.Length];
                for (int i = 0; i < hlp.Length; i++)
                {
                    hlp[i] = new List<RebarElement>();
                }
                for (int i = 0; i < shps.Count; i++)
                {
                    hlp[indexes[i]].Add(shps[i]);
                }
                for (int i = 0; i < resList.Length; i++)
                {
                    resList[i] = hlp[i].ToArray();
                }
                return resList;
            }
            else
            {
                // Any other shape kind puts all items into a single group in their input order.
                RebarElement[][] result = new RebarElement[1][];
                result[0] = shps.ToArray();
                return result;
            }
        }


        /// <summary>
        /// Groups StirrupItems for placement. Returns false when the list is empty or every item
        /// has hook diameters at its index. In that case the caller places items one by one.
        /// </summary>
        private bool CreateLowerRequestGroups(out List<List<RebarElement>> result, out List<int> Offset)
        {
            result = new List<List<RebarElement>>();
            Offset = new List<int>();
            if (this.extension_data.SecondaryBars.StirrupItems().Count > 0)
            {
                // Default 0 marks an item that has hook diameters. -1 marks a free item, one with
                // an empty hook set or no hook at that index. 1 and up are group numbers.
                int[] groupIndexes = new int[this.extension_data.SecondaryBars.StirrupItems().Count];
                // freeCount only decides whether grouping is needed. With no free items the method
                // returns false and the caller places the items one by one.
                int freeCount = 0;
                for (int i = 0; i < this.extension_data.SecondaryBars.StirrupItems().Count; i++)
                {
                    if ((i >= this.extension_data.SecondaryBars.StirrupHooks().Count) || (this.extension_data.SecondaryBars.StirrupHooks()[i].GetDiametersCount() == 0))
                    {
                        groupIndexes[i] = -1;
                        freeCount++;
                    }
                }

                if (freeCount > 0)
                {
                    // Each pass restarts the scan and makes exactly one assignment: the first pair
                    // where it2 is still free and matches it in both shape and geometry. If it is
                    // free too, both get a new group number; otherwise it2 takes it's current
                    // index. Each pass removes one -1, so the loop ends after at most freeCount+1
                    // passes. Example: A is hooked, B, C and D are free, only B matches D. That
                    // gives [0,1,-1,1] and the result [[A],[C],[B,D]].
                    bool changed = true;
                    int currIndexMax = 1;
                    while (changed)
                    {
                        changed = false;
                        int i = -1;
                        foreach (RebarElement it in this.extension_data.SecondaryBars.StirrupItems())
                        {
                            i++;
                            int j = -1;
                            foreach (RebarElement it2 in this.extension_data.SecondaryBars.StirrupItems())
                            {
                                j++;
                                // The ReferenceEquals test stops an item from matching itself. The
                                // same instance listed twice in StirrupItems() would still be
                                // skipped against itself.
                                if (!object.ReferenceEquals(it, it2) && groupIndexes[j] == -1 && it.MatchesShape(it2) && it.MatchesGeometry(it2))
                                {
                                    if (groupIndexes[i] == -1)
                                    {
                                        groupIndexes[i] = currIndexMax;
                                        groupIndexes[j] = currIndexMax;
                                        currIndexMax++;
                                    }
                                    else
                                    {
                                        groupIndexes[j] = groupIndexes[i];
                                    }
                                    changed = true;
                                    break;
                                }

                            }
                            if (changed)
                                break;
                        }
                    }

                    // Built first so it sits at result[0]. Offset records each item's index in
                    // StirrupItems(), because the caller needs that index to find the matching
                    // hook set.
                    List<RebarElement> zeroList = new List<RebarElement>();
                    for (int i = 0; i < this.extension_data.SecondaryBars.StirrupItems().Count; i++)
                    {
                        if (groupIndexes[i] == 0)
                        {
                            zeroList.Add(this.extension_data.SecondaryBars.StirrupItems()[i]);
                            Offset.Add(i);
                        }
                    }
                    result.Add(zeroList);

                    // result[1] holds the free items that matched no other item. It is added even
                    // when empty, so the group numbers always start at result[2].
                    List<RebarElement> minList = new List<RebarElement>();
                    for (int i = 0; i < this.extension_data.SecondaryBars.StirrupItems().Count; i++)
                    {
                        if (groupIndexes[i] == -1)
                        {
                            minList.Add(this.extension_data.SecondaryBars.StirrupItems()[i]);
                        }
                    }
                    result.Add(minList);

                    // Group numbers run from 1 to currIndexMax-1 with no gaps, and group k lands
                    // at result[k+1]. Item order within a group follows StirrupItems().
                    for (int i = 1; i < currIndexMax; i++)
                    {
                        List<RebarElement> groupList = new List<RebarElement>();
                        for (int j = 0; j < this.extension_data.SecondaryBars.StirrupItems().Count; j++)
                        {
                            if (groupIndexes[j] == i)
                            {
                                groupList.Add(this.extension_data.SecondaryBars.StirrupItems()[j]);
                            }
                        }
                        result.Add(groupList);
                    }
                    return true;
                }
                else
                    return false;
            }
            else
                return false;
        }

        /// <summary>
        /// Same algorithm as CreateLowerRequestGroups, run over BarItems() and HookItems(). It
        /// returns false when the list is empty or no item is free; otherwise it returns the hooked
        /// list, the free singles, then the matched groups.
        /// </summary>
        private bool CreateRequestGroups(out List<List<BarElement>> result, out List<int> Offset)
        {
            result = new List<List<BarElement>>();
            Offset = new List<int>();
            if (this.extension_data.SecondaryBars.BarItems().Count > 0)
            {
                int[] groupIndexes = new int[this.extension_data.SecondaryBars.BarItems().Count];
                int freeCount = 0;
                for (int i = 0; i < this.extension_data.SecondaryBars.BarItems().Count; i++)
                {
                    if ((i >= this.extension_data.SecondaryBars.HookItems().Count) || (this.extension_data.SecondaryBars.HookItems()[i].GetDiametersCount() == 0))
                    {
                        groupIndexes[i] = -1;
                        freeCount++;
                    }
                }

                if (freeCount > 0)
                {
                    bool changed = true;
                    int currIndexMax = 1;
                    while (changed)
                    {
                        changed = false;
                        int i = -1;
                        foreach (BarElement it in this.extension_data.SecondaryBars.BarItems())
                        {
                            i++;
                            int j = -1;
                            foreach (BarElement it2 in this.extension_data.SecondaryBars.BarItems())
                            {
                                j++;
                                if (!object.ReferenceEquals(it, it2) && groupIndexes[j] == -1 && it.MatchesShape(it2) && it.MatchesGeometry(it2))
                                {
                                    if (groupIndexes[i] == -1)
                                    {
                                        groupIndexes[i] = currIndexMax;
                                        groupIndexes[j] = currIndexMax;
                                        currIndexMax++;
                                    }
                                    else
                                    {
                                        groupIndexes[j] = groupIndexes[i];
                                    }
                                    changed = true;
                                    break;
                                }

                            }
                            if (changed)
                                break;
                        }
                    }

                    List<BarElement> zeroList = new List<BarElement>();
                    for (int i = 0; i < this.extension_data.SecondaryBars.BarItems().Count; i++)
                    {
                        if (groupIndexes[i] == 0)
                        {
                            zeroList.Add(this.extension_data.SecondaryBars.BarItems()[i]);
                            Offset.Add(i);
                        }
                    }
                    result.Add(zeroList);

                    List<BarElement> minList = new List<BarElement>();
                    for (int i = 0; i < this.extension_data.SecondaryBars.BarItems().Count; i++)
                    {
                        if (groupIndexes[i] == -1)
                        {
                            minList.Add(this.extension_data.SecondaryBars.BarItems()[i]);
                        }
                    }
                    result.Add(minList);

                    for (int i = 1; i < currIndexMax; i++)
                    {
                        List<BarElement> groupList = new List<BarElement>();
                        for (int j = 0; j < this.extension_data.SecondaryBars.BarItems().Count; j++)
                        {
                            if (groupIndexes[j] == i)
                            {
                                groupList.Add(this.extension_data.SecondaryBars.BarItems()[j]);
                            }
                        }
                        result.Add(groupList);
                    }
                    return true;
                }
                else
                    return false;
            }
            else
                return false;
        }

        /// <summary>
        /// Создание объекта стержня с распределением
        /// </summary>
        /// <param name="RebarPrimitives">формы арматурных стержней</param>
        private void InstallShearRebars(RebarElement[] RebarPrimitives)
        {
            // A null array places nothing. The first element is read without a length check, so an
            // empty array throws here.
            if (RebarPrimitives == null)
                return;

            // The first element supplies the shape class and is also the reference for the
            // distribution. It remains in the list passed, so it gets an entry of its own.
            RebarElement shp = RebarPrimitives[0];
            int shapeIdx = CreateRebarClassType(shp);
            int distrIdx = CreateRadialDistribution(shp, RebarPrimitives);

            // A shapeIdx of 0 comes from an exception in CreateRebarClassType. In that case no
            // item is appended, even though the distribution has already been written.
            if (shapeIdx > 0) //есть класс формы
            {
                IRO3dReItem _Reinforcement = mainElement.Reinforcement.Items.Append();
                _Reinforcement.ShapeIdx = shapeIdx;
                RCADPoint origin = system.Pref.Convert(PlacementHelper.GetOrigin(shp),
                    unit, modelUnit);
                RCADVector[] basis = PlacementHelper.GetBasis(shp);
                ro3dModel.GetElementWriter().SetShapeCoordSystem(_Reinforcement, origin, basis);
                // A 0 from a failed distribution is stored as -1, so the item is left without a
                // distribution rather than pointing at index 0.
                _Reinforcement.DistributionIdx = distrIdx == 0 ? -1 : distrIdx;
            }
        }

        /// <summary>
        /// Converts each named parameter to model units, then registers a parametric bar at the
        /// world origin with unit axes. The real placement is applied per item later through
        /// SetShapeCoordSystem. Any exception gives 0, which callers treat as no shape class.
        /// </summary>
        private int CreateRebarClassType(RebarElement primitive)
        {
            try
            {
                int shapeIdx = 0;
                BarGeometry prims = primitive.GetRebarParams();
                SortedList<string, double> pars;
                primitive.GetParameters(out pars);
                // Assigning to an existing key of a SortedList replaces only the value, so the key
                // order and count stay fixed while the loop indexes into them.
                for (int i = 0; i < pars.Values.Count; i++)
                {
                    pars[pars.Keys[i]] = system.Pref.Convert(pars.Values[i], unit, modelUnit);
                }
                RCADPoint origin = new RCADPoint(0d, 0d, 0d);
                RCADVector[] basis = { new RCADVector(1d, 0d, 0d), new RCADVector(0d, 1d, 0d), new RCADVector(0d, 0d, 1d) };
                ro3dModel.GetRebarWriter().AddParameterBar(mainElement, primitive.ShapeName, prims.Grade,
                    system.Pref.Convert(prims.Diameter, unit, modelUnit), pars, origin, basis,
                    prims.StartHook, prims.EndHook,
                    system.Pref.Convert(prims.BendRadius, unit, modelUnit),
                    system.Pref.Convert(prims.Cover, unit, modelUnit), true, out shapeIdx);
                return shapeIdx;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Counterpart for BarElement. It differs from the RebarElement overload only in the
        /// parameter record type and in passing false instead of true before the out argument.
        /// </summary>
        private int CreateRebarClassType(BarElement primitive)
        {
            try
            {
                int shapeIdx = 0;
                HookParametersRecord prims = primitive.GetRebarParams();
                SortedList<string, double> pars;
                primitive.GetParameters(out pars);
                for (int i = 0; i < pars.Values.Count; i++)
                {
                    pars[pars.Keys[i]] = system.Pref.Convert(pars.Values[i], unit, modelUnit);
                }
                RCADPoint origin = new RCADPoint(0d, 0d, 0d);
                RCADVector[] basis = { new RCADVector(1d, 0d, 0d), new RCADVector(0d, 1d, 0d), new RCADVector(0d, 0d, 1d) };
                ro3dModel.GetRebarWriter().AddParameterBar(mainElement, primitive.ShapeName, prims.Grade,
                    system.Pref.Convert(prims.Diameter, unit, modelUnit), pars, origin, basis,
                    prims.StartHook, prims.EndHook,
                    system.Pref.Convert(prims.BendRadius, unit, modelUnit),
                    system.Pref.Convert(prims.Cover, unit, modelUnit), false, out shapeIdx);
                return shapeIdx;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// The reference element's converted origin is the center and its Direction is the axis.
        /// Each listed element contributes its offset from the center and the angle between the
        /// reference direction and its own. The axis is also passed as the rotation axis. Any
        /// exception gives 0.
        /// </summary>
        private int CreateRadialDistribution(BarElement RebarPrimitive, BarElement[] RebarPrimitives)
        {
            try
            {
                RCADPoint center = new RCADPoint(system.Pref.Convert(RebarPrimitive.Placement.Origin, unit, modelUnit));
                RCADVector axis = new RCADVector(RebarPrimitive.GetRebarParams().Direction);
                RCADVector[] offsets = new RCADVector[RebarPrimitives.Length];
                double[] angles = new double[RebarPrimitives.Length];
                for (int i = 0; i < RebarPrimitives.Length; i++)
                {
                    RCADPoint pt = new RCADPoint(system.Pref.Convert(RebarPrimitives[i].Placement.Origin, unit, modelUnit));
                    offsets[i] = new RCADVector(center, pt);
                    RCADVector dir = new RCADVector(RebarPrimitives[i].GetRebarParams().Direction);
                    angles[i] = RCADVector.Angle(axis, dir);
                }
                int distrIdx = 0;
                ro3dModel.GetRebarWriter().AddFreeDistribution(mainElement, offsets, angles, center, axis, out distrIdx);
                return distrIdx;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Same as the BarElement overload, but it reads Axis instead of Direction and always
        /// passes the fixed Z vector (0,0,1) as the rotation axis.
        /// </summary>
        private int CreateRadialDistribution(RebarElement RebarPrimitive, RebarElement[] RebarPrimitives)
        {
            try
            {
                RCADPoint center = new RCADPoint(system.Pref.Convert(RebarPrimitive.Placement.Origin, unit, modelUnit));
                RCADVector axis = new RCADVector(RebarPrimitive.GetRebarParams().Axis);
                RCADVector[] offsets = new RCADVector[RebarPrimitives.Length];
                double[] angles = new double[RebarPrimitives.Length];
                for (int i = 0; i < RebarPrimitives.Length; i++)
                {
                    RCADPoint pt = new RCADPoint(system.Pref.Convert(RebarPrimitives[i].Placement.Origin, unit, modelUnit));
                    offsets[i] = new RCADVector(center, pt);
                    RCADVector dir = new RCADVector(RebarPrimitives[i].GetRebarParams().Axis);
                    angles[i] = RCADVector.Angle(axis, dir);
                }
                int distrIdx = 0;
                ro3dModel.GetRebarWriter().AddFreeDistribution(mainElement, offsets, angles, center, new RCADVector(0d, 0d, 1d), out distrIdx);
                return distrIdx;
            }
            catch
            {
                return 0;
            }
        }


        /// <summary>
        /// Builds converted zones and lays them along dir from a start point chosen by dir's first
        /// nonzero component, tested in order X, Y, Z. For example, dir (1,0,0) with LenX 2.4 runs
        /// from startPoints.Min to Min plus (2.4,0,0). Because length multiplies dir, dir's
        /// magnitude scales the span. An all-zero dir leaves firstPoint null and length 0. Any
        /// exception gives 0.
        /// </summary>
        private int CreateZoneCake(DistributionSet zn, double[] dir)
        {
            try
            {
                Rcad.Common.Reinforcement.RCADDistrZone[] zs = ParamFactory.CreateZones(zn.GetOldData(), system, 0d, unit, modelUnit);
                RCADVector horizont = new RCADVector(dir);
                double length = 0;
                RCADPoint firstPoint = null;
                if (horizont.X != 0)
                {
                    length = startPoints.LenX;
                    firstPoint = new RCADPoint(startPoints.Min.ToArray());
                }
                else if (horizont.Y != 0)
                {
                    length = startPoints.LenY;
                    firstPoint = new RCADPoint(startPoints.Min.ToArray());
                }
                else if (horizont.Z != 0)
                {
                    // A vertical direction measures from endPoints.Min over height, not from
                    // startPoints.
                    length = height;
                    firstPoint = new RCADPoint(endPoints.Min.ToArray());
                }
                int cmIt;
                ro3dModel.GetRebarWriter().AddZoneDistribution(mainElement, firstPoint, firstPoint + length * horizont, 0, zs, out cmIt);
                return cmIt;
            }
            catch
            {
                return 0;
            }
        }

        /// <summary>
        /// Registers the shape, writes a zone distribution along dir, then appends an item only
        /// when a shape class exists. The distribution is written even when the item is not
        /// appended.
        /// </summary>
        protected void PlaceElement(RebarElement RebarPrimitive, DistributionSet zn, double[] dir)
        {
            if (null == RebarPrimitive)
                return;

            int shapeIdx = CreateRebarClassType(RebarPrimitive);
            int distrIdx = CreateZoneCake(zn, dir);

            if (shapeIdx > 0) //есть класс формы
            {
                IRO3dReItem _Reinforcement = mainElement.Reinforcement.Items.Append();
                _Reinforcement.ShapeIdx = shapeIdx;
                RCADPoint origin = system.Pref.Convert(PlacementHelper.GetOrigin(RebarPrimitive),
                    unit, modelUnit);
                RCADVector[] basis = PlacementHelper.GetBasis(RebarPrimitive);
                ro3dModel.GetElementWriter().SetShapeCoordSystem(_Reinforcement, origin, basis);
                _Reinforcement.DistributionIdx = distrIdx == 0 ? -1 : distrIdx;
            }

        }

        /// <summary>
        /// Same sequence as PlaceElement, applied to a BarElement.
        /// </summary>
        private void InstallHighLogitundinalBar(BarElement RebarPrimitive, DistributionSet zn, double[] dir)
        {
            if (null == RebarPrimitive)
                return;

            int shapeIdx = CreateRebarClassType(RebarPrimitive);
            int distrIdx = CreateZoneCake(zn, dir);

            if (shapeIdx > 0) //есть класс формы
            {
                IRO3dReItem _Reinforcement = mainElement.Reinforcement.Items.Append();
                _Reinforcement.ShapeIdx = shapeIdx;
                RCADPoint origin = system.Pref.Convert(PlacementHelper.GetOrigin(RebarPrimitive),
                    unit, modelUnit);
                RCADVector[] basis = PlacementHelper.GetBasis(RebarPrimitive);
                ro3dModel.GetElementWriter().SetShapeCoordSystem(_Reinforcement, origin, basis);
                _Reinforcement.DistributionIdx = distrIdx == 0 ? -1 : distrIdx;

            }

        }

        /// <summary>
        /// Lays the zones along the bar's own SecondaryDirection, or along Direction when there is
        /// no secondary direction, starting at the bar's origin. Returns true only when an item was
        /// appended, and false on any exception, including an empty zone set.
        /// </summary>
        private bool InstallHighLogitundinalBar(BarElement RebarPrimitive, DistributionSet zn)
        {
            try
            {
                if (null == RebarPrimitive)
                    return false;

                int shapeIdx = CreateRebarClassType(RebarPrimitive);

                CurveSegment[] vlk = zn.GetOldData();
                Rcad.Common.Reinforcement.RCADDistrZone[] rDist = ParamFactory.CreateZones(vlk, system, 0d, unit, modelUnit);
                int distrIdx;

                HookParametersRecord primitive = RebarPrimitive.GetRebarParams();
                double[] backup = REXGeomUtilityBase.GetXYZ(primitive.Origin, 0);
                double[] basis = null;
                if (primitive.SecondaryDirection != null)
                    basis = REXGeomUtilityBase.UnitVector(RebarPrimitive.GetRebarParams().SecondaryDirection);
                else
                    basis = REXGeomUtilityBase.UnitVector(RebarPrimitive.GetRebarParams().Direction);

                // The span starts with the first segment's StartOffset and adds every segment's
                // length. For example, StartOffset 0.05 with lengths 1.0 and 0.5 puts lastPos 1.55
                // along the basis from the origin.
                double currDistDirOffset = vlk[0].StartOffset;
                for (int i = 0; i < vlk.Length; i++)
                    currDistDirOffset += vlk[i].Length;
                double[] lastPos = REXGeomUtilityBase.AddXYZ(backup, REXGeomUtilityBase.MultiplyVector(basis, currDistDirOffset));

                ro3dModel.GetRebarWriter().AddZoneDistribution(mainElement,
                                                        new RCADPoint(backup),
                                                        new RCADPoint(lastPos), 0, rDist,
                                                        out distrIdx);

                //Place new rebar with distribution
                if (shapeIdx > 0)
                {
                    IRO3dReItem _Reinforcement = mainElement.Reinforcement.Items.Append();
                    _Reinforcement.ShapeIdx = shapeIdx;
                    RCADPoint origin = system.Pref.Convert(PlacementHelper.GetOrigin(RebarPrimitive), unit, modelUnit);
                    RCADVector[] basis2 = PlacementHelper.GetBasis(RebarPrimitive);
                    ro3dModel.GetElementWriter().SetShapeCoordSystem(_Reinforcement, origin, basis2);
                    _Reinforcement.DistributionIdx = distrIdx == 0 ? -1 : distrIdx;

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
        /// Like the BarElement variant, but it always uses Direction and shifts the start point
        /// rather than the end. The result is true only when an item was appended.
        /// </summary>
        private bool InstallLowerLongBar(RebarElement primitive, DistributionSet zn)
        {
            try
            {
                if (null == primitive)
                    return false;

                int shapeIdx = CreateRebarClassType(primitive);

                CurveSegment[] vlk = zn.GetOldData();
                Rcad.Common.Reinforcement.RCADDistrZone[] rDist = ParamFactory.CreateZones(vlk, system, 0d, unit, modelUnit);
                int distrIdx;
                double[] backup = REXGeomUtilityBase.GetXYZ(primitive.GetRebarParams().Origin, 0);
                double[] basis = REXGeomUtilityBase.UnitVector(primitive.GetRebarParams().Direction);
                // Example: lengths 1.0 and 0.5 give an end at origin plus 1.501 along Direction.
                // With a StartOffset of 0.05, the line below moves the start to origin minus 0.05.
                double currDistDirOffset = 0.001;
                for (int i = 0; i < vlk.Length; i++)
                    currDistDirOffset += vlk[i].Length;
                double[] lastPos = REXGeomUtilityBase.AddXYZ(backup, REXGeomUtilityBase.MultiplyVector(basis, currDistDirOffset));

                //Создать закономерность
                backup = REXGeomUtilityBase.AddXYZ(backup, REXGeomUtilityBase.MultiplyVector(basis, -vlk[0].StartOffset));
                ro3dModel.GetRebarWriter().AddZoneDistribution(mainElement,
                                                        new RCADPoint(backup),
                                                        new RCADPoint(lastPos), 0, rDist,
                                                        out distrIdx);

                //Place new rebar with distribution
                if (shapeIdx > 0)
                {
                    IRO3dReItem _Reinforcement = mainElement.Reinforcement.Items.Append();
                    _Reinforcement.ShapeIdx = shapeIdx;
                    RCADPoint origin = system.Pref.Convert(PlacementHelper.GetOrigin(primitive),
                                            unit, modelUnit);
                    RCADVector[] basis2 = PlacementHelper.GetBasis(primitive);
                    ro3dModel.GetElementWriter().SetShapeCoordSystem(_Reinforcement, origin, basis2);
                    _Reinforcement.DistributionIdx = distrIdx == 0 ? -1 : distrIdx;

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
        /// Appends the item first and then writes a free distribution in which the element is both
        /// the reference and the only member. Returns false without appending anything when there
        /// is no shape class.
        /// </summary>
        private bool LowerLongBar(RebarElement primitive)
        {
            if (null == primitive)
                return false;

            int shapeIdx = CreateRebarClassType(primitive);

            if (shapeIdx > 0) //есть класс формы
            {
                IRO3dReItem _Reinforcement = mainElement.Reinforcement.Items.Append();
                _Reinforcement.ShapeIdx = shapeIdx;
                RCADPoint origin = system.Pref.Convert(PlacementHelper.GetOrigin(primitive),
                    unit, modelUnit);
                RCADVector[] basis = PlacementHelper.GetBasis(primitive);
                ro3dModel.GetElementWriter().SetShapeCoordSystem(_Reinforcement, origin, basis);
                // A failed distribution returns 0, which the next line stores as -1, so the item
                // keeps its shape even without a distribution.
                int distrIdx = CreateRadialDistribution(primitive, new RebarElement[] { primitive });
                _Reinforcement.DistributionIdx = distrIdx == 0 ? -1 : distrIdx;
                return true;
            }
            return false;
        }

        /// <summary>
        /// Wraps a single bar in a one-segment set: length and spacing of 1 mm in the working unit,
        /// zero start offset, count 1. It then places the bar along its own Direction through the
        /// zone-based overload. Returns true whenever primitive is non-null, whether or not an item
        /// was appended.
        /// </summary>
        private bool HighLongBar(BarElement primitive)
        {
            if (null == primitive)
                return false;

            CurveSegment[] vlk = new CurveSegment[1];
            vlk[0].Length = system.Pref.Convert(1, Rcad.Common.EUnit.MM, unit);
            vlk[0].Spacing = system.Pref.Convert(1, Rcad.Common.EUnit.MM, unit);
            vlk[0].StartOffset = 0;
            vlk[0].Count = 1;

            DistributionSet zn = new DistributionSet(vlk);
            InstallHighLogitundinalBar(primitive, zn, primitive.GetRebarParams().Direction);

            return true;

        }

        /// <summary>
        /// Выгрузить в набор форм-примитивов стержней
        /// </summary>
        /// <param name="steels">стержни</param>
        private BarGeometry[] ToPrimitiveArray(List<RebarElement> steels)
        {
            // A null list gives an empty array. Otherwise the output keeps the input order
            // one-for-one.
            if (steels == null) return new BarGeometry[0];
            BarGeometry[] res = new BarGeometry[steels.Count];
            for (int i = 0; i < steels.Count; i++)
            {
                res[i] = steels[i].GetRebarParams();
            }
            return res;
        }
    }
}
