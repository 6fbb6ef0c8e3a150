/*
 * Turns the Revit transverse rebars held by the extension into beam anchorage data, and supplies
 * helpers for hook lengths, path offsets and bar end conditions. ExportRebars builds one local
 * frame from the host element, then for each bar reads its contour, hook types and bar type. Each
 * bar is filed either as a placement in the nodes list with a spacing entry in the elements list,
 * or as a curved shape in the loads list with a spacing entry in the supports list. The session
 * and bar-attribute arrays are passed by ref through every call to FindOrAddBar, so each exported
 * bar gets a record index. The hook-length helpers come in two sets, one on Revit bar and hook
 * types and one on cached BarItem and HookItem objects, and each tries the given hook first, then
 * the first stored hook with a matching angle.
 */
namespace BeamDetailing
{
    using System;
    using System.Collections.Generic;
    using System.Collections.ObjectModel;
    using Autodesk.Revit.DB;
    using Autodesk.Revit.DB.Structure;
    using Autodesk.Revit.UI;
    using Autodesk.Revit.UI.Selection;
    using RebarHooks;
    using NamedItems;
    using BarItems;
    using ExtensionCommands;
    using BarLists;
    using Rcad.Common;
    using REX.Common;
    using REX.Common.Geometry;
    using REX.Common.Revit.Geometry;
    using REX.ContentGenerator.Converters;
    using REX.ContentGenerator.Geometry;
    using HookModels;
    using ReinforcementSources;
    using CurvedShapes;
    using HostSets;
    using BarGroups;
    using PlacementModels;
    using DetailModels;
    using REX.Common.Revit;
    using ExportItems;
    using BeamDesign;
    using BeamReinforcement;

    internal partial class RebarBeamExtension : REXExtensionObject, IRebarExtension
    {
        #region Methods

