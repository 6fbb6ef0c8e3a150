/*
 * Turns Robot reinforcing-bar collections into lists of RebarShapeLoad.RebarShape2 groups, then
 * folds matching groups together. Five collection methods share one pattern: walk the collection
 * by index from 1 to Count, build one group per bar, and hand the list to MergeEqualGroups or
 * MergeCompatibleGroups. Four of them remember the editor id and the group of the last bar read
 * fresh, so consecutive bars with the same ROBarEditorId copy that group's shape instead of
 * reading it again. The merge methods scan the list repeatedly, move one match's positions into
 * its partner, remove the match and start over until a full scan finds nothing. CreateGroup wraps
 * a single bar without any merging.
 */
using System;
using System.Collections.Generic;
using Autodesk.REX.Common;
using RobotOM;

namespace RebarGrouping
{
    using butl;

    /// <summary>
    /// Collects Robot reinforcing bars into RebarShapeLoad.RebarShape2 objects and then merges groups, either those
    /// that compare equal with == or those IsSameGeometry calls compatible.
    /// </summary>
    internal class RebarGroupBuilder
    {
        #region ZbrojeniaPojedyncze

        /// <summary>
        /// Prepares single reinforcing bar for steel concrete export
        /// </summary>
        /// <param name="rebar">bar for manage</param>
        /// <returns>result</returns>
        public RebarShapeLoad.RebarShape2 CreateGroup(RCReinforcingBar rebar)
        {
            // A null bar yields null rather than an empty group; otherwise the group is filled
            // through the one-argument pddVWRpbL overload and returned as is.
            if (rebar == null)
            {
                return null;
            }
            RebarShapeLoad.RebarShape2 result = new RebarShapeLoad.RebarShape2();
            result.pddVWRpbL(rebar);
            return result;
        }
        #endregion

        #region ZbrojeniaPolaPowtarzajaceZbrojeniaPojedyncze    

        /// <summary>
        /// Prepares all kind of reinforcing bars for steel concrete export (NOT PARAMETRIC ONLY)
        /// Bars are accounted
        /// </summary>
        /// <param name="rebars">bars data</param>
        /// <returns>result</returns>
        public List<RebarShapeLoad.RebarShape2> GroupBars(IRCReinforcement reinforcement, IRConcrReinforcingBars rebars)
        {
            if (rebars == null)
            {
                return null;
            }
            // An empty collection also returns null, so callers get null for null or empty input,
            // but an empty list when every bar is parametric or fails to read.
            if (rebars.Count > 0)
            {
                List<RebarShapeLoad.RebarShape2> result = new List<RebarShapeLoad.RebarShape2>();
                bool addNew = true;
                // x and lastAdded persist across iterations and change only when a bar is read
                // fresh without error.
                int x = 0; // id bar
                RebarShapeLoad.RebarShape2 lastAdded = null;

                // Indices run from 1 to Count inclusive, matching the one-based get_item.
                for (int z = 1; z <= rebars.Count; z++)
                {
                    // Parametric bars are skipped entirely: they neither enter the result nor
                    // touch x or lastAdded.
                    if (rebars.get_item(z).IsParametric == false)
                    {
                        RebarShapeLoad.RebarShape2 A = null;
                        addNew = true;
                        try
                        {
                            int currentID = rebars.get_item(z).ROBarEditorId;
                            // Reuse only works for consecutive bars. With editor ids 5, 5, 7, 5
                            // the first 5 is read, the second is copied from it, 7 is read and
                            // becomes lastAdded, and the final 5 is read fresh because x is now 7.
                            if (currentID == x)
                            {
                                A = new RebarShapeLoad.RebarShape2(lastAdded);
                                // The cast to RCReinforcingBar throws if the item is not one, and
                                // the catch below then drops the bar.
                                A.CopyShapeFrom((RCReinforcingBar)rebars.get_item(z), lastAdded);
                            }
                            else
                            {
                                A = new RebarShapeLoad.RebarShape2();
                                // Turning a false ReadBarData into an exception sends it to the
                                // same catch, so the bar is dropped and x and lastAdded keep their
                                // old values; the next bar with that id is then read fresh again.
                                if (!A.ReadBarData(reinforcement, rebars.get_item(z)))
                                {
                                    throw new InvalidOperationException();
                                }
                                // Point group 0 is passed through ExtendStraightSegment and stored
                                // back at index 0. Copies skip this because they take their shape
                                // from lastAdded, which already went through it.
                                A.pddVWRpbL(0, A.ExtendStraightSegment(A.GetPointGroup(0)));
                                // Updating x and lastAdded only after a successful read means a
                                // copy never uses a group whose read failed.
                                x = currentID;
                                lastAdded = A;
                            }
                        }
                        catch (Exception)
                        {
                            // Any exception, whether from the COM calls, the cast or a failed
                            // read, drops only this bar, and the loop goes on.
                            addNew = false;
                        }
                        if (addNew)
                        {
                            result.Add(A);
                        }
                    }
                }
                if (result.Count > 0)
                {
                    // Merging runs over the whole list after reading, so groups from different
                    // editor ids can still be joined when == says they match.
                    MergeEqualGroups(ref result);
                }
                return result;
            }
            return null;
        }

