/*
 * Converts the rebars listed in ManagedRebars into the column's secondary reinforcement set, and
 * holds the hook, bend, catalog and text helpers used around that conversion. ExportRebars reads
 * each rebar's contour, bar type and start and end hook types. A rebar whose plane normal lies
 * along the host element's Z axis becomes a StirrupShape, and any other rebar becomes a RebarBar.
 * Each shape gets one ZoneLayout, so the stirrup and bar lists stay index-aligned with their zone
 * lists. The other helpers look up hook and bend lengths by angle, find catalog entries by name or
 * diameter, and fill a localized bar description from the design settings.
 */
using System;
using System.Collections.Generic;
using REX.Common;
using REX.Common.Geometry;
using REX.ContentGenerator.Geometry;
using App.Dialogs;
using App.ItemKinds;
using App.Zoning;
using ColumnReinforcement.Calculation;
using GeometryModel;
using GroupedUnitModel;
using PlainUnitModel;
using Primitives;
using RebarBars;
using RebarGeometry;
using RebarModel;
using ReinforcedColumn;
using SteelData;
using Stirrups;
using RebarData;
namespace RebarExport
{
    internal partial class ColumnRebarExtension : REXExtensionObject, IDialogHandler
    {
        /// <summary>
        /// Converts the managed rebars into stirrup and bar data of the column
        /// </summary>
        private bool ExportRebars(
              ref BarLayout layout
            , ref Rcad.Common.RCAD_DB_Bar[] barno_arr
            )
        {
            // Every stirrup, bar and zone built below is appended to this secondary reinforcement
            // set. Nothing is removed from it first, so what it already holds stays in place.
            ColumnReinforcementExtension data = (ColumnReinforcementExtension)this.ThisExtension;
            ColumnReinforcementData.ReinforcementSet reinData = data.GetExtensionData().SecondaryReinf;

            // With nothing to export, the secondary set is switched off and false tells the caller
            // that no reinforcement was produced.
            if (ManagedRebars.Count == 0)
            {
                reinData.SetEnabled(false);
                return false;
            }

            // Get the host element and its local system
            REX.Common.Revit.Geometry.REXElement element = ColumnModel.GetFirstEntryElement();

            // Get box+clear info
            double[] boxClear = this.GetBoundingBox();

            // Get converter
            REX.ContentGenerator.Converters.RVTFamilyConverter converter = BarCatalog.GetFamilyConverter();
            // When the bar catalog supplies no converter, a new one is built from the command
            // data, so the loop below always has a converter to call.
            if (converter == null)
            {
                converter = new REX.ContentGenerator.Converters.RVTFamilyConverter(commandData, true);
            }

            // Loop over all rebars to create Rebar Info.
            for (int i = 0; i < ManagedRebars.Count; i++)
            {
                // Each pass yields exactly one shape and one zone layout, so the lists in the set
                // grow in step with this index.
                Autodesk.Revit.DB.Structure.Rebar rebar = ManagedRebars[i];
                // Get contour infos
                REXxyz normalVec, Axis;
                double gap;
                int groupSize;
                // The converter returns the rebar's contour together with its plane normal, its
                // spacing (gap), its group count and an axis; the normal or the axis can come back
                // null.
                Contour_3D contour = converter.GetRebarContour(rebar
                    , out normalVec, out gap, out groupSize, out Axis);
                // Get rebar type
                Autodesk.Revit.DB.Structure.RebarBarType barType =
                    REX.Common.Revit.Geometry.REXGeomUtility.GetRebarBarType(rebar, ActiveDocument);

                // Get hook type, ID
                Autodesk.Revit.DB.Parameter paramStart =
                    rebar.get_Parameter(Autodesk.Revit.DB.BuiltInParameter.REBAR_ELEM_HOOK_START_TYPE);
                Autodesk.Revit.DB.Parameter paramEnd =
                    rebar.get_Parameter(Autodesk.Revit.DB.BuiltInParameter.REBAR_ELEM_HOOK_END_TYPE);

                Autodesk.Revit.DB.Structure.RebarHookType hookStart = null;
                // A hook id that is not positive means no hook is assigned, so the hook stays null
                // and the catalog lookups below receive null.
                if (paramStart.AsElementId().IntegerValue > 0)
                {
                    Autodesk.Revit.DB.ElementId idStart = paramStart.AsElementId();
                    hookStart = ActiveDocument.get_Element(idStart) as Autodesk.Revit.DB.Structure.RebarHookType;
                }
                Autodesk.Revit.DB.Structure.RebarHookType hookEnd = null;
                if (paramEnd.AsElementId().IntegerValue > 0)
                {
                    Autodesk.Revit.DB.ElementId idEnd = paramEnd.AsElementId();
                    hookEnd = ActiveDocument.get_Element(idEnd) as Autodesk.Revit.DB.Structure.RebarHookType;
                }

                // Get rebar normal vector
                double[] normalLocal = normalVec == null ? null : new double[] { Math.Abs(normalVec.x)
                    , Math.Abs(normalVec.y), Math.Abs(normalVec.z)};
                // Absolute components are compared so that a normal pointing along either +Z or -Z
                // of the element still matches; without a host element zLocal stays null and the
                // rebar is treated as a bar.
                double[] zLocal = element == null ? null : new double[] {Math.Abs(element.rvtTransform.BasisZ[0])
                    , Math.Abs(element.rvtTransform.BasisZ[1]), Math.Abs(element.rvtTransform.BasisZ[2])};
                // The two unit vectors must differ by less than 0.01 in length. For example, a
                // normal of (0,0,-1) against a basis Z of (0,0,1) gives |(0,0,1)-(0,0,1)| = 0, so
                // the rebar becomes a stirrup, while a normal of (1,0,0) gives a distance of about
                // 1.41 and the rebar becomes a bar.
                if (normalLocal != null && zLocal != null && REX.Common.Geometry.REXGeomUtilityBase.GetLength(
                    REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(
                    REX.Common.Geometry.REXGeomUtilityBase.UnitVector(normalLocal)
                    , REX.Common.Geometry.REXGeomUtilityBase.UnitVector(zLocal))) < 1e-2)
                {
                    // Stirrup info
                    GeometryState stirrupInfo = new GeometryState();
                    // OriginX is written twice, and the value kept is the bend diameter, which
                    // OriginZ copies and both hook lengths below are scaled by.
                    stirrupInfo.OriginX = BarCatalog.GetBarDiameter(barType);
                    stirrupInfo.IsValid = false;
                    stirrupInfo.Scale = 0.0;
                    stirrupInfo.OriginX =
                        BarCatalog.GetBendDiameter(barType);
                    stirrupInfo.OriginZ =
                        stirrupInfo.OriginX;
                    // Hook angles come from the catalog in radians and are stored as whole
                    // degrees; for example, π/2 becomes 90. The start hook fills the End fields
                    // and the end hook fills the Start fields, matching the reversed point order
                    // written below.
                    stirrupInfo.EndIndex = (int)Math.Round(
                        BarCatalog.GetHookAngle(hookStart) * 180 / Math.PI);
                    stirrupInfo.MaxParameter =
                        BarCatalog.GetHookMultiplier(hookStart) * stirrupInfo.OriginX;
                    stirrupInfo.StartIndex = (int)Math.Round(
                        BarCatalog.GetHookAngle(hookEnd) * 180 / Math.PI);
                    stirrupInfo.MinParameter =
                        BarCatalog.GetHookMultiplier(hookEnd) * stirrupInfo.OriginX;

                    // A null normal leaves StartPoint unset; the axis is preferred for
                    // ControlPolygon, and the normal is used only when the converter returned no
                    // axis.
                    if (normalVec != null)
                        stirrupInfo.StartPoint = normalVec.getDblArray();
                    if (Axis != null)
                        stirrupInfo.ControlPolygon = REX.Common.Geometry.REXGeomUtilityBase
                            .UnitVector(Axis.getDblArray());
                    else if (normalVec != null)
                        stirrupInfo.ControlPolygon = REX.Common.Geometry.REXGeomUtilityBase
                            .UnitVector(normalVec.getDblArray());
                    stirrupInfo.Label = BarCatalog.GetBarMaterialName(barType);

                    // Bar no
                    stirrupInfo.Kind = FindOrAddBarEntry(ref layout, ref barno_arr
                        , stirrupInfo.Label
                        , Autodesk.Revit.DB.Structure.RebarStyle.StirrupTie
                        , barType
                        , hookStart
                        , hookEnd);

                    // Input
                    List<REXxyz> contourPts = contour.GetPointList(true);
                    // Order and Degree both equal the number of contour points, and both curves
                    // hold three doubles per point; for example, 5 points give arrays of length
                    // 15.
                    stirrupInfo.Order = contourPts.Count;
                    stirrupInfo.Degree = stirrupInfo.Order;
                    stirrupInfo.PrimaryCurve = new double[stirrupInfo.Order * 3];
                    stirrupInfo.SecondaryCurve = new double[stirrupInfo.Order * 3];
                    for (int iPt = 0; iPt < contourPts.Count; iPt++)
                    {
                        // Points are taken from last to first, and when a host element exists each
                        // point is moved into the element's local system, so the coordinates are
                        // relative to the column rather than to the model.
                        REXxyz pt = contourPts[contourPts.Count - iPt - 1];
                        if (element != null)
                        {
                            Autodesk.Revit.DB.XYZ ptOrigin = new Autodesk.Revit.DB.XYZ(pt.x, pt.y, pt.z);
                            ptOrigin = REX.Common.Revit.Geometry.REXGeomUtility
                                .TransformSinglePt2Local(ptOrigin, element.rvtTransform);
                            pt = new REXxyz(ptOrigin.X, ptOrigin.Y, ptOrigin.Z);
                        }
                        stirrupInfo.PrimaryCurve[iPt * 3] = pt.x;
                        stirrupInfo.PrimaryCurve[iPt * 3 + 1] = pt.y;
                        stirrupInfo.PrimaryCurve[iPt * 3 + 2] = pt.z;
                    }
                    // The secondary curve starts as an exact copy of the primary curve.
                    stirrupInfo.PrimaryCurve.CopyTo(stirrupInfo.SecondaryCurve, 0);

                    // After UpdateGeometry, the shape is added to the set and stirrupInfo is
                    // re-read from the shape, so the zone origin below uses the updated
                    // ControlPolygon and PrimaryCurve rather than the values filled in above.
                    StirrupShape stirrup = new StirrupShape(stirrupInfo);
                    stirrup.UpdateGeometry();
                    // Add the created stirrup to the reinforcement set
                    reinData.Stirrups().Add(stirrup);
                    // Update the created stirrup
                    stirrupInfo = stirrup.GetGeometryState();

                    // Group info
                    if (groupSize > 1)
                    {
                        // Only a group of more than one rebar gets a real zone point; a single
                        // rebar still adds an empty ZoneLayout to keep the zone list aligned with
                        // the stirrups.
                        ProfilePoint zonePoint = new ProfilePoint();
                        // Origin
                        double dOrg = 0.0;
                        // The origin is the distance from the bounding box to the first curve
                        // point, measured along the first axis on which ControlPolygon is exactly
                        // 1 or -1. A positive direction measures from boxClear[k], and a negative
                        // one measures back from boxClear[k+3].
                        if (Math.Abs(stirrupInfo.ControlPolygon[0]) == 1)
                        {
                            if (stirrupInfo.ControlPolygon[0] == 1)
                                dOrg = stirrupInfo.PrimaryCurve[0] - boxClear[0];
                            else
                                dOrg = boxClear[3] - stirrupInfo.PrimaryCurve[0];
                        }
                        else if (Math.Abs(stirrupInfo.ControlPolygon[1]) == 1)
                        {
                            if (stirrupInfo.ControlPolygon[1] == 1)
                                dOrg = stirrupInfo.PrimaryCurve[1] - boxClear[1];
                            else
                                dOrg = boxClear[4] - stirrupInfo.PrimaryCurve[1];
                        }
                        else
                        {
                            // Any direction that is not exactly along X or Y ends up here. For
                            // example, ControlPolygon (0,0,-1) gives dOrg = boxClear[5] -
                            // PrimaryCurve[2].
                            if (stirrupInfo.ControlPolygon[2] == 1)
                                dOrg = stirrupInfo.PrimaryCurve[2] - boxClear[2];
                            else
                                dOrg = boxClear[5] - stirrupInfo.PrimaryCurve[2];
                        }
                        // The zone spans gap times groupSize; for example, a gap of 0.15 with 4
                        // rebars gives a zone of length 0.6 holding 4 items at 0.15 spacing.
                        zonePoint.Set(dOrg, gap * groupSize, gap, groupSize);

                        ProfilePoint[] zonePoints = new ProfilePoint[1];
                        zonePoints[0] = zonePoint;
                        ZoneLayout zoneLayout = new ZoneLayout(zonePoints);
                        reinData.Zones().Add(zoneLayout);
                    }
                    else
                    {
                        // An empty layout keeps Zones()[i] paired with Stirrups()[i].
                        reinData.Zones().Add(new ZoneLayout());
                    }
                }
                else
                {
                    // Bar info
                    PointPattern barInfo = new PointPattern();
                    // Radius receives the bar diameter, and both hook lengths below are multiples
                    // of it, whereas the stirrup branch scales them by the bend diameter.
                    barInfo.Radius = BarCatalog.GetBarDiameter(barType);
                    barInfo.Width =
                        BarCatalog.GetBendDiameter(barType);
                    barInfo.WebThickness =
                        barInfo.Width;
                    barInfo.Height = 0.0;
                    // As in the stirrup branch, degrees are rounded from radians and the start
                    // hook feeds the End fields to match the reversed point order.
                    barInfo.EndIndex = (int)Math.Round(
                        BarCatalog.GetHookAngle(hookStart) * 180 / Math.PI);
                    barInfo.EndAngle =
                        BarCatalog.GetHookMultiplier(hookStart) * barInfo.Radius;
                    barInfo.StartIndex = (int)Math.Round(
                        BarCatalog.GetHookAngle(hookEnd) * 180 / Math.PI);
                    barInfo.StartAngle =
                        BarCatalog.GetHookMultiplier(hookEnd) * barInfo.Radius;

                    if (normalVec != null)
                        barInfo.AxisVector = normalVec.getDblArray();
                    if (Axis != null)
                        barInfo.NormalVector = REX.Common.Geometry.REXGeomUtilityBase
                            .UnitVector(Axis.getDblArray());
                    else if (normalVec != null)
                        barInfo.NormalVector = REX.Common.Geometry.REXGeomUtilityBase
                            .UnitVector(normalVec.getDblArray());
                    barInfo.Label = BarCatalog.GetBarMaterialName(barType);

                    // Bar no
                    barInfo.Variant = FindOrAddBarEntry(
                          ref layout
                        , ref barno_arr
                        , barInfo.Label
                        , Autodesk.Revit.DB.Structure.RebarStyle.Standard
                        , barType
                        , hookStart
                        , hookEnd
                        );

                    // Input
                    List<REXxyz> contourPts = contour.GetPointList(true);
                    // StyleIndex and TypeIndex both hold the point count, and Points and Outline
                    // get three doubles per point.
                    barInfo.StyleIndex = contourPts.Count;
                    barInfo.TypeIndex = barInfo.StyleIndex;
                    barInfo.Points = new double[barInfo.StyleIndex * 3];
                    barInfo.Outline = new double[barInfo.StyleIndex * 3];
                    for (int iPt = 0; iPt < contourPts.Count; iPt++)
                    {
                        // The same reversal and local-system transform as for stirrups is applied,
                        // so bar and stirrup coordinates share one frame.
                        REXxyz pt = contourPts[contourPts.Count - iPt - 1];
                        if (element != null)
                        {
                            Autodesk.Revit.DB.XYZ ptOrigin = new Autodesk.Revit.DB.XYZ(pt.x, pt.y, pt.z);
                            ptOrigin = REX.Common.Revit.Geometry.REXGeomUtility
                                .TransformSinglePt2Local(ptOrigin, element.rvtTransform);
                            pt = new REXxyz(ptOrigin.X, ptOrigin.Y, ptOrigin.Z);
                        }
                        barInfo.Points[iPt * 3] = pt.x;
                        barInfo.Points[iPt * 3 + 1] = pt.y;
                        barInfo.Points[iPt * 3 + 2] = pt.z;
                    }
                    // Outline starts as a copy of Points.
                    barInfo.Points.CopyTo(barInfo.Outline, 0);

                    // Unlike the stirrup, the bar is added without a geometry update, so the group
                    // origin below reads barInfo exactly as it was filled in here.
                    RebarBar bar
                        = new RebarBar(barInfo);
                    // Add the created bar to the reinforcement set
                    reinData.Bars().Add(bar);

                    // Group information
                    if (groupSize > 1)
                    {
                        double dOrg = 0.0;
                        // The origin is measured from the bounding box along the exact unit axis
                        // of NormalVector, following the same index and sign rules as for
                        // stirrups.
                        if (Math.Abs(barInfo.NormalVector[0]) == 1)
                        {
                            if (barInfo.NormalVector[0] == 1)
                                dOrg = barInfo.Points[0] - boxClear[0];
                            else
                                dOrg = boxClear[3] - barInfo.Points[0];
                        }
                        else if (Math.Abs(barInfo.NormalVector[1]) == 1)
                        {
                            if (barInfo.NormalVector[1] == 1)
                                dOrg = barInfo.Points[1] - boxClear[1];
                            else
                                dOrg = boxClear[4] - barInfo.Points[1];
                        }
                        else
                        {
                            if (barInfo.NormalVector[2] == 1)
                                dOrg = barInfo.Points[2] - boxClear[2];
                            else
                                dOrg = boxClear[5] - barInfo.Points[2];
                        }
                        ProfilePoint barPoint = new ProfilePoint();
                        // The zone length is again gap times groupSize, with groupSize items
                        // spaced by gap.
                        barPoint.Set(dOrg, gap * groupSize, gap, groupSize);

                        ProfilePoint[] barPoints = new ProfilePoint[1];
                        barPoints[0] = barPoint;
                        ZoneLayout barZones = new ZoneLayout(barPoints);
                        reinData.BarZones().Add(barZones);
                    }
                    else
                    {
                        // An empty layout keeps BarZones()[i] paired with Bars()[i].
                        reinData.BarZones().Add(new ZoneLayout());
                    }
                }
            }
            // Update
            reinData.SetEnabled(true);
            // True is returned only after at least one rebar was converted and the set was
            // enabled.
            return true;
        }