        /// <summary>
        /// Передача реболоконтуров рассматриваемого элемента в данные армирования балки
        /// </summary>
        /// <param name="session">параметры стержней арматурного каркаса</param>
        /// <param name="barInRailAttributes">описания стержней арматурного каркаса</param>
        /// <returns>результат функции</returns>
        private bool ExportRebars(
        ref SteelParameters session, ref RCAD_DB_Bar[] barInRailAttributes)
        {
            // The extension is cast without a check, so ThisExtension must be a
            // BeamReinforcementExtension; the anchorage data fetched here collects all output of
            // the loop below.
            BeamReinforcementExtension extBeam = (BeamReinforcementExtension)ThisExtension;
            BeamDesignData.AnchorageData data = extBeam.GetBeamData().Anchorage;
            // With no transverse bars the anchorage data is switched off and false is returned
            // before any geometry is read, so the result tells whether anything was exported.
            if (transverseRebars.Count == 0)
            {
                data.SetEnabled(false);
                return false;
            }

            REXElement rexElement = BarCollection.GetHostElement();
            // The box of the span outline is used below with minimums at indices 0 to 2 and
            // maximums at 3 to 5; the upper z bound is then replaced by the span geometry length,
            // which the offset search uses when a bar is spread against the z direction.
            double[] xyzMinMax = REXGeomUtilityBase.GetBoundaryBox(extBeam.GetBeamData().SpanGeometry.OutlineContur);
            xyzMinMax[5] = extBeam.GetBeamData().SpanGeometry.GeomLength;
            var barTransform = new TransformDbl(rexElement.rvtTransform.GetTransformDbl());
            // insertTransform starts as a copy of the element transform and then has its axes
            // rotated: its X takes the element's Y basis, its Y takes Z and its Z takes X. Every
            // point and vector of a bar is brought into this frame, so a bar's extent along the
            // element's X basis ends up in local z.
            var insertTransform = new TransformDbl(barTransform);
            barTransform.BasisY.CopyTo(insertTransform.BasisX, 0);
            barTransform.BasisZ.CopyTo(insertTransform.BasisY, 0);
            barTransform.BasisX.CopyTo(insertTransform.BasisZ, 0);
            ParamSection paramSectionBeam = BarCollection.GetSection(REXSectionTypeCut.REXSectionCutRebarFace);
            // rebarTransform only shifts along z: with a rebar-face origin X of 1.0 and a first
            // support value of 0.4 the shift is 1.0 - 0.2 = 0.8. It is applied to each exported
            // bar after its points are in the local frame.
            var rebarTransform = new TransformDbl();
            rebarTransform.Origin =  
                new[] { 0.0, 
                    0.0, 
                    paramSectionBeam.transformFace.Origin.X - 0.5 * extBeam.GetBeamData().SpanGeometry.GeomSupp[0] };
            // A converter from the lookup is reused when present; otherwise a new
            // RVTFamilyConverter is created for this command.
            var converter = BarLookup.GetConverter();
            if (converter == null)
            {
                converter = new RVTFamilyConverter(CommandData, true);
            }

            for (int indRebar = 0; indRebar < transverseRebars.Count; indRebar++)
            {
                var revitBar = transverseRebars[indRebar];
                double geomLength;
                REXxyz rebarPathNormal;
                int cntBars;
                REXxyz rebarCoordinateLine;
                // The converter returns the bar's contour together with its path normal, a length,
                // a bar count and a coordinate line; the branches below check both vectors for
                // null before using them.
                ContourElem contour = converter.GetRebarContour(
                    revitBar, out rebarPathNormal, out geomLength, out cntBars, out rebarCoordinateLine);

                var rebarType = REXGeomUtility.GetRebarBarType(revitBar, ActiveDocument);
                var shpRevit = revitBar.RebarShape;
                var hookStart = revitBar.get_Parameter(BuiltInParameter.REBAR_ELEM_HOOK_START_TYPE);
                var hookEnd = revitBar.get_Parameter(BuiltInParameter.REBAR_ELEM_HOOK_END_TYPE);
                RebarHookType hookTypeRevitStart = null;
                ElementId elId;
                // An id whose integer value is not positive means no hook on that end, and the
                // hook type stays null; an element that is not a RebarHookType also leaves null
                // through the as cast.
                if (hookStart.AsElementId().IntegerValue > 0)
                {
                    elId = hookStart.AsElementId();
                    hookTypeRevitStart = ActiveDocument.get_Element(elId) as RebarHookType;
                }

                RebarHookType hookTypeRevitEnd = null;
                if (hookEnd.AsElementId().IntegerValue > 0)
                {
                    elId = hookEnd.AsElementId();
                    hookTypeRevitEnd = ActiveDocument.get_Element(elId) as RebarHookType;
                }

                // Both normals are compared by absolute components, so opposite signs count as the
                // same direction: a path normal of (0, 0, -1) and an insert Z axis of (0, 0, 1)
                // both become (0, 0, 1) and give a difference of 0.
                var rebarPathNormalAbs = new[]
                    {
                        Math.Abs(rebarPathNormal.x), Math.Abs(rebarPathNormal.y), Math.Abs(rebarPathNormal.z) 
                    };
                var insertNormalAbs = new[] 
                    { 
                        Math.Abs(insertTransform.BasisZ[0]), 
                        Math.Abs(insertTransform.BasisZ[1]), 
                        Math.Abs(insertTransform.BasisZ[2]) 
                    };
                // When the bar's plane normal matches the insert Z axis within 0.01, the bar is
                // exported as a RebarPlacement into the nodes and elements lists; any other
                // orientation takes the BarHookData path into the loads and supports lists.
                if (REXGeomUtilityBase.GetLength(
                    REXGeomUtilityBase.SubXYZ(
                        REXGeomUtilityBase.UnitVector(rebarPathNormalAbs),
                        REXGeomUtilityBase.UnitVector(insertNormalAbs))) < 0.01)
                {
                    var crnr = new RebarPlacement();

                    crnr.ShapeDiameter = BarLookup.GetBarDiameter(rebarType);
                    crnr.Closed = false;
                    crnr.Cover = 0;
                    crnr.ShapeBendDiameter = BarLookup.GetMinBendRadius(rebarType);
                    crnr.ShapeHookBendDiameter = crnr.ShapeBendDiameter;
                    // Hook angles come from the lookup in radians and are stored as whole degrees,
                    // so π/2 becomes 90. The Revit start hook fills the ShapeEnd fields and the
                    // end hook fills ShapeStart, which fits the reversed point order used below.
                    crnr.ShapeEndHookAngle = (int)Math.Round((BarLookup.GetHookAngle(hookTypeRevitStart) * 180) / Math.PI);
                    // The start hook length is the hook lookup result multiplied by the value
                    // stored in ShapeDiameter on the line above. The end hook on the lines that follow
                    // uses the same rule.
                    crnr.ShapeEndHookLength = BarLookup.GetHookLengthFactor(hookTypeRevitStart) * crnr.ShapeDiameter;
                    crnr.ShapeStartHookAngle = (int)Math.Round((BarLookup.GetHookAngle(hookTypeRevitEnd) * 180) / Math.PI);
                    crnr.ShapeStartHookLength = BarLookup.GetHookLengthFactor(hookTypeRevitEnd) * crnr.ShapeDiameter;
                    crnr.SteelGrade = BarLookup.GetBarKey(rebarType);
                    // The normal is turned into the insert frame, so it shares axes with the
                    // exported points.
                    if (rebarPathNormal != null)
                    {
                        crnr.Normal = rebarPathNormal.getDblArray();
                        crnr.Normal = REXGeomUtilityBase.TransformVector2Local(crnr.Normal, insertTransform);
                    }

                    // The distribution direction prefers the coordinate line and falls back to the
                    // path normal; if both are null it stays unset and is not transformed.
                    if (rebarCoordinateLine != null)
                    {
                        crnr.DistributionDirection = REXGeomUtilityBase.UnitVector(rebarCoordinateLine.getDblArray());
                    }
                    else if (rebarPathNormal != null)
                    {
                        crnr.DistributionDirection = REXGeomUtilityBase.UnitVector(rebarPathNormal.getDblArray());
                    }

                    if (crnr.DistributionDirection != null)
                    {
                        crnr.DistributionDirection = REXGeomUtilityBase.TransformVector2Local(crnr.DistributionDirection, insertTransform);
                    }

                    // FindOrAddBar receives the session and attribute arrays by ref, so they can
                    // be replaced while the bar's record index is taken; the index is stored on
                    // the placement.
                    crnr.BarRecordIndex = FindOrAddBar
                        (ref session, ref barInRailAttributes, crnr.SteelGrade, 
                        RebarStyle.StirrupTie, rebarType, hookTypeRevitStart, hookTypeRevitEnd);
                    // Points are copied last to first into a flat x, y, z array: with three
                    // contour points, entry 0 takes the third point and entry 2 takes the first.
                    // They are only moved into the insert frame when the host element is non-null.
                    var centralLine = contour.GetPointList(true);
                    crnr.PointCount = centralLine.Count;
                    crnr.mxwHl4KSY = crnr.PointCount;
                    crnr.Points = new double[crnr.PointCount * 3];
                    crnr.OutlinePoints = new double[crnr.PointCount * 3];
                    for (int ind = 0; ind < centralLine.Count; ind++)
                    {
                        var pt = centralLine[centralLine.Count - ind - 1].getDblArray();
                        if (rexElement != null)
                        {
                            pt = REXGeomUtilityBase.TransformSinglePt2Local(pt, insertTransform);
                        }

                        crnr.Points[ind * 3] = pt[0];
                        crnr.Points[(ind * 3) + 1] = pt[1];
                        crnr.Points[(ind * 3) + 2] = pt[2];
                    }

                    // The outline array receives the same coordinates as the center points.
                    crnr.Points.CopyTo(crnr.OutlinePoints, 0);
                    var bar = new DetailInfo(crnr);
                    // The placement gets its local system at its first point and is then shifted
                    // by rebarTransform; crnr is re-read from the detail afterwards, so the offset
                    // below works on the placement the detail holds after these steps.
                    bar.PlaceLocalSystemAtStart();
                    bar.transformBar(rebarTransform);
                    data.GetNodes().Add(bar);
                    crnr = bar.GetPlacement();
                    BarGroup body = new BarGroup();
                    // A bar set counting more than one bar gets a spacing group; single bars add
                    // an empty ContourSegments so the elements list stays index-aligned with the
                    // nodes list.
                    if (cntBars > 1)
                    {
                        // at3_a is the distance from the matching side of the outline box to the
                        // first point, measured along the distribution direction: for direction
                        // (1, 0, 0), a first x of 0.3 and a box minimum x of 0.1 it is 0.2, and
                        // for (-1, 0, 0) it is measured from the maximum x instead. Only exact ±1
                        // components pick x or y; any direction that is not exactly +z after that
                        // falls to the last case, measured from the span length.
                        double at3_a = 0;
                        if (Math.Abs(crnr.DistributionDirection[0]) == 1)
                        {
                            if (crnr.DistributionDirection[0] == 1)
                            {
                                at3_a = crnr.Points[0] - xyzMinMax[0];
                            }
                            else
                            {
                                at3_a = xyzMinMax[3] - crnr.Points[0];
                            }
                        }
                        else if (Math.Abs(crnr.DistributionDirection[1]) == 1)
                        {
                            if (crnr.DistributionDirection[1] == 1)
                            {
                                at3_a = crnr.Points[1] - xyzMinMax[1];
                            }
                            else
                            {
                                at3_a = xyzMinMax[4] - crnr.Points[1];
                            }
                        }
                        else if (crnr.DistributionDirection[2] == 1)
                        {
                            at3_a = crnr.Points[2] - xyzMinMax[2];
                        }
                        else
                        {
                            at3_a = xyzMinMax[5] - crnr.Points[2];
                        }

                        // The group gets the offset, the product of geomLength and the bar count,
                        // geomLength itself and the count: for geomLength 0.15 and 5 bars the
                        // second value is 0.75.
                        body.Set(
                            at3_a, geomLength * cntBars, geomLength, cntBars);
                        var masBody = new[] { body };
                        var masterBody = new ContourSegments(masBody);

                        data.GetElements().Add(masterBody);
                    }
                    else
                    {
                        data.GetElements().Add(new ContourSegments());
                    }
                }
                else
                {
                    // Bars in any other plane become BarHookData with the same diameter, bend and
                    // hook rules as the placement branch, and are registered with
                    // RebarStyle.Standard instead of StirrupTie.
                    var crnr = new BarHookData();
                    crnr.ShapeDiameter = BarLookup.GetBarDiameter(rebarType);
                    crnr.ShapeBendDiameter = BarLookup.GetMinBendRadius(rebarType);
                    crnr.ShapeHookBendDiameter = crnr.ShapeBendDiameter;
                    // For this kind of bar Cover is always zero, unlike the other branch.
                    crnr.Cover = 0;
                    crnr.ShapeEndHookAngle = (int)Math.Round((BarLookup.GetHookAngle(hookTypeRevitStart) * 180) / Math.PI);
                    // The hook length is the hook lookup value times the value in ShapeDiameter, with
                    // the same rule as the other branch.
                    crnr.ShapeEndHookLength = BarLookup.GetHookLengthFactor(hookTypeRevitStart) * crnr.ShapeDiameter;
                    crnr.ShapeStartHookAngle = (int)Math.Round((BarLookup.GetHookAngle(hookTypeRevitEnd) * 180) / Math.PI);
                    crnr.ShapeStartHookLength = BarLookup.GetHookLengthFactor(hookTypeRevitEnd) * crnr.ShapeDiameter;
                    if (rebarPathNormal != null)
                    {
                        crnr.Normal = rebarPathNormal.getDblArray();
                        crnr.Normal = REXGeomUtilityBase.TransformVector2Local(crnr.Normal, insertTransform);
                    }

                    if (rebarCoordinateLine != null)
                    {
                        crnr.Directions = REXGeomUtilityBase.UnitVector(rebarCoordinateLine.getDblArray());
                    }
                    else if (rebarPathNormal != null)
                    {
                        crnr.Directions = REXGeomUtilityBase.UnitVector(rebarPathNormal.getDblArray());
                    }

                    if (crnr.Directions != null)
                    {
                        crnr.Directions = REXGeomUtilityBase.TransformVector2Local(crnr.Directions, insertTransform);
                    }

                    crnr.SteelGrade = BarLookup.GetBarKey(rebarType);
                    crnr.BarRecordIndex = FindOrAddBar(
                        ref session, ref barInRailAttributes, 
                        crnr.SteelGrade, RebarStyle.Standard, 
                        rebarType, hookTypeRevitStart, hookTypeRevitEnd);

                    // The point copy repeats the reversed order and local transform of the other
                    // branch, and EndHookDirection receives a copy of the same coordinates.
                    var centralLine = contour.GetPointList(true);
                    crnr.PointCount = centralLine.Count;
                    crnr.tl = crnr.PointCount;
                    crnr.BarPoints = new double[crnr.PointCount * 3];
                    crnr.EndHookDirection = new double[crnr.PointCount * 3];
                    for (int ind = 0; ind < centralLine.Count; ind++)
                    {
                        var pt = centralLine[centralLine.Count - ind - 1].getDblArray();
                        if (rexElement != null)
                        {
                            pt = REXGeomUtilityBase.TransformSinglePt2Local(pt, insertTransform);
                        }

                        crnr.BarPoints[ind * 3] = pt[0];
                        crnr.BarPoints[(ind * 3) + 1] = pt[1];
                        crnr.BarPoints[(ind * 3) + 2] = pt[2];
                    }

                    crnr.BarPoints.CopyTo(crnr.EndHookDirection, 0);
                    // These bars go to GetLoads(), and their spacing goes to the supports list
                    // rather than the elements list.
                    var stirrup = new CurvedRebarShape(crnr);
                    // Unlike the placement branch, crnr is not re-read after the transform, and
                    // the offset below reads crnr.BarPoints directly.
                    stirrup.transformBar(rebarTransform);
                    data.GetLoads().Add(stirrup);
                    BarGroup body = new BarGroup();
                    // Only sets of more than one bar get a group. Single bars add an empty entry
                    // so the supports list stays aligned with GetLoads().
                    if (cntBars > 1)
                    {
                        // Same offset rule as the placement branch, but on the Directions vector
                        // and the BarPoints array; a direction of (0, 0, -1) gives the span length
                        // minus the first point's z.
                        double at3_a = 0;
                        if (Math.Abs(crnr.Directions[0]) == 1)
                        {
                            if (crnr.Directions[0] == 1)
                            {
                                at3_a = crnr.BarPoints[0] - xyzMinMax[0];
                            }
                            else
                            {
                                at3_a = xyzMinMax[3] - crnr.BarPoints[0];
                            }
                        }
                        else if (Math.Abs(crnr.Directions[1]) == 1)
                        {
                            if (crnr.Directions[1] == 1)
                            {
                                at3_a = crnr.BarPoints[1] - xyzMinMax[1];
                            }
                            else
                            {
                                at3_a = xyzMinMax[4] - crnr.BarPoints[1];
                            }
                        }
                        else if (crnr.Directions[2] == 1)
                        {
                            at3_a = crnr.BarPoints[2] - xyzMinMax[2];
                        }
                        else
                        {
                            at3_a = xyzMinMax[5] - crnr.BarPoints[2];
                        }

                        body.Set(
                            at3_a, geomLength * cntBars, geomLength, cntBars);
                        var masBody = new[] { body };
                        var masterBody = new ContourSegments(masBody);

                        data.GetSupports().Add(masterBody);
                    }
                    else
                    {
                        data.GetSupports().Add(new ContourSegments());
                    }
                }
            }

            // Reaching here means at least one bar went through the loop, and the anchorage data
            // is switched on.
            data.SetEnabled(true);
            return true;
        }

