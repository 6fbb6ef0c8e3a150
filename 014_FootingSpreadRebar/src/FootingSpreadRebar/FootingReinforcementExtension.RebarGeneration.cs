/*
 * Turns computed footing reinforcement into model rebars through the Controller, then offers an
 * alternate hand-off of the same inputs to an RCad exporter. GenerateFootingRebars walks up to
 * four groups in a fixed order: main link bars, anchor bars, secondary link bars, then main and
 * secondary stirrup items. Each item passes through the same steps: pick a shape-based or
 * type-based path, resolve the two hook directions, create the bar, then append its axis segments.
 * A local success flag is reset per group so that each failing group adds at most one minor error
 * to the backend. The hook-direction helpers share one sign rule on hook angles, and CountBars
 * sizes the progress bar.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Rcad.Common;
using REX.DReinfFootingSpread.Resources.Strings;
using REX.Common;
using REXErrorLevel = Autodesk.REX.Common.REXErrorLevel;

using FootingReinforcement;
namespace FootingSpreadRebar
{
    internal partial class FootingReinforcementExtension : REXExtensionObject, FootingReinforcement.IExportCommand
    {
        /// <summary>
        /// Creates every bar for one footing. The main set is read through
        /// backend.GetFootingData(); the secondary set is used only when usegenoutput is true. bars
        /// is not read here.
        /// </summary>
        private void GenerateFootingRebars(FootingReinforcement.CalculationResult result, FootingReinforcement.GenerationContext context,
            FootingReinforcement.PointGeometryData steel, Rcad.Common.RCAD_DB_Bar[] bars,
            RexExtensions.ExtensionHost backend, bool usegenoutput)
        {
            // The flag is reset to false on every call, so a true value from an earlier run does
            // not carry over. It is set to true only when ExtraRebars is non-null and has at least
            // one entry.
            Controller.GetPlugin().Settings.RebarPostGenerateCorrection = false;
            if (ExtraRebars != null && ExtraRebars.Count > 0)
                Controller.GetPlugin().Settings.RebarPostGenerateCorrection = true;

            // Holds the handle returned by the last create call. The add-segment calls that follow
            // use it to attach their segments to that bar.
            int id = 0;
            // These type-path locals and the shape-path locals below are declared once and reused
            // by every loop. Each item refreshes only the set that belongs to its own path, so the
            // other set keeps the values from an earlier item.
            Autodesk.Revit.DB.Structure.RebarBarType rbt = null;
            Autodesk.Revit.DB.Structure.RebarHookType rht1 = null;
            Autodesk.Revit.DB.Structure.RebarHookType rht2 = null;
            // These defaults are always overwritten by the direction helpers before any bar is
            // created.
            FootingReinforcement.BarDirection hook1foward = FootingReinforcement.BarDirection.inward;
            FootingReinforcement.BarDirection hook2foward = FootingReinforcement.BarDirection.outward;

            // Set for each item on the shape path. FindGroupAndBar also fills rbId through its out
            // parameter.
            FootingReinforcement.BarBendingShape rbShape = null;
            FootingReinforcement.BarItem rbId = null;
            Geometry.PolarSegment rh1 = null;
            Geometry.PolarSegment rh2 = null;

            // Any exception thrown in any group stops all later groups. It is reported once, as a
            // minor error carrying its message.
            try
            {
                // set prograss bar.
                Mode = CountBars(result);
                // The step count is the bar total times ElementCounter.GetCount(). For example, 24
                // bars and a count of 3 give 72 steps.
                if (ShowProgress)
                {
                    Controller.EnableCounting(true);
                    int quant = Mode * ElementCounter.GetCount();
                    backend.System.SystemBase.Tools.Prograss.Show(quant);
                    backend.System.SystemBase.Tools.Prograss.Header = Texts.ProgressHeaderText();
                    backend.System.SystemBase.Tools.Prograss.Text = Texts.ProgressInfoText();
                    backend.System.SystemBase.Tools.Prograss.Steps = quant;
                }
                // A shared failure flag. It is set back to true before each group, so a failure in
                // one group does not produce an error message for the next.
                bool allOk = true;
                // The footing data is fetched once here. cur holds the main bar sets and ofoot the
                // secondary bars, and each group runs only when its set's DataEnabled() is true.
                var bs = backend.GetFootingData();
                var cur = bs.BarSets;
                var ofoot = bs.SecondaryBars;
                if (cur.DataEnabled())
                {
                    for (int i = 0; i < cur.LinkItems().Count; ++i)
                    {
                        var p = cur.LinkItems()[i];
                        var be = p.GetGeometry();
                        // NeedsRebarUpdate() chooses the path. On the shape path a bar shape is
                        // found by the group name derived from diameter and bar name, and the
                        // hooks are found by angle. On the type path Revit bar and hook types are
                        // read from steel.Bars at BarIndex.
                        if (backend.GetFootingData().NeedsRebarUpdate())
                        {
                            rbShape = FindGroupAndBar(FindGroupNameForBar(be.Diameter, be.BarName), be.BarName, out rbId);
                            // An item whose shape cannot be found is skipped without creating a
                            // bar, setting the failure flag or adding an error.
                            if (rbShape == null)
                                continue;
                            rh1 = FindHookByAngle(be.StartHook);
                            rh2 = FindHookByAngle(be.EndHook);
                        }
                        else
                        {
                            // The as casts give null rather than throwing when the stored object
                            // is not the expected Revit type. The null is then passed on to
                            // CreateRebar.
                            rbt = steel.Bars[be.BarIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                            rht1 = steel.Bars[be.BarIndex].StartHook as Autodesk.Revit.DB.Structure.RebarHookType;
                            rht2 = steel.Bars[be.BarIndex].EndHook as Autodesk.Revit.DB.Structure.RebarHookType;
                        }

                        // The return value is not used. Only the two out directions matter, and
                        // they come from the signs of the item's StartHook and EndHook.
                        ResolveBarDirections(be, out hook1foward, out hook2foward);

                        // A main bar is created with its layout offset where the result has
                        // offsets, else without one. Offsets are indexed by the same i as
                        // LinkItems, so they must have at least as many entries.
                        if (backend.GetFootingData().NeedsRebarUpdate())
                        {   
                            // The same null test on LayoutOffsets is made on both paths. On the
                            // type path, an offset is passed only when the result has offsets.
                            if (result.LayoutOffsets != null)
                                id = Controller.CreateRebarFromShape(
                                    be.StartPoint, be.EndPoint, rbShape, rh1, rh2, hook1foward, hook2foward,
                                    rbId, result.LayoutOffsets[i], p.Source);
                            else
                                id = Controller.CreateRebarFromShape(
                                    be.StartPoint, be.EndPoint, rbShape, rh1, rh2, hook1foward, hook2foward,
                                    rbId, p.Source);
                        }
                        else
                        {
                            if (result.LayoutOffsets != null)
                                id = Controller.CreateRebar(
                                    be.StartPoint, be.EndPoint, rbt, rht1, rht2, hook1foward, hook2foward,
                                    result.LayoutOffsets[i]);
                            else
                                id = Controller.CreateRebar(
                                    be.StartPoint, be.EndPoint, rbt, rht1, rht2, hook1foward, hook2foward);
                        }

                        // set data.
                        var axisLines = cur.LinkHooks()[i].GetSegments();
                        // LinkHooks() is indexed by the same i as LinkItems(), with no bound
                        // check, so it must have an entry for each link item. A failed segment
                        // marks the group as failed, but the remaining segments and bars are still
                        // processed.
                        foreach (var al in axisLines)
                        {
                            if (backend.GetFootingData().NeedsRebarUpdate())
                            {
                                if (!Controller.AddShapeSegment(id, al.StartPoint, al.EndPoint, al.Radius))
                                    allOk = false;
                            }
                            else
                            {
                                if (!Controller.AddSegment(id, al.StartPoint, al.EndPoint, al.Radius))
                                    allOk = false;
                            }
                        }
                    }

                    // At most one minor error is raised for the whole link group, not one per bar.
                    if (!allOk)
                        backend.AddError(Texts.ErrorBarsGenerText(), REXErrorLevel.REXErrorMinor);

                    // Reset so that failures in the link bars do not also trigger the dowel
                    // message.
                    allOk = true;
                    // Anchor items are created as single straight bars from the start and end
                    // points. The third argument is 0 and no axis segments are added, so id is not
                    // updated in this loop.
                    for (int i = 0; i < cur.AnchorItems().Count; ++i)
                    {
                        var p = cur.AnchorItems()[i];
                        var be = p.GetGeometry();
                        if (backend.GetFootingData().NeedsRebarUpdate())
                        {
                            rbShape = FindGroupAndBar(FindGroupNameForBar(be.Diameter, be.BarName), be.BarName, out rbId);
                            if (rbShape == null)
                                continue;
                            rh1 = FindHookByAngle(be.StartHook);
                            rh2 = FindHookByAngle(be.EndHook);
                        }
                        else
                        {
                            rbt = steel.Bars[be.BarIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                            rht1 = steel.Bars[be.BarIndex].StartHook as Autodesk.Revit.DB.Structure.RebarHookType;
                            rht2 = steel.Bars[be.BarIndex].EndHook as Autodesk.Revit.DB.Structure.RebarHookType;
                        }

                        ResolveBarDirections(be, out hook1foward, out hook2foward);

                        // Here the create calls return success flags rather than a handle, and a
                        // false result marks the group as failed.
                        if (backend.GetFootingData().NeedsRebarUpdate())
                        {
                            if (!Controller.CreateSingleRebarFromShape(
                                be.StartPoint, be.EndPoint, 0, rbShape, rh1, rh2, hook1foward, hook2foward,
                                rbId, p.Source))
                                allOk = false;
                        }
                        else
                        {
                            if (!Controller.CreateSingleRebar(
                                be.StartPoint, be.EndPoint, 0, rbt, rht1, rht2, hook1foward, hook2foward))
                                allOk = false;
                        }
                    }

                    // A failure in any anchor bar adds the dowel error text once.
                    if (!allOk)
                        backend.AddError(
                            Texts.ErrorDowelGenerText(), 
                            REXErrorLevel.REXErrorMinor);
                }

                // Secondary bars are generated only when the caller asks for generated output and
                // the secondary set is enabled.
                if (usegenoutput && ofoot.DataEnabled())
                {
                    allOk = true;
                    // Unlike the main link loop, each secondary item carries its own offset in
                    // be.Offset. No LayoutOffsets entry from the result is used.
                    for (int i = 0; i < ofoot.LinkItemsList().Count; ++i)
                    {
                        var p = ofoot.LinkItemsList()[i];
                        var be = p.GetGeometry();
                        if (backend.GetFootingData().NeedsRebarUpdate())
                        {
                            rbShape = FindGroupAndBar(FindGroupNameForBar(be.Diameter, be.BarName), be.BarName, out rbId);
                            if (rbShape == null)
                                continue;
                            rh1 = FindHookByAngle(be.StartHook);
                            rh2 = FindHookByAngle(be.EndHook);
                        }
                        else
                        {
                            rbt = steel.Bars[be.BarIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                            rht1 = steel.Bars[be.BarIndex].StartHook as Autodesk.Revit.DB.Structure.RebarHookType;
                            rht2 = steel.Bars[be.BarIndex].EndHook as Autodesk.Revit.DB.Structure.RebarHookType;
                        }

                        ResolveBarDirections(be, out hook1foward, out hook2foward);

                        // The hook list is checked for length, null and segment count at this
                        // index. A multi-segment bar with offset is built only when all three
                        // checks pass; otherwise a single straight bar is created from the two end
                        // points.
                        if (ofoot.LinkHooksList().Count > i && ofoot.LinkHooksList()[i] != null && ofoot.LinkHooksList()[i].SegmentCount() > 0)
                        {
                            var axisLines = ofoot.LinkHooksList()[i].GetSegments();
                            if (backend.GetFootingData().NeedsRebarUpdate())
                            {
                                // The returned id ties the segments added below to this bar.
                                id = Controller.CreateRebarFromShape(
                                    be.StartPoint, be.EndPoint, rbShape, rh1, rh2, hook1foward, hook2foward, 
                                    rbId, be.Offset, p.Source);
                            }
                            else
                            {
                                id = Controller.CreateRebar(
                                    be.StartPoint, be.EndPoint, rbt, rht1, rht2, hook1foward, hook2foward, 
                                    be.Offset);
                            }
                            foreach (var al in axisLines)
                            {
                                if (backend.GetFootingData().NeedsRebarUpdate())
                                {
                                    if (!Controller.AddShapeSegment(id, al.StartPoint, al.EndPoint, al.Radius))
                                        allOk = false;
                                }
                                else
                                {
                                    if (!Controller.AddSegment(id, al.StartPoint, al.EndPoint, al.Radius))
                                        allOk = false;
                                }
                            }
                        }
                        else
                        {
                            // This fallback creates a bar with no added segments. Its success flag
                            // is gathered into the same group result.
                            if (backend.GetFootingData().NeedsRebarUpdate())
                            {
                                if (!Controller.CreateSingleRebarFromShape(
                                    be.StartPoint, be.EndPoint, 0, rbShape, rh1, rh2, hook1foward, hook2foward,
                                    rbId, p.Source))
                                    allOk = false;
                            }
                            else
                            {
                                if (!Controller.CreateSingleRebar(
                                    be.StartPoint, be.EndPoint, 0, rbt, rht1, rht2, hook1foward, hook2foward))
                                    allOk = false;
                            }
                        }
                    }

                    // Secondary link-bar failures are reported with the stirrup error text.
                    if (!allOk)
                        backend.AddError(
                            Texts.ErrorStirrGenerText(), 
                            REXErrorLevel.REXErrorMinor);
                }

                // other output.
                if (cur.DataEnabled())
                {
                    allOk = true;
                    // Stirrup items are read with GetParameters(), which gives an origin and
                    // direction rather than start and end points. Their hook directions come from
                    // the hook-parameter record.
                    for (int i = 0; i < cur.BarItems().Count; ++i)
                    {
                        var p = cur.BarItems()[i];
                        var be = p.GetParameters();
                        if (backend.GetFootingData().NeedsRebarUpdate())
                        {
                            rbShape = FindGroupAndBar(FindGroupNameForBar(be.Diameter, be.BarName), be.BarName, out rbId);
                            if (rbShape == null)
                                continue;
                            rh1 = FindHookByAngle(be.StartHook);
                            rh2 = FindHookByAngle(be.EndHook);
                        }
                        else
                        {
                            rbt = steel.Bars[be.BarIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                            rht1 = steel.Bars[be.BarIndex].StartHook as Autodesk.Revit.DB.Structure.RebarHookType;
                            rht2 = steel.Bars[be.BarIndex].EndHook as Autodesk.Revit.DB.Structure.RebarHookType;
                        }

                        // This applies the same sign rule as ResolveBarDirections, but to the
                        // hook-parameter record type.
                        ResolveBendDirections(be, out hook1foward, out hook2foward);

                        // Each main stirrup is given the fixed reference axis {0,0,-1}. The
                        // secondary stirrups use the axis stored on each item instead.
                        double[] rd = new double[] { 0, 0, -1 };
                        // Each branch of the column-kind test makes the same create calls with the
                        // same arguments.
                        if (context.ColumnType == FootingReinforcement.ColumnKind.Rectangular)
                        {
                            if (backend.GetFootingData().NeedsRebarUpdate())
                            {
                                id = Controller.CreateStirrupFromShape(
                                    be.Origin, be.Direction, rbShape, rh1, rh2, hook1foward, hook2foward, rbId, rd, p.Source);
                            }
                            else
                            {
                                id = Controller.CreateStirrup(
                                be.Origin, be.Direction, rbt, rht1, rht2, hook1foward, hook2foward, rd);
                            }
                        }
                        else
                        {
                            if (backend.GetFootingData().NeedsRebarUpdate())
                            {
                                id = Controller.CreateStirrupFromShape(
                                    be.Origin, be.Direction, rbShape, rh1, rh2, hook1foward, hook2foward, rbId, rd, p.Source);
                            }
                            else
                            {
                                id = Controller.CreateStirrup(
                                be.Origin, be.Direction, rbt, rht1, rht2, hook1foward, hook2foward, rd);
                            }
                        }
                        // HookItems() is indexed by the same i with no bound check, so it needs an
                        // entry for each bar item. Every returned segment is appended to the
                        // stirrup just created.
                        var axisLines = cur.HookItems()[i].GetSegments();
                        foreach (var al in axisLines)
                        {
                            if (backend.GetFootingData().NeedsRebarUpdate())
                            {
                                if (!Controller.AddStirrupShapeSegment(id, al.StartPoint, al.EndPoint, al.Radius))
                                    allOk = false;
                            }
                            else
                            {
                                if (!Controller.AddStirrupSegment(id, al.StartPoint, al.EndPoint, al.Radius))
                                    allOk = false;
                            }
                        }
                    }
                    // One minor stirrup error is raised if any main stirrup segment failed.
                    if (!allOk)
                        backend.AddError(
                            Texts.ErrorStirrGenerText(), 
                            REXErrorLevel.REXErrorMinor);
                }

                if (usegenoutput && ofoot.DataEnabled())
                {
                    allOk = true;
                    // Secondary stirrups use the item's own ReferenceAxis twice: once to resolve
                    // hook directions and once as the axis passed at creation.
                    for (int i = 0; i < ofoot.BarItemsList().Count; ++i)
                    {
                        var p = ofoot.BarItemsList()[i];
                        var be = p.GetParameters();
                        if (backend.GetFootingData().NeedsRebarUpdate())
                        {
                            rbShape = FindGroupAndBar(FindGroupNameForBar(be.Diameter, be.BarName), be.BarName, out rbId);
                            if (rbShape == null)
                                continue;
                            rh1 = FindHookByAngle(be.StartHook);
                            rh2 = FindHookByAngle(be.EndHook);
                        }
                        else
                        {
                            rbt = steel.Bars[be.BarIndex].BarType as Autodesk.Revit.DB.Structure.RebarBarType;
                            rht1 = steel.Bars[be.BarIndex].StartHook as Autodesk.Revit.DB.Structure.RebarHookType;
                            rht2 = steel.Bars[be.BarIndex].EndHook as Autodesk.Revit.DB.Structure.RebarHookType;
                        }

                        // Both directions are flipped when the item's direction differs from the
                        // unit reference axis, as worked through in ResolveDirectionsWithAxis.
                        ResolveDirectionsWithAxis(be, out hook1foward, out hook2foward, be.ReferenceAxis);

                        // With no hook segments, no stirrup is created: a single bar is created
                        // from Origin and Direction instead.
                        if (ofoot.HookItemsList().Count > i && ofoot.HookItemsList()[i] != null && ofoot.HookItemsList()[i].SegmentCount() > 0)
                        {
                            // These segments belong to the stirrup whose handle is returned just
                            // below.
                            var axisLines = ofoot.HookItemsList()[i].GetSegments();
                            if (backend.GetFootingData().NeedsRebarUpdate())
                            {
                                id = Controller.CreateStirrupFromShape(
                                    be.Origin, be.Direction, rbShape, rh1, rh2, hook1foward, hook2foward, rbId, be.ReferenceAxis, p.Source);
                            }
                            else
                            {
                                id = Controller.CreateStirrup(
                                be.Origin, be.Direction, rbt, rht1, rht2, hook1foward, hook2foward, be.ReferenceAxis);
                            }
                            foreach (var al in axisLines)
                            {
                                if (backend.GetFootingData().NeedsRebarUpdate())
                                {
                                    if (!Controller.AddStirrupShapeSegment(id, al.StartPoint, al.EndPoint, al.Radius))
                                        allOk = false;
                                }
                                else
                                {
                                    if (!Controller.AddStirrupSegment(id, al.StartPoint, al.EndPoint, al.Radius))
                                        allOk = false;
                                }
                            }
                        }
                        else
                        {
                            // The fallback single bar is built from Origin and Direction, passed
                            // where the other single-bar calls take start and end points.
                            if (backend.GetFootingData().NeedsRebarUpdate())
                            {
                                if (!Controller.CreateSingleRebarFromShape(
                                    be.Origin, be.Direction, 0, rbShape, rh1, rh2, 
                                    hook1foward, hook2foward, rbId, p.Source))
                                    allOk = false;
                            }
                            else
                            {
                                if (!Controller.CreateSingleRebar(
                                    be.Origin, be.Direction, 0, rbt, rht1, rht2, 
                                    hook1foward, hook2foward))
                                    allOk = false;
                            }
                        }
                    }

                    // A failure in any secondary stirrup or fallback bar adds one stirrup error.
                    if (!allOk)
                        backend.AddError(
                            Texts.ErrorStirrGenerText(), 
                            REXErrorLevel.REXErrorMinor);
                }
            }
            catch(Exception e)
            {
                // Only the exception message is kept. Bars created before the throw stay in place,
                // and the later groups are not run.
                backend.AddError(e.Message, REXErrorLevel.REXErrorMinor);
            }
        }

        /// <summary>
        /// Sets the two hook directions from the hook-angle signs. Start defaults to inward and end
        /// to outward, and a negative angle flips that end. For example, StartHook -90 and EndHook
        /// 90 give outward and outward. It always returns true.
        /// </summary>
        private bool ResolveBarDirections(FootingReinforcement.BarGeometry be, 
            out FootingReinforcement.BarDirection hook1foward, out FootingReinforcement.BarDirection hook2foward)
        {
            hook1foward = FootingReinforcement.BarDirection.inward;
            hook2foward = FootingReinforcement.BarDirection.outward;
            if (be.StartHook < 0)
                hook1foward = FootingReinforcement.BarDirection.outward;
            if (be.EndHook < 0)
                hook2foward = FootingReinforcement.BarDirection.inward;
            return true;
        }

        /// <summary>
        /// Applies the same sign rule as ResolveBarDirections to a hook-parameter record. For
        /// example, StartHook 135 and EndHook -135 give inward and inward. It always returns true.
        /// </summary>
        private bool ResolveBendDirections(FootingReinforcement.HookParametersRecord be,
            out FootingReinforcement.BarDirection hook1foward, out FootingReinforcement.BarDirection hook2foward)
        {
            hook1foward = FootingReinforcement.BarDirection.inward;
            hook2foward = FootingReinforcement.BarDirection.outward;
            if (be.StartHook < 0)
                hook1foward = FootingReinforcement.BarDirection.outward;
            if (be.EndHook < 0)
                hook2foward = FootingReinforcement.BarDirection.inward;
            return true;
        }

        /// <summary>
        /// Starts with the same sign rule, then swaps both directions when the item's direction
        /// does not match the normalized axis oldiz. The match allows a tolerance of 0.001 per
        /// component.
        /// </summary>
        private bool ResolveDirectionsWithAxis(FootingReinforcement.HookParametersRecord be, out FootingReinforcement.BarDirection hook1foward, out FootingReinforcement.BarDirection hook2foward, double[] oldiz)
        {
            hook1foward = FootingReinforcement.BarDirection.inward;
            hook2foward = FootingReinforcement.BarDirection.outward;
            if (be.StartHook < 0)
                hook1foward = FootingReinforcement.BarDirection.outward;
            if (be.EndHook < 0)
                hook2foward = FootingReinforcement.BarDirection.inward;


            // ii is computed but not read in this method.
            var ii = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(be.Direction);
            var oi = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(oldiz);
            // The Direction components are compared as stored against the unit axis. For example,
            // Direction {0,0,-1} against oldiz {0,0,2}, which normalizes to {0,0,1}, differs by 2
            // in z. A sign-rule pair of inward and outward therefore becomes outward and inward.
            if (Math.Abs(be.Direction[0] - oi[0]) > 0.001 ||
                Math.Abs(be.Direction[1] - oi[1]) > 0.001 ||
                Math.Abs(be.Direction[2] - oi[2]) > 0.001)
            {
                // Each direction is inverted on its own, so the swap holds whatever the sign rule
                // chose.
                if (hook1foward == FootingReinforcement.BarDirection.outward)
                    hook1foward = FootingReinforcement.BarDirection.inward;
                else
                    hook1foward = FootingReinforcement.BarDirection.outward;
                if (hook2foward == FootingReinforcement.BarDirection.outward)
                    hook2foward = FootingReinforcement.BarDirection.inward;
                else
                    hook2foward = FootingReinforcement.BarDirection.outward;
            }
            // It always returns true, and the caller ignores the value.
            return true;
        }

        /// <summary>
        /// Passes all inputs to an RCad exporter, but only when the run context is the literal
        /// string "RCad". It returns true when it hands the data over and false when it does
        /// nothing.
        /// </summary>
        private bool RunRCadExport(FootingReinforcement.GenerationContext geometry, FootingReinforcement.BarParameters barParams, FootingReinforcement.DowelParameters dowelParams, DrawingOptions.DrawingOptionsValues options, FootingReinforcement.PointGeometryData steelParams, FootingReinforcement.CalculationResult reinfObject, Rcad.Common.RCAD_DB_Bar[] barDatabase, RexExtensions.ExtensionHost backend)
        {
            // When the context is anything else, nothing is shown or exported and false is
            // returned.
            if (backend.ExtensionContext.Control.RunContext == "RCad")
            {
                // show prograss bar.
                if (ShowProgress)
                {
                    // Shown with 0 as its argument and no Steps value set, unlike the progress
                    // set-up in GenerateFootingRebars.
                    backend.System.SystemBase.Tools.Prograss.Show(0);
                    backend.System.SystemBase.Tools.Prograss.Header = Texts.ProgressHeaderText();
                    backend.System.SystemBase.Tools.Prograss.Text = Texts.ProgressInfoText();
                }

                // A SortedList keyed by fixed strings. Add throws on a duplicate key, so each key
                // must appear once, and GetData receives the inputs under these names.
                var dic = new System.Collections.SortedList();
                // FormworkOnly is copied from reinfSettings onto the geometry before the geometry
                // is stored. The exporter therefore sees the current setting, and the caller's
                // geometry object is changed.
                geometry.FormworkOnly = reinfSettings.FormworkOnly;
                dic.Add("GEOMPARAM", geometry);
                dic.Add("BARPARAM", barParams);
                dic.Add("DOWELPARAM", dowelParams);
                dic.Add("STIRPARAM", options);
                dic.Add("STEELPARAM", steelParams);
                dic.Add("REINFOBJ", reinfObject);
                dic.Add("BARDBASE", barDatabase);

                // The exporter is built around the same backend and receives the whole dictionary
                // in a single GetData call.
                var cn = new FootingReinforcement.RCadExporter(backend);
                cn.GetData(dic);

                return true;
            }

            return false;
        }

        /// <summary>
        /// Adds the bar, dowel and stirrup counts of the result. For example, 12 + 8 + 4 gives 24.
        /// The total is stored in Mode and multiplied into the progress step count.
        /// </summary>
        private int CountBars(FootingReinforcement.CalculationResult result)
        {
            int sum = 0;
            sum += result.BarCount;
            sum += result.DowelCount;
            sum += result.StirrupCount;
            return sum;
        }
    }
}
