/*
 * Turns reinforcing bars into RebarShape2 groups and merges groups that match. The Build methods
 * walk a 1-based bar collection and read each bar into a shape, reusing the previous shape when
 * consecutive bars share an ROBarEditorId. Bars whose reading throws are dropped. The list is then
 * collapsed with MergeEqualGroups, which uses ==, or with MergeCompatibleGroups, which uses
 * RebarShape2.IsSameGeometry. A merge moves the absorbed shape's positions and point groups onto
 * the surviving shape. A null collection and an empty collection both give null rather than an
 * empty list.
 */
using System;
using System.Collections.Generic;
using System.Runtime;
namespace RebarGrouping
{
    internal class RebarGroupBuilder
    {
        public RebarGroupBuilder()
        {
        }
        /// <summary>
        /// Reads one bar into a new shape, with no straight-segment extension and no merging; a
        /// null bar gives null.
        /// </summary>
        public RebarShapeLoad.RebarShape2 CreateGroupFromBar(butl.RCReinforcingBar bar)
        {
            if (bar == null)
            {
                return null;
            }
            RebarShapeLoad.RebarShape2 shape = new RebarShapeLoad.RebarShape2();
            shape.ReadFromBar(bar);
            return shape;
        }
        /// <summary>
        /// Skips parametric bars and returns the merged list, which is empty when every remaining
        /// bar fails. A bar with the same ROBarEditorId as the last freshly read bar is copied from
        /// that cached shape instead of being read again. Only the previous read is cached, so
        /// editor ids 5, 5, 7, 5 give a read, a copy, a read and then another read.
        /// </summary>
        public List<RebarShapeLoad.RebarShape2> BuildGroups(butl.IRCReinforcement reinforcement, RobotOM.IRConcrReinforcingBars bars)
        {
            if (bars == null)
            {
                return null;
            }
            if (bars.Count > 0)
            {
                List<RebarShapeLoad.RebarShape2> groups = new List<RebarShapeLoad.RebarShape2>();
                bool succeeded = true;
                int lastEditorId = 0;
                RebarShapeLoad.RebarShape2 lastShape = null;
                // The bar collection is 1-based, so the loop runs from 1 to Count inclusive.
                for (int index = 1; index <= bars.Count; index++)
                {
                    if (!bars.get_item(index).IsParametric)
                    {
                        RebarShapeLoad.RebarShape2 shape = null;
                        // Reset for every bar, so one failure does not drop the bars that follow.
                        succeeded = true;
                        try
                        {
                            int editorId = bars.get_item(index).ROBarEditorId;
                            if (editorId == lastEditorId)
                            {
                                // The copy constructor starts from the cached shape, and
                                // CopyShapeFrom then applies this bar on top of it. The cast
                                // through object converts the RobotOM bar to the butl class at run
                                // time and throws if the object is not one, which skips the bar.
                                shape = new RebarShapeLoad.RebarShape2(lastShape);
                                shape.CopyShapeFrom((butl.RCReinforcingBar)(object)bars.get_item(index), lastShape);
                            }
                            else
                            {
                                shape = new RebarShapeLoad.RebarShape2();
                                if (!shape.ReadBarData(reinforcement, bars.get_item(index)))
                                {
                                    // A false return from ReadBarData is turned into an exception,
                                    // so the catch below skips the bar just as it does for a COM
                                    // failure.
                                    throw new InvalidOperationException();
                                }
                                // Only freshly read shapes have point group 0 replaced by its
                                // straight-segment extension here; the copy branch does not run
                                // this step.
                                shape.SetPointGroup(0, shape.ExtendStraightSegment(shape.GetPointGroup(0)));
                                // The cache is updated only after a successful read, so a failed
                                // read keeps the previous editor id and shape.
                                lastEditorId = editorId;
                                lastShape = shape;
                            }
                        }
                        catch (Exception)
                        {
                            succeeded = false;
                        }
                        if (succeeded)
                        {
                            groups.Add(shape);
                        }
                    }
                }
                if (groups.Count > 0)
                {
                    // Merging runs only on a non-empty list; MergeEqualGroups itself does nothing
                    // with fewer than two entries.
                    MergeEqualGroups(ref groups);
                }
                return groups;
            }
            return null;
        }
        /// <summary>
        /// Same flow as BuildGroups, but the final merge uses MergeCompatibleGroups, so shapes join
        /// when IsSameGeometry matches them rather than when == holds.
        /// </summary>
        public List<RebarShapeLoad.RebarShape2> BuildGroupsByCompare(butl.IRCReinforcement reinforcement, RobotOM.IRConcrReinforcingBars bars)
        {
            if (bars == null)
            {
                return null;
            }
            if (bars.Count > 0)
            {
                List<RebarShapeLoad.RebarShape2> groups = new List<RebarShapeLoad.RebarShape2>();
                bool succeeded = true;
                int lastEditorId = 0;
                RebarShapeLoad.RebarShape2 lastShape = null;
                for (int index = 1; index <= bars.Count; index++)
                {
                    if (!bars.get_item(index).IsParametric)
                    {
                        RebarShapeLoad.RebarShape2 shape = null;
                        succeeded = true;
                        try
                        {
                            int editorId = bars.get_item(index).ROBarEditorId;
                            if (editorId == lastEditorId)
                            {
                                shape = new RebarShapeLoad.RebarShape2(lastShape);
                                shape.CopyShapeFrom((butl.RCReinforcingBar)(object)bars.get_item(index), lastShape);
                            }
                            else
                            {
                                shape = new RebarShapeLoad.RebarShape2();
                                if (!shape.ReadBarData(reinforcement, bars.get_item(index)))
                                {
                                    throw new InvalidOperationException();
                                }
                                shape.SetPointGroup(0, shape.ExtendStraightSegment(shape.GetPointGroup(0)));
                                lastEditorId = editorId;
                                lastShape = shape;
                            }
                        }
                        catch (Exception)
                        {
                            succeeded = false;
                        }
                        if (succeeded)
                        {
                            groups.Add(shape);
                        }
                    }
                }
                if (groups.Count > 0)
                {
                    MergeCompatibleGroups(ref groups);
                }
                return groups;
            }
            return null;
        }
        /// <summary>
        /// Reads every bar fresh, with no editor-id cache, no parametric filter and no
        /// straight-segment extension. A false ReadBarData only skips that bar, but an exception is
        /// not caught and passes to the caller.
        /// </summary>
        public List<RebarShapeLoad.RebarShape2> BuildGroupsPerBar(butl.RCReinforcement reinforcement, butl.RCReinforcingBars bars)
        {
            if (bars == null)
            {
                return null;
            }
            // The concrete collection is cast to its interface to get Count and the 1-based
            // indexer.
            if (((butl.IRCReinforcingBars)bars).Count > 0)
            {
                List<RebarShapeLoad.RebarShape2> groups = new List<RebarShapeLoad.RebarShape2>();
                for (int index = 1; index <= ((butl.IRCReinforcingBars)bars).Count; index++)
                {
                    RebarShapeLoad.RebarShape2 shape = new RebarShapeLoad.RebarShape2();
                    if (shape.ReadBarData(reinforcement, ((butl.IRCReinforcingBars)bars)[index]))
                    {
                        groups.Add(shape);
                    }
                }
                if (groups.Count > 0)
                {
                    MergeEqualGroups(ref groups);
                }
                return groups;
            }
            return null;
        }
        /// <summary>
        /// Works like BuildGroups, but over the butl collection and without the parametric filter.
        /// It steps progress once for every bar, kept or not, and progress may be null.
        /// </summary>
        public List<RebarShapeLoad.RebarShape2> BuildGroupsWithProgress(butl.RCReinforcement reinforcement, butl.RCReinforcingBars bars, Autodesk.REX.Common.IREXProgress progress)
        {
            if (bars == null)
            {
                return null;
            }
            RebarShapeLoad.RebarShape2 lastShape = null;
            if (((butl.IRCReinforcingBars)bars).Count > 0)
            {
                List<RebarShapeLoad.RebarShape2> groups = new List<RebarShapeLoad.RebarShape2>();
                bool succeeded = true;
                int lastEditorId = 0;
                for (int index = 1; index <= ((butl.IRCReinforcingBars)bars).Count; index++)
                {
                    RebarShapeLoad.RebarShape2 shape = null;
                    succeeded = true;
                    try
                    {
                        // The editor id comes from the RobotOM bar interface, so each butl bar is
                        // cast to it; a bar that does not support it throws and is skipped.
                        int editorId = ((RobotOM.IRConcrReinforcingBar)((butl.IRCReinforcingBars)bars)[index]).ROBarEditorId;
                        if (editorId == lastEditorId)
                        {
                            shape = new RebarShapeLoad.RebarShape2(lastShape);
                            shape.CopyShapeFrom(((butl.IRCReinforcingBars)bars)[index], lastShape);
                        }
                        else
                        {
                            shape = new RebarShapeLoad.RebarShape2();
                            if (!shape.ReadBarData(reinforcement, ((butl.IRCReinforcingBars)bars)[index]))
                            {
                                throw new InvalidOperationException();
                            }
                            shape.SetPointGroup(0, shape.ExtendStraightSegment(shape.GetPointGroup(0)));
                            lastEditorId = editorId;
                            lastShape = shape;
                        }
                    }
                    catch (Exception)
                    {
                        succeeded = false;
                    }
                    if (succeeded)
                    {
                        groups.Add(shape);
                    }
                    if (progress != null)
                    {
                        // Stepping after the try/catch means failed bars also advance progress, so
                        // the step count always equals Count.
                        progress.Step();
                    }
                }
                if (groups.Count > 0)
                {
                    MergeEqualGroups(ref groups);
                }
                return groups;
            }
            return null;
        }
        /// <summary>
        /// Same as BuildGroupsWithProgress, except that the final merge is MergeCompatibleGroups.
        /// </summary>
        public List<RebarShapeLoad.RebarShape2> BuildGroupsWithProgressByCompare(butl.RCReinforcement reinforcement, butl.RCReinforcingBars bars, Autodesk.REX.Common.IREXProgress progress)
        {
            if (bars == null)
            {
                return null;
            }
            if (((butl.IRCReinforcingBars)bars).Count > 0)
            {
                List<RebarShapeLoad.RebarShape2> groups = new List<RebarShapeLoad.RebarShape2>();
                bool succeeded = true;
                int lastEditorId = 0;
                RebarShapeLoad.RebarShape2 lastShape = null;
                for (int index = 1; index <= ((butl.IRCReinforcingBars)bars).Count; index++)
                {
                    RebarShapeLoad.RebarShape2 shape = null;
                    succeeded = true;
                    try
                    {
                        int editorId = ((RobotOM.IRConcrReinforcingBar)((butl.IRCReinforcingBars)bars)[index]).ROBarEditorId;
                        if (editorId == lastEditorId)
                        {
                            shape = new RebarShapeLoad.RebarShape2(lastShape);
                            shape.CopyShapeFrom(((butl.IRCReinforcingBars)bars)[index], lastShape);
                        }
                        else
                        {
                            shape = new RebarShapeLoad.RebarShape2();
                            if (!shape.ReadBarData(reinforcement, ((butl.IRCReinforcingBars)bars)[index]))
                            {
                                throw new InvalidOperationException();
                            }
                            shape.SetPointGroup(0, shape.ExtendStraightSegment(shape.GetPointGroup(0)));
                            lastEditorId = editorId;
                            lastShape = shape;
                        }
                    }
                    catch (Exception)
                    {
                        succeeded = false;
                    }
                    if (succeeded)
                    {
                        groups.Add(shape);
                    }
                    if (progress != null)
                    {
                        progress.Step();
                    }
                }
                if (groups.Count > 0)
                {
                    MergeCompatibleGroups(ref groups);
                }
                return groups;
            }
            return null;
        }
        /// <summary>
        /// Finds the first target that has another entry equal to it by RebarShape2's == operator,
        /// moves that entry's positions onto the target and removes the entry. It repeats until a
        /// full pass finds no pair. It returns true whenever the list had at least two entries,
        /// even if nothing merged. For [A, B, C] with A == C, C's positions go onto A and index 2
        /// is removed, leaving [A, B]. The next pass finds nothing and the loop ends.
        /// </summary>
        public bool MergeEqualGroups(ref List<RebarShapeLoad.RebarShape2> groups)
        {
            if (groups.Count > 1)
            {
                bool merged = true;
                while (merged)
                {
                    merged = false;
                    int removeIndex;
                    int pointIndex;
                    foreach (RebarShapeLoad.RebarShape2 target in groups)
                    {
                        removeIndex = -1;
                        foreach (RebarShapeLoad.RebarShape2 other in groups)
                        {
                            removeIndex++;
                            // ReferenceEquals stops a shape from merging with itself, which ==
                            // alone might allow.
                            if (!object.ReferenceEquals(target, other) && target == other)
                            {
                                pointIndex = -1;
                                foreach (RobotGeometry.RobotPoint point in other.Positions)
                                {
                                    pointIndex++;
                                    // Each absorbed position is appended, and its point group is
                                    // then stored at the new last index, so positions and point
                                    // groups stay aligned by index.
                                    target.Positions.Add(point);
                                    target.SetPointGroup(target.Positions.Count - 1, other.GetPointGroup(pointIndex));
                                }
                                // removeIndex counts the other entry's place in the list, so the
                                // match is removed by index while both enumerators are still open.
                                groups.RemoveAt(removeIndex);
                                merged = true;
                                // Both loops have to stop here: enumerating a List<T> further
                                // after RemoveAt throws InvalidOperationException, so the outer
                                // while restarts the scan from the start.
                                break;
                            }
                        }
                        if (merged)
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
        /// Same merge procedure as MergeEqualGroups, but a pair matches when
        /// RebarShape2.IsSameGeometry reports the same geometry, not when == holds.
        /// </summary>
        public bool MergeCompatibleGroups(ref List<RebarShapeLoad.RebarShape2> groups)
        {
            if (groups.Count > 1)
            {
                bool merged = true;
                while (merged)
                {
                    merged = false;
                    int removeIndex;
                    int pointIndex;
                    foreach (RebarShapeLoad.RebarShape2 target in groups)
                    {
                        removeIndex = -1;
                        foreach (RebarShapeLoad.RebarShape2 other in groups)
                        {
                            removeIndex++;
                            if (!object.ReferenceEquals(target, other) && RebarShapeLoad.RebarShape2.IsSameGeometry(target, other))
                            {
                                pointIndex = -1;
                                foreach (RobotGeometry.RobotPoint point in other.Positions)
                                {
                                    pointIndex++;
                                    target.Positions.Add(point);
                                    target.SetPointGroup(target.Positions.Count - 1, other.GetPointGroup(pointIndex));
                                }
                                groups.RemoveAt(removeIndex);
                                merged = true;
                                break;
                            }
                        }
                        if (merged)
                        {
                            break;
                        }
                    }
                }
                return true;
            }
            return false;
        }
    }
}