        /// <summary>
        /// Groups stirrups that have the same shape
        /// </summary>
        /// <returns></returns>
        private bool GroupOverlappingRebars()
        {
            // Each stirrup is compared with every later stirrup by EqualsShape. Every stirrup
            // found equal to an earlier one is marked so it does not start a group of its own, and
            // the groups are collected in a local list. The method returns true in every case.
            ColumnReinforcementData.ReinforcementSet reinData = ((ColumnReinforcementExtension)this.ThisExtension).GetExtensionData().SecondaryReinf;
            reinData.Zones();
            if (reinData.Stirrups().Count > 0)
            {
                // Each flag marks a stirrup already placed in an earlier group.
                bool[] bBarInd = new bool[reinData.Stirrups().Count];
                List<List<StirrupShape>> lBarsGrop = new List<List<StirrupShape>>();

                // The outer index stops one short of the last stirrup, so the last stirrup can
                // only join a group and never starts one.
                for (int i = 0; i < reinData.Stirrups().Count - 1; i++)
                {
                    List<StirrupShape> gBars = new List<StirrupShape>();
                    // A stirrup that is already marked leaves gBars empty, yet that empty list is
                    // still added below, so the outer list has one entry per outer index.
                    if (!bBarInd[i])
                    {
                        StirrupShape bar = reinData.Stirrups()[i];
                        gBars.Add(bar);
                        for (int j = i + 1; j < reinData.Stirrups().Count; j++)
                        {
                            StirrupShape jBar = reinData.Stirrups()[j];
                            if (jBar.EqualsShape(bar))
                            {
                                bBarInd[j] = true;
                                gBars.Add(jBar);
                            }
                        }
                    }
                    lBarsGrop.Add(gBars);
                }
            }
            return true;
        }