        /// <summary>
        /// Convert from Revit coordinate system to coordinate system in RCAD block
        /// </summary>
        /// <param name="pts">Point in Revit coordinate system Z-up.</param>
        /// <returns> Point in RCAD coordinate system Z-front.</returns>
        private double[] RotateAboutX(double[] pts)
        {
            // Maps (x, y, z) to (x, -z, y), a quarter turn about the x axis: (1, 2, 3) becomes (1,
            // -3, 2). A new array is returned and the input stays unchanged.
            double[] res = new double[3];
            res[0] = pts[0];
            res[1] = -pts[2];
            res[2] = pts[1];
            return res;
        }

        /// <summary>
        /// Получить длину отгиба 180 градусов для заданного типа стержня
        /// </summary>
        /// <param name="rebarType">Тип стержня.</param>
        /// <param name="hookType">Тип отгиба.</param>
        /// <param name="hookLenKoef">Коэффициент длины отгиба.</param>
        /// <returns>длина отгиба 180 градусов или 0, если такой отгиб не найден</returns>
        private double GetHook180Length(RebarBarType rebarType, 
            RebarHookType hookType, double hookLenKoef)
        {
            // The target is π radians, checked against AngleTolerance. A null hookType fails the
            // is test and goes straight to the scan of all stored Revit hook types; with no 180
            // degree hook at all the result is 0.
            double a3_1 = Math.PI * 1.0;
            if (hookType is RebarHookType)
            {
                double angle = BarLookup.GetHookAngle(hookType);
                if (Math.Abs(angle - a3_1) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBarType(rebarType, hookType) * hookLenKoef;
                }
            }

            // The fallback picks the first 180 degree type in collection order, so the returned
            // length can belong to a different hook type than the one passed.
            ReadOnlyCollection<RebarHookType> hookcoll = BarLookup.GetRebarHookTypes();
            foreach (RebarHookType hookcollItem in hookcoll)
            {
                double angle2 = BarLookup.GetHookAngle(hookcollItem);
                if (Math.Abs(angle2 - a3_1) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBarType(rebarType, hookcollItem) * hookLenKoef;
                }
            }

            return 0;
        }