        /// <summary>
        /// Same reading loop and editor-id reuse as GroupBars, but the list is merged with
        /// MergeCompatibleGroups, so groups are joined when IsSameGeometry accepts them rather than
        /// when == does.
        /// </summary>
        public List<RebarShapeLoad.RebarShape2> GroupBarsCompatible(IRCReinforcement reinforcement, IRConcrReinforcingBars rebars)
        {
            if (rebars == null)
            {
                return null;
            }
            if (rebars.Count > 0)
            {
                List<RebarShapeLoad.RebarShape2> result = new List<RebarShapeLoad.RebarShape2>();
                bool addNew = true;
                int x = 0; // id bar
                RebarShapeLoad.RebarShape2 lastAdded = null;

                for (int z = 1; z <= rebars.Count; z++)
                {
                    if (rebars.get_item(z).IsParametric == false)
                    {
                        RebarShapeLoad.RebarShape2 A = null;
                        addNew = true;
                        try
                        {
                            int currentID = rebars.get_item(z).ROBarEditorId;
                            if (currentID == x)
                            {
                                A = new RebarShapeLoad.RebarShape2(lastAdded);
                                A.CopyShapeFrom((RCReinforcingBar)rebars.get_item(z), lastAdded);
                            }
                            else
                            {
                                A = new RebarShapeLoad.RebarShape2();
                                if (!A.ReadBarData(reinforcement, rebars.get_item(z)))
                                {
                                    throw new InvalidOperationException();
                                }
                                A.pddVWRpbL(0, A.ExtendStraightSegment(A.GetPointGroup(0)));
                                x = currentID;
                                lastAdded = A;
                            }
                        }
                        catch (Exception)
                        {
                            addNew = false;
                        }
                        if (addNew)
                        {
                            result.Add(A);
                        }
                    }
                }
                if (result.Count > 0)
                {
                    MergeCompatibleGroups(ref result);
                }
                return result;
            }
            return null;
        }

        /// <summary>
        /// No editor-id reuse: each bar is read on its own, and bars for which ReadBarData returns
        /// false are left out. Parametric bars are not filtered here.
        /// </summary>
        public List<RebarShapeLoad.RebarShape2> GroupBarsSimple(RCReinforcement reinforcement, RCReinforcingBars rebars)
        {
            // Empty or null input returns null, as in the other collection methods.
            if (rebars == null)
            {
                return null;
            }
            if (rebars.Count > 0)
            {
                List<RebarShapeLoad.RebarShape2> result = new List<RebarShapeLoad.RebarShape2>();
                for (int z = 1; z <= rebars.Count; z++)
                {
                    RebarShapeLoad.RebarShape2 rebarCurveData = new RebarShapeLoad.RebarShape2();
                    // The indexer is used instead of get_item, and no try/catch surrounds
                    // ReadBarData, so an exception from it reaches the caller instead of dropping
                    // the bar.
                    if (rebarCurveData.ReadBarData(reinforcement, rebars[z]))
                    {
                        result.Add(rebarCurveData);
                    }
                }
                if (result.Count > 0)
                {
                    MergeEqualGroups(ref result);
                }
                return result;
            }
            return null;
        }