        /// <summary>
        /// Get hook length for a 180 degree hook
        /// </summary>
        /// <param name="barType"></param>
        /// <param name="hook"></param>
        /// <param name="barDia"></param>
        /// <returns></returns>
        private double GetHalfTurnHookLength(Autodesk.Revit.DB.Structure.RebarBarType barType
            , Autodesk.Revit.DB.Structure.RebarHookType hook
            , double barDia //Lengthof the bars are calculated as multiples of its diameter
            )
        {
            // Uses the given hook when its angle is within Tolerance of π. Otherwise it uses the
            // first standard hook type at that angle. The length is the catalog length factor
            // times barDia, and 0 means no 180-degree hook was found.
            double EpsAng = Math.PI, dAng;

            //if the angle between 2 bar is 180 degree
            if (hook != null)
            {
                dAng = BarCatalog.GetHookAngle(hook);
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.GetHookLengthFactor(barType, hook) * barDia; //Multiple of Diameter
                }
            }

            //if the angle is diferent
            foreach (Autodesk.Revit.DB.Structure.RebarHookType item
                in BarCatalog.StandardHookTypes)
            {
                // The catalog order decides which hook is chosen when several standard hooks share
                // the angle.
                dAng = BarCatalog.GetHookAngle(item);
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.GetHookLengthFactor(barType, item) * barDia;
                }
            }
            return 0.0;
        }
        /// <summary>
        /// Accepts a hook at 45 degrees or at 45 + 90 = 135 degrees, checking the given hook first
        /// and then the standard hook types. The result is the catalog length factor times barDia,
        /// or 0 when no hook matches.
        /// </summary>
        private double GetDiagonalHookLength(Autodesk.Revit.DB.Structure.RebarBarType barType
            , Autodesk.Revit.DB.Structure.RebarHookType hook
            , double barDia
            )
        {
            double EpsAng, dAng;

            //if the angle between 2 bar is 45 degree
            if (hook != null)
            {
                EpsAng = 45 * Math.PI / 180;
                dAng = BarCatalog.GetHookAngle(hook);
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.GetHookLengthFactor(barType, hook) * barDia;
                }
                // The second test angle is 3π/4, that is, 135 degrees.
                EpsAng += Math.PI / 2;
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.GetHookLengthFactor(barType, hook) * barDia;
                }
            }

            //if angle is differnet
            foreach (Autodesk.Revit.DB.Structure.RebarHookType item
                in BarCatalog.StandardHookTypes)
            {
                EpsAng = 45 * Math.PI / 180;
                dAng = BarCatalog.GetHookAngle(item);
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.GetHookLengthFactor(barType, item) * barDia;
                }
                EpsAng += Math.PI / 2;
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.GetHookLengthFactor(barType, item) * barDia;
                }
            }
            return 0.0;
        }
        /// <summary>
        /// Accepts a hook at 90 degrees or at 90 + 180 = 270 degrees, checking the given hook first
        /// and then the standard hook types. The result is the length factor times barDia, or 0
        /// when nothing matches.
        /// </summary>
        private double GetRightAngleHookLength(Autodesk.Revit.DB.Structure.RebarBarType barType
            , Autodesk.Revit.DB.Structure.RebarHookType hook
            , double barDia
            )
        {
            double EpsAng, dAng;

            //if angle bwtween 2 bars is 90
            if (hook != null)
            {
                EpsAng = 90 * Math.PI / 180;
                dAng = BarCatalog.GetHookAngle(hook);
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.GetHookLengthFactor(barType, hook) * barDia;
                }
                // The second test angle is 3π/2, that is, 270 degrees.
                EpsAng += Math.PI;
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.GetHookLengthFactor(barType, hook) * barDia;
                }
            }

            //if the angle is differnet
            foreach (Autodesk.Revit.DB.Structure.RebarHookType item
                in BarCatalog.StandardHookTypes)
            {
                EpsAng = 90 * Math.PI / 180;
                dAng = BarCatalog.GetHookAngle(item);
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.GetHookLengthFactor(barType, item) * barDia;
                }
                EpsAng += Math.PI;
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.GetHookLengthFactor(barType, item) * barDia;
                }
            }
            return 0.0;
        }

        /// <summary>
        /// Follows the same order as the hook-length lookup, but works on catalog bar sets and
        /// RebarHook angles and uses CalculateBendLength. The given hook is tried first, then the
        /// first entry of HookAngles within Tolerance of π, and the fallback is 0.
        /// </summary>
        private double GetHalfTurnBendLength(BarSet barType
            , RebarHook hook
            , double barDia
            )
        {
            double EpsAng = Math.PI, dAng;
            if (null != hook)
            {
                dAng = hook.GetAngle();
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.CalculateBendLength(barType, hook) * barDia;
                }
            }

            // HookAngles is searched only when the given hook is null or not a half turn.
            foreach (RebarHook item
                in BarCatalog.HookAngles)
            {
                dAng = item.GetAngle();
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.CalculateBendLength(barType, item) * barDia;
                }
            }
            return 0.0;
        }
        /// <summary>
        /// Returns the bend length for a 45- or 135-degree hook, trying the given hook before
        /// HookAngles; the result is scaled by barDia and is 0 when neither angle is found.
        /// </summary>
        private double GetDiagonalBendLength(BarSet barType
            , RebarHook hook
            , double barDia
            )
        {
            double EpsAng, dAng;
            if (null != hook)
            {
                EpsAng = 45 * Math.PI / 180;
                dAng = hook.GetAngle();
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.CalculateBendLength(barType, hook) * barDia;
                }
                EpsAng += Math.PI / 2;
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.CalculateBendLength(barType, hook) * barDia;
                }
            }

            foreach (RebarHook item
                in BarCatalog.HookAngles)
            {
                EpsAng = 45 * Math.PI / 180;
                dAng = item.GetAngle();
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.CalculateBendLength(barType, item) * barDia;
                }
                EpsAng += Math.PI / 2;
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.CalculateBendLength(barType, item) * barDia;
                }
            }
            return 0.0;
        }
        /// <summary>
        /// Returns the bend length for a 90- or 270-degree hook, trying the given hook first and
        /// then the first matching entry of HookAngles; the result is scaled by barDia and is 0
        /// when none matches.
        /// </summary>
        private double GetRightAngleBendLength(BarSet barType
            , RebarHook hook
            , double barDia
            )
        {
            double EpsAng, dAng;
            if (null != hook)
            {
                EpsAng = 90 * Math.PI / 180;
                dAng = hook.GetAngle();
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.CalculateBendLength(barType, hook) * barDia;
                }
                EpsAng += Math.PI;
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.CalculateBendLength(barType, hook) * barDia;
                }
            }

            foreach (RebarHook item in BarCatalog.HookAngles)
            {
                EpsAng = 90 * Math.PI / 180;
                dAng = item.GetAngle();
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.CalculateBendLength(barType, item) * barDia;
                }
                EpsAng += Math.PI;
                if (Math.Abs(dAng - EpsAng) < Tolerance)
                {
                    return BarCatalog.CalculateBendLength(barType, item) * barDia;
                }
            }
            return 0.0;
        }

        /// <summary>
        /// Get an item by its name from a list
        /// </summary>
        /// <param name="bArr"></param>
        /// <param name="shapeName"></param>
        /// <returns></returns>
        private SteelMaterial FindItemByName(List<SteelMaterial> bArr, string shapeName)
        {
            // The search is linear and returns the first material whose name matches exactly,
            // case-sensitive; duplicates after it are never reached, and the result is null when
            // nothing matches.
            for (int i = 0; i < bArr.Count; i++)
            {
                if (bArr[i].GetName() == shapeName)
                {
                    return bArr[i];
                }
            }
            return null;
        }

        /// <summary>
        /// Returns the diameter for each of the three listed codes and 0 for any other code,
        /// including null.
        /// </summary>
        private double GetUcParameterValue(double diameter, string barCode)
        {
            switch (barCode)
            {
                case "UC_SectionDiam":
                    return diameter;
                case "UC_Coeff":
                    return diameter;
                case "UC_ForceDistLen":
                    return diameter;
                default:
                    break;
            }

            return 0;
        }

        private void ComputeEndDirections(double[] vecs, double[] apt_0, double[] apt_1
            , ref ItemKind hookDir_0, ref ItemKind hookDir_1)
        {
            // vecs is a flat x,y,z array. The first two points give the bar direction, and a third
            // point, when present, gives the normal.
            int ptInd_1 = 0, ptInd_2 = 1, ptInd_3 = 2;
            // With fewer than three points, the third index falls back to 0 and the normal comes
            // from the library call below instead of from the points.
            if (ptInd_3 >= vecs.Length / 3)
                ptInd_3 = 0;
            double[] pt_0 = new double[] { vecs[ptInd_1 * 3], vecs[ptInd_1 * 3 + 1],
                vecs[ptInd_1 * 3 + 2] };
            double[] pt_1 = new double[] { vecs[ptInd_2 * 3], vecs[ptInd_2 * 3 + 1],
                vecs[ptInd_2 * 3 + 2] };
            double[] direction
                = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(
                REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(pt_1, pt_0));
            // The normal is the direction passed through the library transform with a quarter-turn
            // angle. It is replaced next whenever a third point exists.
            double[] normalVec = REX.Common.Geometry.REXGeomUtilityBase
                .TransofrmSinglePtFlat2Global(direction, Math.PI / 2);
            // With three or more points, the normal runs from the second point to the third.
            if (ptInd_3 != ptInd_1)
            {
                pt_0 = new double[] { vecs[ptInd_3 * 3], vecs[ptInd_3 * 3 + 1],
                    vecs[ptInd_3 * 3 + 2] };
                normalVec = REX.Common.Geometry.REXGeomUtilityBase
                    .UnitVector(REX.Common.Geometry.REXGeomUtilityBase.SubXYZ(pt_0, pt_1));
            }

            // Each flag stays 1 when its end offset is null, so a missing offset chooses a side
            // from the sign of summVec alone.
            int bInvertDir_1 = 1, bInvertDir_2 = 1;
            // The sign of the z component of this product decides which mapping to Left or Right
            // is used at the end.
            double[] summVec = REX.Common.Geometry.REXGeomUtilityBase
                .MultiplyVector(direction, normalVec);
            if (apt_0 != null)
            {
                ptInd_1 = 0; ptInd_2 = 1;
                pt_0 = new double[] { vecs[ptInd_1 * 3], vecs[ptInd_1 * 3 + 1],
                    vecs[ptInd_1 * 3 + 2] };
                pt_1 = new double[] { vecs[ptInd_2 * 3], vecs[ptInd_2 * 3 + 1],
                    vecs[ptInd_2 * 3 + 2] };
                double[] pt_2 = REX.Common.Geometry.REXGeomUtilityBase
                    .AddXYZ(pt_0, apt_0);
                // The side of the first segment on which point 0 plus apt_0 falls is taken from
                // the XY line test.
                bInvertDir_1
                    = REX.Common.Geometry.REXGeomUtilityBase.InSideLineXY(pt_0, pt_1, pt_2);
                // The negation here and the swapped mapping below cancel out. With a z component
                // below zero and a side result of 1, the flag becomes -1, which still yields Left,
                // as it does when z is not negative.
                if (summVec[2] < 0)
                {
                    bInvertDir_1 = -bInvertDir_1;
                }
            }
            if (apt_1 != null)
            {
                // The end hook is tested against the last segment, formed by the last two points;
                // this needs at least two points in vecs.
                ptInd_1 = (vecs.Length / 3) - 2; ptInd_2 = (vecs.Length / 3) - 1;
                pt_0 = new double[] { vecs[ptInd_1 * 3], vecs[ptInd_1 * 3 + 1],
                    vecs[ptInd_1 * 3 + 2] };
                pt_1 = new double[] { vecs[ptInd_2 * 3], vecs[ptInd_2 * 3 + 1],
                    vecs[ptInd_2 * 3 + 2] };
                double[] ept = REX.Common.Geometry.REXGeomUtilityBase
                    .AddXYZ(pt_1, apt_1);
                bInvertDir_2 = REX.Common.Geometry.REXGeomUtilityBase.InSideLineXY(
                    pt_0, pt_1, ept);
                if (summVec[2] < 0)
                {
                    bInvertDir_2 = -bInvertDir_2;
                }
            }
            // When both offsets are null, a negative z gives Right for the first end and Left for
            // the second; otherwise the two ends get Left and Right.
            if (summVec[2] < 0)
            {
                hookDir_0 = bInvertDir_1 == 1 ? ItemKind.Right : ItemKind.Left;
                hookDir_1 = bInvertDir_2 == 1 ? ItemKind.Left : ItemKind.Right;
            }
            else
            {
                hookDir_0 = bInvertDir_1 == 1 ? ItemKind.Left : ItemKind.Right;
                hookDir_1 = bInvertDir_2 == 1 ? ItemKind.Right : ItemKind.Left;
            }
        }

        /// <summary>
        /// get the localized bar description
        /// </summary>
        /// <param name="diam"></param>
        /// <param name="barName"></param>
        /// <returns></returns>
        private string GetLocalizedDescription(double diam, string barName)
        {
            // Stays empty and is returned as "" when the settings fail to load, when no family is
            // named "rebar", or when neither language yields text.
            string barNo = "";  // get from designsettings

            ColumnReinforcementExtension data = ((ColumnReinforcementExtension)this.ThisExtension);
            REX.Common.Robot.Design.DesignSettings ds = new
                REX.Common.Robot.Design.DesignSettings(data);
            // Only the first family named "rebar" is used, because both paths inside it end with
            // break.
            if (ds.LoadSettings())
            {
                List<REX.Common.Robot.Design.DesignFamilly> designFamilies = ds.Families.Families;
                for (int i = 0; i < designFamilies.Count; i++)
                {
                    if (designFamilies[i].Name == "rebar")
                    {
                        List<REX.Common.Robot.Design.DesignLanguage> languages = designFamilies[i].Languages;
                        // The current UI culture name is tried first; an empty result falls back
                        // to the language entry named "default".
                        barNo = BuildLocalizedText(diam, barName, languages, data.ThisApplication.Context2.Control.CultureInfoName);
                        if (barNo != "")
                        {
                            break;
                        }
                        else
                        {
                            barNo = BuildLocalizedText(diam, barName, languages, "default");
                        }
                        break;
                    }
                }
            }
            // Trailing white space left over from the template is removed.
            return barNo.TrimEnd();
        }

        /// <summary>
        /// get the bar description for a language
        /// </summary>
        /// <param name="diam"></param>
        /// <param name="barName"></param>
        /// <param name="languages"></param>
        /// <param name="sLanguage"></param>
        /// <returns></returns>
        private string BuildLocalizedText(double diam, string barName
            , List<REX.Common.Robot.Design.DesignLanguage> languages
            , string sLanguage)
        {
            // Only the first language entry whose name matches is used, and "" is returned when
            // none matches.
            string sLine1 = "";
            for (int i = 0; i < languages.Count; i++)
            {
                if (languages[i].Name == sLanguage)
                {
                    REX.Common.Robot.Design.DesignDescription description = languages[i].Description;
                    // IsLoadPending selects the imperial template and a "#" prefix before the
                    // number; otherwise the metric template is used with no prefix.
                    if (IsLoadPending)
                    {
                        // Traced example: a diam of 0.0254 gives 0.0254 * 100 / 0.3048 ≈ 8.33,
                        // which rounds to 8, so "%d" renders as "#8".
                        diam = diam * 100 / 0.3048;
                        sLine1 = description.Imperial;
                        diam = (int)Math.Round(diam);
                        sLine1 = FormatTemplate(sLine1, diam, barName, "#");
                    }
                    else
                    {
                        // Traced example: a diam of 0.012 gives 12, so "%d" renders as "12".
                        diam = diam * 1000;
                        sLine1 = description.Metric;
                        diam = (int)Math.Round(diam);
                        sLine1 = FormatTemplate(sLine1, diam, barName, "");
                    }
                    break;
                }
            }
            return sLine1;
        }

        /// <summary>
        /// Copies the template one character at a time. "%d" becomes the prefix followed by the
        /// number, "%s" becomes the bar name, and "%" followed by any other character keeps only
        /// that character.
        /// </summary>
        private string FormatTemplate(string str , double diam , string barName , string renderForDia)
        {
            string swapedString = "";
            for (int i = 0; i < str.Length; i++)
            {
                string ch = str.Substring(i, 1);
                // A percent sign is never copied itself; the character after it is consumed as the
                // code.
                if (ch == "%")
                {
                    i++;
                    ch = str.Substring(i, 1);
                    // Because diam has been rounded to a whole value, ToString prints no decimals;
                    // for example, 12.0 prints as "12".
                    if (ch == "d")
                    {
                       ch = REX.Common.Geometry.REXGeomUtilityBase.ConnectString(renderForDia, diam.ToString());  // replace diameter
                    }
                    if (ch == "s")
                    {
                        ch = barName;
                    }
                }
                // The result is built up by repeated string joins, one character or replacement
                // per step.
                swapedString = REX.Common.Geometry.REXGeomUtilityBase.ConnectString(swapedString, ch);
            }
            return swapedString;
        }
         
        /// <summary>
        /// Returns the value of the first bar size whose diameter is within Tolerance of diam and
        /// that holds a bend with material name barCode; the result is "" when nothing matches.
        /// </summary>
        private string FindShapeNameByLength(double diam, string barCode)
        {
            ICollection<BarSet> diamBars = BarCatalog.BarSizes;
            foreach (BarSet diamBar in diamBars)
            {
                // A matching diameter alone is not enough: the search moves on to the next size
                // when none of its bends carries the code.
                if (Math.Abs(diamBar.Diameter() - diam) < Tolerance)
                {
                    foreach (RebarBend bar in diamBar.Bars())
                    {
                        if (bar.GetMaterial().GetName() == barCode)
                        {
                            return diamBar.GetValue();
                        }
                    }
                }
            }
            return "";
        }
        /// <summary>
        /// Matches a bar size by its value and then a bend by its material name, returning the size
        /// and passing the bend out. Both are null when nothing matches.
        /// </summary>
        private BarSet FindShapeByName(string dArr, string barCode, out RebarBend lpIn)
        {
            lpIn = null;
            ICollection<BarSet> diamBars = BarCatalog.BarSizes;

            foreach (BarSet item in diamBars)
            {
                // The value comparison is exact and case-sensitive, and the first size holding a
                // matching bend wins.
                if (item.GetValue() == dArr)
                {
                    foreach (RebarBend bar in item.Bars())
                    {
                        if (bar.GetMaterial().GetName() == barCode)
                        {
                            lpIn = bar;
                            return item;
                        }
                    }
                }
            }
            return null;
        }

    }
}