        /// <summary>
        /// Получить длину отгиба 45 или 135 градусов для заданного типа стержня
        /// </summary>
        /// <param name="rebarType">Тип стержня.</param>
        /// <param name="hookType">Тип отгиба.</param>
        /// <param name="hookLenKoef">Коэффициент длины отгиба.</param>
        /// <returns>длина отгиба 45 или 135 градусов или 0, если такой отгиб не найден</returns>
        private double GetHook45Or135Length(RebarBarType rebarType, RebarHookType hookType, double hookLenKoef)
        {
            // Two targets are tried, π/4 and 3π/4; an angle of 2.356 radians matches the second
            // within a small tolerance. The given hook is checked against both first, then each
            // stored hook type is checked against both before moving to the next.
            double a3_1 = Math.PI * 0.25;
            if (hookType is RebarHookType)
            {
                double angle = BarLookup.GetHookAngle(hookType);
                if (Math.Abs(angle - a3_1) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBarType(rebarType, hookType) * hookLenKoef;
                }

                a3_1 = Math.PI * 0.25 + Math.PI * 0.5;
                if (Math.Abs(angle - a3_1) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBarType(rebarType, hookType) * hookLenKoef;
                }
            }

            ReadOnlyCollection<RebarHookType> hookcoll = BarLookup.GetRebarHookTypes();
            foreach (RebarHookType hookcollItem in hookcoll)
            {
                // a3_2 is reset to π/4 on each pass, because the previous pass left it at 3π/4.
                double a3_2 = Math.PI * 0.25;
                double angle2 = BarLookup.GetHookAngle(hookcollItem);
                if (Math.Abs(angle2 - a3_2) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBarType(rebarType, hookcollItem) * hookLenKoef;
                }

                a3_2 = Math.PI * 0.5 + Math.PI * 0.25;
                if (Math.Abs(angle2 - a3_2) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBarType(rebarType, hookcollItem) * hookLenKoef;
                }
            }

            return 0;
        }