        /// <summary>
        /// Reads every bar, parametric or not, with the same editor-id reuse as GroupBars, and
        /// reports progress once per bar.
        /// </summary>
        public List<RebarShapeLoad.RebarShape2> GroupBarsWithProgress(RCReinforcement reinforcement, RCReinforcingBars rebars, IREXProgress progress)
        {
            if (rebars == null)
            {
                return null;
            }
            RebarShapeLoad.RebarShape2 lastAdded = null;
            if (rebars.Count > 0)
            {
                List<RebarShapeLoad.RebarShape2> result = new List<RebarShapeLoad.RebarShape2>();
                bool addNew = true;
                int x = 0; // id bar
                for (int z = 1; z <= rebars.Count; z++)
                {
                    RebarShapeLoad.RebarShape2 A = null;
                    addNew = true;
                    try
                    {
                        // as yields null for an item that is not an IRConcrReinforcingBar; reading
                        // ROBarEditorId then throws and the catch drops the bar.
                        int currentID = (rebars[z] as RobotOM.IRConcrReinforcingBar).ROBarEditorId;
                        if (currentID == x)
                        {
                            A = new RebarShapeLoad.RebarShape2(lastAdded);
                            A.CopyShapeFrom(rebars[z], lastAdded);
                        }
                        else
                        {
                            A = new RebarShapeLoad.RebarShape2();
                            if (!A.ReadBarData(reinforcement, rebars[z]))
                            {
                                throw new InvalidOperationException();
                            }
                            A.pddVWRpbL(0, A.ExtendStraightSegment(A.GetPointGroup(0)));
                            x = currentID;
                            lastAdded = A;
                        }
                    }
                    catch (Exception)
                    {
                        addNew = false;
                    }

                    if (addNew)
                    {
                        result.Add(A);
                    }

                    // Step runs for every bar, whether or not it was added, so a progress range of
                    // rebars.Count ends exactly full.
                    if (progress != null)
                    {
                        progress.Step();
                    }
                }
                if (result.Count > 0)
                {
                    MergeEqualGroups(ref result);
                }
                return result;
            }
            return null;
        }

        /// <summary>
        /// Same as GroupBarsWithProgress, but groups are joined by IsSameGeometry through
        /// MergeCompatibleGroups.
        /// </summary>
        public List<RebarShapeLoad.RebarShape2> GroupBarsWithProgressCompatible(RCReinforcement reinforcement, RCReinforcingBars rebars, IREXProgress progress)
        {
            if (rebars == null)
            {
                return null;
            }
            if (rebars.Count > 0)
            {
                List<RebarShapeLoad.RebarShape2> result = new List<RebarShapeLoad.RebarShape2>();
                bool addNew = true;
                int x = 0; // id bar
                RebarShapeLoad.RebarShape2 lastAdded = null;

                for (int z = 1; z <= rebars.Count; z++)
                {
                    RebarShapeLoad.RebarShape2 A = null;
                    addNew = true;
                    try
                    {
                        int currentID = (rebars[z] as RobotOM.IRConcrReinforcingBar).ROBarEditorId;
                        if (currentID == x)
                        {
                            A = new RebarShapeLoad.RebarShape2(lastAdded);
                            A.CopyShapeFrom(rebars[z], lastAdded);
                        }
                        else
                        {
                            A = new RebarShapeLoad.RebarShape2();
                            if (!A.ReadBarData(reinforcement, rebars[z]))
                            {
                                throw new InvalidOperationException();
                            }
                            A.pddVWRpbL(0, A.ExtendStraightSegment(A.GetPointGroup(0)));
                            x = currentID;
                            lastAdded = A;
                        }
                    }
                    catch (Exception)
                    {
                        addNew = false;
                    }
                    if (addNew)
                    {
                        result.Add(A);
                    }

                    if (progress != null)
                    {
                        progress.Step();
                    }
                }
                if (result.Count > 0)
                {
                    MergeCompatibleGroups(ref result);
                }
                return result;
            }
            return null;
        }