        /// <summary>
        /// Получить длину отгиба 90 или 270 градусов для заданного типа стержня
        /// </summary>
        /// <param name="rebarType">Тип стержня.</param>
        /// <param name="hookType">Тип отгиба.</param>
        /// <param name="hookLenKoef">Коэффициент длины отгиба.</param>
        /// <returns>длина отгиба 90 или 270 градусов или 0, если такой отгиб не найден</returns>
        private double GetHook90Or270Length(RebarBarType rebarType, RebarHookType hookType, double hookLenKoef)
        {
            // Same pattern with targets π/2 and 3π/2, returning 0 when neither the given hook nor
            // any stored hook type matches.
            double a3_1 = Math.PI * 0.5;
            if (hookType is RebarHookType)
            {
                double angle = BarLookup.GetHookAngle(hookType);
                if (Math.Abs(angle - a3_1) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBarType(rebarType, hookType) * hookLenKoef;
                }

                a3_1 = Math.PI * 0.5 + Math.PI;
                if (Math.Abs(angle - a3_1) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBarType(rebarType, hookType) * hookLenKoef;
                }
            }

            ReadOnlyCollection<RebarHookType> hookcoll = BarLookup.GetRebarHookTypes();
            foreach (RebarHookType hookcollItem in hookcoll)
            {
                // a3_2 is reset to π/2 on each pass, because the previous pass left it at 3π/2.
                double a3_2 = Math.PI * 0.5;
                double angle2 = BarLookup.GetHookAngle(hookcollItem);
                if (Math.Abs(angle2 - a3_2) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBarType(rebarType, hookcollItem) * hookLenKoef;
                }

                a3_2 = Math.PI * 0.5 + Math.PI;
                if (Math.Abs(angle2 - a3_2) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBarType(rebarType, hookcollItem) * hookLenKoef;
                }
            }

            return 0;
        }

        /// <summary>
        /// Получить длину отгиба 180 градусов для кешированного стержня
        /// </summary>
        /// <param name="rebarType">Тип стержня.</param>
        /// <param name="hookType">Тип отгиба.</param>
        /// <param name="hookLenKoef">Коэффициент длины отгиба.</param>
        /// <returns>длина отгиба 180 градусов или 0, если такой отгиб не найден</returns>
        private double GetHook180LengthForShape(BarItem rebarType, HookItem hookType, double hookLenKoef)
        {
            // Works like GetHook180Length but on cached items: the angle comes from
            // HookItem.GetAngle, the length from GetHookLengthOnBar, and the fallback scans the
            // stored HookItem list.
            double a3_1 = Math.PI * 1.0;
            if (null != hookType)
            {
                double angle = hookType.GetAngle();
                if (Math.Abs(angle - a3_1) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBar(rebarType, hookType) * hookLenKoef;
                }
            }

            // A null hookType skips straight to this scan; the first 180 degree item in list order
            // wins.
            ReadOnlyCollection<HookItem> hookcoll = BarLookup.GetStoredHooks();
            foreach (HookItem hookcollItem in hookcoll)
            {
                double angle2 = hookcollItem.GetAngle();
                if (Math.Abs(angle2 - a3_1) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBar(rebarType, hookcollItem) * hookLenKoef;
                }
            }

            return 0;
        }

        /// <summary>
        /// Получить длину отгиба 45 или 135 градусов для кешированного стержня
        /// </summary>
        /// <param name="rebarType">Тип стержня.</param>
        /// <param name="hookType">Тип отгиба.</param>
        /// <param name="hookLenKoef">Коэффициент длины отгиба.</param>
        /// <returns>длина отгиба 45 или 135 градусов или 0, если такой отгиб не найден</returns>
        private double GetHook45Or135LengthForShape(BarItem rebarType, HookItem hookType, double hookLenKoef)
        {
            // Cached-item version of the 45 or 135 check: targets π/4 and 3π/4, given hook first,
            // then stored items in order, 0 if none match.
            double a3_1 = Math.PI * 0.25;
            if (null != hookType)
            {
                double angle = hookType.GetAngle();
                if (Math.Abs(angle - a3_1) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBar(rebarType, hookType) * hookLenKoef; 
                }

                a3_1 = Math.PI * 0.25 + Math.PI * 0.5;
                if (Math.Abs(angle - a3_1) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBar(rebarType, hookType) * hookLenKoef; 
                }
            }

            ReadOnlyCollection<HookItem> hookcoll = BarLookup.GetStoredHooks();
            foreach (HookItem hookcollItem in hookcoll)
            {
                // Reset to π/4 each pass, since the previous pass left 3π/4 here.
                double a3_2 = Math.PI * 0.25;
                double angle2 = hookcollItem.GetAngle();
                if (Math.Abs(angle2 - a3_2) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBar(rebarType, hookcollItem) * hookLenKoef;
                }

                a3_2 = Math.PI * 0.5 + Math.PI * 0.25;
                if (Math.Abs(angle2 - a3_2) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBar(rebarType, hookcollItem) * hookLenKoef;
                }
            }

            return 0;
        }

        /// <summary>
        /// Получить длину отгиба 90 или 270 градусов для кешированного стержня
        /// </summary>
        /// <param name="rebarType">Тип стержня.</param>
        /// <param name="hookType">Тип отгиба.</param>
        /// <param name="hookLenKoef">Коэффициент длины отгиба.</param>
        /// <returns>длина отгиба 90 или 270 градусов или 0, если такой отгиб не найден</returns>
        private double GetHook90Or270LengthForShape(BarItem rebarType, HookItem hookType, double hookLenKoef)
        {
            // Cached-item version of the 90 or 270 check, with targets π/2 and 3π/2.
            double a3_1 = Math.PI * 0.5;
            if (null != hookType)
            {
                double angle = hookType.GetAngle();
                if (Math.Abs(angle - a3_1) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBar(rebarType, hookType) * hookLenKoef;
                }

                a3_1 = Math.PI * 0.5 + Math.PI;
                if (Math.Abs(angle - a3_1) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBar(rebarType, hookType) * hookLenKoef;
                }
            }

            ReadOnlyCollection<HookItem> hookcoll = BarLookup.GetStoredHooks();
            foreach (HookItem hookcollItem in hookcoll)
            {
                // Reset to π/2 each pass, since the previous pass left 3π/2 here.
                double a3_2 = Math.PI * 0.5;
                double angle2 = hookcollItem.GetAngle();
                if (Math.Abs(angle2 - a3_2) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBar(rebarType, hookcollItem) * hookLenKoef;
                }

                a3_2 = Math.PI * 0.5 + Math.PI;
                if (Math.Abs(angle2 - a3_2) < AngleTolerance)
                {
                    return BarLookup.GetHookLengthOnBar(rebarType, hookcollItem) * hookLenKoef;
                }
            }

            return 0;
        }

        /// <summary>
        /// Найти элемент списка по имени.
        /// </summary>
        /// <param name="attributes">Список элементов.</param>
        /// <param name="name">Искомое имя.</param>
        /// <returns>Найденный элемент или null.</returns>
        private NamedItem FindByName(List<NamedItem> attributes, string name)
        {
            // Linear scan returning the first item whose name equals the search string by ordinal
            // string equality, so with duplicate names the earlier item wins; null comes back when
            // nothing matches, including for an empty list.
            for (int ind = 0; ind < attributes.Count; ind++)
            {
                if (attributes[ind].GetName() == name)
                {
                    return attributes[ind];
                }
            }

            return null;
        }