        /// <summary>
        /// table must not be null. It is changed in place. Returns true whenever it held two or
        /// more groups, whether or not anything merged, and false for zero or one.
        /// </summary>
        public bool MergeEqualGroups(ref List<RebarShapeLoad.RebarShape2> table)
        {
            if (table.Count > 1)
            {
                // Each pass stops at the first matching pair, so n groups that all match take n-1
                // passes, each rescanning from the start.
                bool agregationProcess = true;
                while (agregationProcess)
                {
                    agregationProcess = false;
                    int indexOuter, indexConverter;
                    foreach (RebarShapeLoad.RebarShape2 bar in table)
                    {
                        indexOuter = -1;
                        foreach (RebarShapeLoad.RebarShape2 bar2 in table)
                        {
                            // indexOuter tracks bar2's position so the match can be removed by
                            // index once the inner loop stops.
                            indexOuter++;
                            // Reference check keeps a group from matching itself; == is the
                            // RebarShapeLoad.RebarShape2 operator.
                            if (!object.ReferenceEquals(bar, bar2) && (bar == bar2))
                            {
                                indexConverter = -1;
                                // bar2's positions are appended to bar one at a time, and the
                                // two-argument pddVWRpbL stores bar2's point group for that
                                // position under bar's new last index. If bar has 2 positions and
                                // bar2 has 3, indices 2, 3 and 4 receive bar2's groups 0, 1 and 2.
                                foreach (RobotGeometry.RobotPoint barVal in bar2.Positions)
                                {
                                    indexConverter++;
                                    bar.Positions.Add(barVal);
                                    bar.pddVWRpbL(bar.Positions.Count - 1, bar2.GetPointGroup(indexConverter));
                                }
                                // For table [A, B, C] with A == C: outer A skips itself at index
                                // 0, rejects B at 1, matches C at 2. C's positions go into A,
                                // RemoveAt(2) leaves [A, B], and the next pass finds no match and
                                // ends the loop.
                                table.RemoveAt(indexOuter);
                                agregationProcess = true;
                                // Both breaks are needed because a List enumerator throws
                                // InvalidOperationException once the list changes, so after
                                // RemoveAt neither loop may advance and the while starts a fresh
                                // pass.
                                break;
                            }
                        }
                        if (agregationProcess)
                        {
                            break;
                        }
                    }
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Same pass-and-restart merge as MergeEqualGroups, with RebarShapeLoad.RebarShape2.IsSameGeometry as the match
        /// test.
        /// </summary>
        public bool MergeCompatibleGroups(ref List<RebarShapeLoad.RebarShape2> table)
        {
            if (table.Count > 1)
            {
                bool agregationProcess = true;
                while (agregationProcess)
                {
                    agregationProcess = false;
                    int indexOuter, indexConverter;
                    foreach (RebarShapeLoad.RebarShape2 bar in table)
                    {
                        indexOuter = -1;
                        foreach (RebarShapeLoad.RebarShape2 bar2 in table)
                        {
                            indexOuter++;
                            // The reference check stops a group from matching itself. The outer
                            // group always absorbs the inner one, whose entry is then removed.
                            if (!object.ReferenceEquals(bar, bar2) && (RebarShapeLoad.RebarShape2.IsSameGeometry(bar, bar2)))
                            {
                                indexConverter = -1;
                                foreach (RobotGeometry.RobotPoint barVal in bar2.Positions)
                                {
                                    indexConverter++;
                                    bar.Positions.Add(barVal);
                                    // Positions and point groups are copied exactly as in
                                    // MergeEqualGroups, keeping each appended position paired with
                                    // its point group.
                                    bar.pddVWRpbL(bar.Positions.Count - 1, bar2.GetPointGroup(indexConverter));
                                }
                                // Removal by index, then both breaks, for the same enumerator
                                // reason as in MergeEqualGroups.
                                table.RemoveAt(indexOuter);
                                agregationProcess = true;
                                break;
                            }
                        }
                        if (agregationProcess)
                        {
                            break;
                        }
                    }

                }
                // As with MergeEqualGroups, true means only that two or more groups were present,
                // not that any were merged.
                return true;
            }
            return false;
        }
        #endregion
    }
}