        /// <summary>
        /// Корректировать положение вершины в сторону поиска арматуры
        /// </summary>
        /// <param name="pathContour">контур пути стержня бетона.</param>
        /// <param name="rebarType">стержень арматуры.</param>
        /// <returns>Вершина скорректированного пути.</returns>
        private double[] ApplyRebarTypeOffset(double[] pathContour, RebarBarType rebarType)
        {
            // The full diameter from the lookup is applied; in a flat x, y, z array index 1 is the
            // first point's y and Length - 2 is the last point's y. For a two-point path of length
            // 6 and a diameter of 0.02, entry 1 drops by 0.02 and entry 4 rises by 0.02. The array
            // is changed in place and the same instance is returned.
            double halfDia3D = BarLookup.GetBarDiameter(rebarType);
            pathContour[pathContour.Length - 2] += halfDia3D; 
            pathContour[1] -= halfDia3D;
            return pathContour;
        }

        /// <summary>
        /// Корректировать положение вершины в сторону поиска арматуры
        /// </summary>
        /// <param name="path">контур пути стержня бетона.</param>
        /// <param name="rebarType">наст. кешированный стержень арматуры..</param>
        /// <returns>Вершины скорректированного пути.</returns>
        private double[] ApplyShapeOffset(double[] path, BarItem rebarType)
        {
            // Same in-place change as ApplyRebarTypeOffset, with the diameter taken from the
            // cached BarItem.
            double halfDia3D = rebarType.GetDiameter();
            path[path.Length - 2] += halfDia3D; 
            path[1] -= halfDia3D;
            return path;
        }

        /// <summary>
        /// Get the value of a known user parameter.
        /// </summary>
        /// <param name="inpVal">Parameter value.</param>
        /// <param name="key">Parameter key.</param>
        /// <returns>Value parameter.</returns>
        private double GetUserCoefficient(double inpVal, string key)
        {
            // Each of the three known keys returns the input value unchanged; any other key,
            // including null, gives 0.
            switch (key)
            {
                case "UC_SectionDiam":
                    return inpVal;
                case "UC_Coeff":
                    return inpVal;
                case "UC_ForceDistLen":
                    return inpVal;
                default:
                    return 0;
            }
        }
        /// <summary>
        /// Определить положение стержня
        /// </summary>
        /// <param name="path">вершины стержня.</param>
        /// <param name="dirBegin">направление для начало стержня.</param>
        /// <param name="dirEnd">направление для конца стержня.</param>
        /// <param name="xbegin">начало вдоль х.</param>
        /// <param name="xend">конец вдоль х.</param>
        private void ComputeBendDirections(double[] path, double[] dirBegin, double[] dirEnd, ref EndConditions.EndCondition xbegin,
                                     ref EndConditions.EndCondition xend)
        {
             // начало и конец 
            int indPoint1 = 0;
            // The path is a flat array of x, y, z triples. The third point index falls back to 0
            // when the path has fewer than three points, which the check below reads as no third
            // point.
            int indPoint2 = 1;
            int indPoint3 = 2;
            if (indPoint3 >= (path.Length / 3))
            {
                indPoint3 = 0;
            }

            // точки на контуре пути.
            var pointFir = new[]
                { path[3 * indPoint1], path[(3 * indPoint1) + 1], path[(3 * indPoint1) + 2] };
            var point = new[] { pointFir[0], pointFir[1], pointFir[2] };
            var pointSec = new[] { path[3 * indPoint2], path[(3 * indPoint2) + 1], path[(3 * indPoint2) + 2] };
            var point2 = new[] { pointSec[0], pointSec[1], pointSec[2] };
            // linDir1 runs along the first segment; without a third point the comparison direction
            // is that vector passed through TransofrmSinglePtFlat2Global with angle π/2.
            var linDir1 = REXGeomUtilityBase.UnitVector(REXGeomUtilityBase.SubXYZ(point2, point));
            var outsidedLinDir1 = REXGeomUtilityBase.TransofrmSinglePtFlat2Global(linDir1, Math.PI * 0.5);

            // With a third point the comparison direction is the second segment instead, so the
            // normal below reflects the turn between the first two segments.
            if (indPoint3 != indPoint1)
            {
                // третья точка
                var pointThr = new[]
                    { path[3 * indPoint3], path[(3 * indPoint3) + 1], path[(3 * indPoint3) + 2] };
                point = new[] { pointThr[0], pointThr[1], pointThr[2] };
                outsidedLinDir1 = REXGeomUtilityBase.UnitVector(REXGeomUtilityBase.SubXYZ(point, point2));
            }

            // The side flags default to 1, and a null dirBegin or dirEnd leaves that default in
            // place.
            int eqlxbegin = 1;
            int eqlxend = 1;

            // Получить вектор нормали  
            double[] normal = REXGeomUtilityBase.MultiplyVector(linDir1, outsidedLinDir1);
            // отогнут ли первый конец наружу на детекции контура
            if (dirBegin != null)
            {
                // The hook point is the first point moved by dirBegin, and InSideLineXY reports
                // which side of the first segment it lies on; the sign is flipped when the
                // normal's z is negative.
                indPoint1 = 0;
                indPoint2 = 1;
                // начальная точка
                var pointFir2 = new[] { path[3 * indPoint1], path[(3 * indPoint1) + 1], path[(3 * indPoint1) + 2] };
                point = new[] { pointFir2[0], pointFir2[1], pointFir2[2] };
                // следующая точка
                var pointSec2 = new[] { path[3 * indPoint2], path[(3 * indPoint2) + 1], path[(3 * indPoint2) + 2] };
                point2 = new[] { pointSec2[0], pointSec2[1], pointSec2[2] };
                // координаты изгиба
                var otgibPt = REXGeomUtilityBase.AddXYZ(point, dirBegin);
                // проверка, по какую сторону линии лежит изгиб
                eqlxbegin = REXGeomUtilityBase.InSideLineXY(point, point2, otgibPt);
                if (normal[2] < 0)
                {
                    eqlxbegin = -eqlxbegin;
                }
            }

            // отогнут ли второй конец наружу
            if (dirEnd != null)
            {
                // The end check uses the last segment and moves the last point by dirEnd; the
                // indices come from the point count, so the path needs at least two points.
                indPoint1 = (path.Length / 3) - 2;
                indPoint2 = (path.Length / 3) - 1;
                // начальная точка
                var pointEnd = new[] { path[3 * indPoint1], path[(3 * indPoint1) + 1], path[(3 * indPoint1) + 2] };
                point = new[] { pointEnd[0], pointEnd[1], pointEnd[2] };
                // следующая точка
                var point2End = new[] { path[3 * indPoint2], path[(3 * indPoint2) + 1], path[(3 * indPoint2) + 2] };
                point2 = new[] { point2End[0], point2End[1], point2End[2] };
                // координаты изгиба
                var otgibPt = REXGeomUtilityBase.AddXYZ(point2, dirEnd);
                // проверка, по какую сторону линии лежит изгиб
                eqlxend = REXGeomUtilityBase.InSideLineXY(point, point2, otgibPt);
                if (normal[2] < 0)
                {
                    eqlxend = -eqlxend;
                }
            }

            // The mapping is inverted when the normal's z is negative, so together with the flips
            // above a side value of 1 or -1 gives the same result for either normal sign: a begin
            // side of 1 yields Start both ways. The sign only changes the outcome when a flag
            // keeps its default, so a null dirBegin gives End when z is negative and Start
            // otherwise.
            if (normal[2] < 0)
            {
                xbegin = (eqlxbegin == 1) ? EndConditions.EndCondition.End : EndConditions.EndCondition.Start;
                xend = (eqlxend == 1) ? EndConditions.EndCondition.Start : EndConditions.EndCondition.End;
            }
            else
            {
                xbegin = (eqlxbegin == 1) ? EndConditions.EndCondition.Start : EndConditions.EndCondition.End;
                xend = (eqlxend == 1) ? EndConditions.EndCondition.End : EndConditions.EndCondition.Start;
            }
        }

        /// <summary>
        /// Определить положение стержня хомута
        /// </summary>
        /// <param name="path">вершины стержня.</param>
        /// <param name="dirBegin">направление для начало стержня.</param>
        /// <param name="dirEnd">направление для конца стержня.</param>
        /// <param name="xbegin">начало вдоль х.</param>
        /// <param name="xend">конец вдоль х.</param>
        private void ComputeEndConditions(double[] path, double[] dirBegin, double[] dirEnd, ref EndConditions.EndCondition xbegin,
                                     ref EndConditions.EndCondition xend)
        {
            // начальная и конечна точки
            int startPoint = 0;
            // Both dirBegin and dirEnd are indexed without a null check, so callers must pass
            // both. The start point is given the end point's z, so the chord between the two ends
            // lies in a horizontal plane.
            int endPoint = (path.Length / 3) - 1;
            // начальная точка
            var sPointFir = new[] { path[3 * startPoint], path[(3 * startPoint) + 1], path[(3 * startPoint) + 2] };
            var point1 = new[] { sPointFir[0], sPointFir[1], sPointFir[2] };
            // конечная точка
            var ePointEnd = new[] { path[3 * endPoint], path[(3 * endPoint) + 1], path[(3 * endPoint) + 2] };
            var point2 = new[] { ePointEnd[0], ePointEnd[1], ePointEnd[2] };
            point1[2] = point2[2];
            // направление
            var linDir1 = REXGeomUtilityBase.SubXYZ(point2, point1);
            linDir1 = REXGeomUtilityBase.UnitVector(linDir1);
            // получить направление наружу конца хомута
            linDir1 = REXGeomUtilityBase.TransofrmSinglePtFlat2Global(linDir1, Math.PI * 0.5);
            var hookDir = new[] { dirBegin[0], dirBegin[1], 0.0 };
            hookDir = REXGeomUtilityBase.UnitVector(hookDir);
            // When the two match, a dirEnd pointing up (positive z) swaps the ends to End and
            // Start; when they differ, a dirEnd pointing down does. Every other case, including a
            // z of exactly 0, falls through to Start and End.
            if (REXGeomUtilityBase.CheckTheSamePoint(linDir1, hookDir))
            {
                if (dirEnd[2] > 0)
                {
                    xbegin = EndConditions.EndCondition.End;
                    xend = EndConditions.EndCondition.Start;
                    return;
                }
            }
            else
            {
                if (dirEnd[2] < 0)
                {
                    xbegin = EndConditions.EndCondition.End;
                    xend = EndConditions.EndCondition.Start;
                    return;
                }
            }

            xbegin = EndConditions.EndCondition.Start;
            xend = EndConditions.EndCondition.End;
        }
        #endregion Methods
    }
}
