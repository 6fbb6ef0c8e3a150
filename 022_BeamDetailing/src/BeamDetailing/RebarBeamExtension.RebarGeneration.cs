/*
 * Builds the beam's reinforcement in the model from the design data held by a
 * BeamReinforcementExtension, and separately places the mounting parts listed on its supports.
 * GenerateRebar reads the cut section to derive one transform, and every stirrup and bar placement
 * is moved by it. It then walks the design's groups in a fixed order: stirrups, extra stirrups,
 * top, bottom, additional top, additional bottom and single bars, then anchorage bars and
 * anchorage stirrups. The beam's locked flag picks one of two paths for each item: shape and
 * material lookups by diameter and steel name, or Revit bar and hook types indexed from
 * rcadBarTypes. Failures inside a group end in that group's warning through ReportError, and an
 * exception anywhere ends the run with a warning.
 */
using System;
using System.Collections.Generic;
using Autodesk.REX.Common;
using Autodesk.Revit.DB.Structure;
using REX.Common;
using REX.Common.Geometry;
using REX.Common.Revit.Concrete;
using REX.Common.Revit.Geometry;
using Rcad.Common;
using BarGroups;
using HookModels;
using BarItems;
using BarLists;
using BeamDesign;
using DetailModels;
using BeamReinforcement;
using DesignModes;
using ExportItems;
using ExportModels;
using ExtensionCommands;
using HostSets;
using RebarHooks;
using RebarMaterials;
using PlacementModels;
using RebarShapes;
using ReinforcementSources;
using ShapeSources;
using EndConditions;

namespace BeamDetailing
{
  internal partial class RebarBeamExtension : REXExtensionObject, IRebarExtension
  {
    /// <summary>
    /// Creates the enabled reinforcement groups for the beam described by mp. rcadBarTypes is read
    /// only on the unlocked path. AdditionalRods gates the two anchorage groups, which also need
    /// anchorage.IsEnabled().
    /// </summary>
    private void GenerateRebar(ReinforcementObject reinforcement, SteelParameters rcadBarTypes, RCAD_DB_Bar[] rcadMaterialParams, BeamReinforcementExtension mp, bool AdditionalRods)
    {
      // Post-generate correction is switched on only when transverseRebars holds at least one entry. It
      // is reset first so a value from an earlier run never carries over.
      BarLookup.GetRebarTools().Settings.RebarPostGenerateCorrection = false;

      if (transverseRebars != null && transverseRebars.Count > 0)
      {
        BarLookup.GetRebarTools().Settings.RebarPostGenerateCorrection = true;
      }

      // These indexes and the group count are reused by every region below as plain loop counters.
      int i1, i2, groupCount;

      // Holds the handle returned by the latest stirrup create call. The SetBarGroup or
      // SetShapedBarGroup calls that follow attach their groups to it, so it must be assigned
      // before the grid loop of the same record.
      int resultRebar = 0;

      #region инициализация
      RebarBarType revitBarType = null;
      RebarHookType revitRebarHookStart = null;
      RebarHookType revitRebarHookEnd = null;

      // These start values are only placeholders. GetSupportSigns or GetEndSigns overwrite both
      // before any create call reads them.
      EndCondition er = EndCondition.Start;
      EndCondition el = EndCondition.End;

      double[] dblSide, dblTop;
      // barItem, material and the two hooks are filled only on the locked path, and the three
      // Revit types only on the other. They are declared outside the loops, so on the path not
      // taken they keep whatever value they last held.
      BarItem barItem = null;
      MaterialItem material = null;
      HookItem hookBottom = null;
      HookItem hookTop = null;

      #endregion

      // The section data is computed here, before GetSection reads the xc cut whose contour and
      // face transform are used below.
      BarCollection.CalculationFCSection();

      ParamSection paramSec = BarCollection.GetSection(REX.Common.Revit.Geometry.REXSectionTypeCut.xc);

      // bb is the bounding box of the section contour, and its entries feed the transform origin
      // below.
      double[] bb = REX.Common.Geometry.REXGeomUtilityBase.GetBoundaryBox(paramSec.dblContour);

      // Every placement is shifted by this one origin. For an RST source, x is the midpoint of
      // bb[0] and bb[3] and y is zero; otherwise x is zero and y is -bb[1]. Both cases use half of
      // GeomSupp[0] minus the face origin's X for z. Example for RST: bb[0] = -0.15, bb[3] = 0.15,
      // GeomSupp[0] = 0.4 and face X = 0.1 give an origin of (0, 0, 0.1).
      TransformDbl tr = new TransformDbl();
      if (mp.GetBeamData().SourceProgram == REX.DReinfBeam.eSourceProgram.RST)
      { tr.Origin = new double[] { 0.5 * (bb[0] + bb[3]), 0, 0.5 * mp.GetBeamData().SpanGeometry.GeomSupp[0] - paramSec.transformFace.Origin.X }; }
      else
      { tr.Origin = new double[] { 0, -bb[1], 0.5 * mp.GetBeamData().SpanGeometry.GeomSupp[0] - paramSec.transformFace.Origin.X }; }
      try
      {
        // ReinforcementCount is stored on the instance and sizes the progress bar below.
        ReinforcementCount = CountReinforcementBars(reinforcement);

        // armNet holds every regular group read below; anchorage holds the two anchorage groups
        // read at the end.
        BeamDesignData.DataStore armNet = mp.GetBeamData().LoadCases;

        BeamDesignData.AnchorageData anchorage = mp.GetBeamData().Anchorage;

        #region прогресс бар
        // When ShowProgress is set, BarLookup is switched to progress-only display and the system
        // progress bar is sized before any creation starts.
        if (ShowProgress)
        {
          BarLookup.ShowProgressOnly(true);

          // The step count is the bar count times the collection multiplier. For example, 20 bars
          // with a multiplier of 2 give 40 steps.
          int mCount = ReinforcementCount * BarCollection.GetMultiplier();
          mp.System.SystemBase.Tools.Prograss.Show(mCount);
          mp.System.SystemBase.Tools.Prograss.Header = REX.DReinfBeam.Resources.Strings.Texts.ProgressHeader();
          mp.System.SystemBase.Tools.Prograss.Text = REX.DReinfBeam.Resources.Strings.Texts.ProgressGenerated();
          mp.System.SystemBase.Tools.Prograss.Steps = mCount;
        }
        #endregion

        // The flag stays true while a group generates without a reported failure. Each region
        // resets it, and a false value at the end of a region raises that region's warning.
        bool isExceptionNotNull = false;

        // All regular groups are skipped when the load-case data is disabled.
        if (armNet.GetEnabled())
        {
          #region stirrups
          // Because the flag starts at false when there are no records, an empty stirrup list also
          // ends in the stirrup warning. After that, only bar-group failures clear the flag.
          isExceptionNotNull = armNet.GetRecords().Count == 0 ? false : true;

          for (i1 = 0; i1 < armNet.GetRecords().Count; i1++)
          {
            var hangerItem = armNet.GetRecords()[i1];
            var hanger = hangerItem.GetPlacement();
            // The placement is moved into the section frame before its points are smoothed or
            // swapped, so every later geometry step works in the shifted coordinates.
            hanger.Transform(tr);

            #region stirrupsPosition
            // On the locked path the bar shape is found from diameter and steel name. A record
            // whose shape cannot be found is skipped entirely, including its bar groups. The end
            // hook angle sets the bottom hook and the start hook angle sets the top hook.
            if (mp.GetBeamData().GetLocked())
            {
              barItem = GetRebarShapeByDir(GetRebarShapeNameByDir(hanger.ShapeDiameter, hanger.SteelName), hanger.SteelName, out material);
              if (barItem == null)
                continue;

              hookBottom = SetStayPadType(hanger.ShapeEndHookAngle);
              hookTop = SetStayPadType(hanger.ShapeStartHookAngle);
            }
            else
            {
              // On the unlocked path, BarIndex selects the entry in rcadBarTypes that supplies the
              // Revit bar type and the start and end hook types. The as casts yield null if the
              // stored objects are of another type.
              revitBarType = rcadBarTypes.Bars[hanger.BarIndex].revitRebarBarType as RebarBarType;
              revitRebarHookStart = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_StartPoint as RebarHookType;
              revitRebarHookEnd = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_EndPoint as RebarHookType;
            }
            #endregion

            #region rebarShape geometry
            // The side direction given to the create calls is the placement normal after
            // SwapPoints has run on the local dblSide.
            dblSide = hanger.Normal;
            SwapPoints(ref dblSide);

            // Locked placements are smoothed against the shape item and unlocked ones against the
            // Revit bar type. The points are passed by ref and used afterwards in their changed
            // form.
            if (mp.GetBeamData().GetLocked())
            { SmoothLineByBarTypeNonTensiled(ref hanger.Points, barItem); }
            else
            { SmoothLineByBarTypeTensiled(ref hanger.Points, revitBarType); }

            GetSupportSigns(hanger, out er, out el);
            #endregion

            // Offset mode shifts the points by the bar's offset before creation. The locked offset
            // call passes no extra direction, while the locked call without offset passes dblSide
            // a second time.
            if (reinforcement.Mode == DesignMode.Offset)
            {
              if (mp.GetBeamData().GetLocked())
              {
                resultRebar = BarLookup.CreateShapedStirrups(ApplyShapeOffset(hanger.Points, barItem), dblSide, barItem, hookBottom, hookTop, er, el, material, hangerItem.Arrangement);
              }
              else
              {
                resultRebar = BarLookup.CreateStirrups(ApplyRebarTypeOffset(hanger.Points, revitBarType), dblSide, revitBarType, revitRebarHookStart, revitRebarHookEnd, er, el);
              }
            }
            else if (mp.GetBeamData().GetLocked())
            {
              resultRebar = BarLookup.CreateShapedStirrups(hanger.Points, dblSide, barItem, hookBottom, hookTop, er, el, material, dblSide, hangerItem.Arrangement);
            }
            else
            {
              resultRebar = BarLookup.CreateStirrups(hanger.Points, dblSide, revitBarType, revitRebarHookStart, revitRebarHookEnd, er, el);
            }

            // Grids are indexed in step with the records, so grid i1 belongs to record i1. A
            // missing, short or null grid list leaves the stirrup without added groups.
            if (armNet.GetGrids() != null && armNet.GetGrids().Count > i1 && armNet.GetGrids()[i1] != null)
            {
              foreach (ContourSegments item in armNet.GetGrids()[i1])
              {
                if (item != null)
                {
                  BarGroup[] temp = item.GetBarGroups();
                  if (temp != null)
                  {
                    foreach (BarGroup ce in temp)
                    {
                      // Groups with a zero count are skipped. Each remaining group is applied to
                      // resultRebar with its Start, End and Count, and a false return clears the
                      // flag.
                      if (ce.Count > 0)
                      {
                        if (mp.GetBeamData().GetLocked())
                        {
                          if (!BarLookup.SetShapedBarGroup(resultRebar, ce.Start, ce.End, ce.Count))
                            isExceptionNotNull = false;
                        }
                        else
                        {
                          if (!BarLookup.SetBarGroup(resultRebar, ce.Start, ce.End, ce.Count))
                            isExceptionNotNull = false;
                        }
                      }
                    }
                  }
                }
              }
            }
          }

          // The warning goes through ReportError at Warning level, so generation carries on with
          // the next group.
          if (!isExceptionNotNull)
          {
            mp.ReportError(REX.DReinfBeam.Resources.Strings.Texts.ErrorStirrupGener(), REXErrorLevel.Warning);
          }
          #endregion

          #region extra stirrups
          // Unlike the main stirrups, the extra stirrups start with the flag set to true, so an
          // empty extra list raises no warning.
          isExceptionNotNull = true;

          for (i1 = 0; i1 < armNet.GetExtraRecords().Count; i1++)
          {
            var hangerItem = armNet.GetExtraRecords()[i1];
            var hanger = hangerItem.GetPlacement();
            hanger.Transform(tr);

            #region stirrupsPosition
            if (mp.GetBeamData().GetLocked())
            {
              barItem = GetRebarShapeByDir(GetRebarShapeNameByDir(hanger.ShapeDiameter, hanger.SteelName), hanger.SteelName, out material);
              if (barItem == null)
                continue;

              hookBottom = SetStayPadType(hanger.ShapeEndHookAngle);
              hookTop = SetStayPadType(hanger.ShapeStartHookAngle);
            }
            else
            {
              revitBarType = rcadBarTypes.Bars[hanger.BarIndex].revitRebarBarType as RebarBarType;
              revitRebarHookStart = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_StartPoint as RebarHookType;
              revitRebarHookEnd = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_EndPoint as RebarHookType;
            }
            #endregion

            #region rebarShape geometry
            dblSide = hanger.Normal;
            SwapPoints(ref dblSide);
            // Extra stirrups always get the fixed direction {1, 0, 0} as their last geometric
            // argument, in both the locked and the unlocked call.
            dblTop = new double[] { 1, 0, 0 };

            // On the locked path the points are only swapped here; they are not smoothed against
            // the shape item.
            if (mp.GetBeamData().GetLocked())
            { SwapPoints(ref hanger.Points); }
            else
            { SmoothLineByBarTypeTensiled(ref hanger.Points, revitBarType); }

            GetSupportSigns(hanger, out er, out el);
            #endregion

            if (mp.GetBeamData().GetLocked())
            {
              resultRebar = BarLookup.CreateShapedStirrups(hanger.Points, dblSide, barItem, hookBottom, hookTop, er, el, material, dblTop, hangerItem.Arrangement);
            }
            else
            {
              resultRebar = BarLookup.CreateStirrups(hanger.Points, dblSide, revitBarType, revitRebarHookStart, revitRebarHookEnd, er, el, dblTop);
            }

            if (armNet.GetExtraGrids() != null && armNet.GetExtraGrids().Count > i1 && armNet.GetExtraGrids()[i1] != null)
            {
              foreach (ContourSegments item in armNet.GetExtraGrids()[i1])
              {
                if (item != null)
                {
                  BarGroup[] temp = item.GetBarGroups();
                  if (temp != null)
                  {
                    foreach (BarGroup ce in temp)
                    {
                      if (ce.Count > 0)
                      {
                        if (mp.GetBeamData().GetLocked())
                        {
                          if (!BarLookup.SetShapedBarGroup(resultRebar, ce.Start, ce.End, ce.Count))
                            isExceptionNotNull = false;
                        }
                        else
                        {
                          if (!BarLookup.SetBarGroup(resultRebar, ce.Start, ce.End, ce.Count))
                            isExceptionNotNull = false;
                        }
                      }
                    }
                  }
                }
              }
            }
          }

          if (!isExceptionNotNull)
          {
            mp.ReportError(REX.DReinfBeam.Resources.Strings.Texts.ErrorShrikeGener(), REXErrorLevel.Warning);
          }
          #endregion

          #region top bars
          // An empty top-bar group list starts the flag at false, so it is reported with the
          // top-bar warning. The bottom bars below behave the same way.
          isExceptionNotNull = armNet.GetGroups().Count == 0 ? false : true;

          // Groups are nested lists: i1 runs over the groups and i2 over the bars inside each
          // group.
          groupCount = armNet.GetGroups().Count;
          for (i1 = 0; i1 < groupCount; i1++)
          {
            for (i2 = 0; i2 < armNet.GetGroups()[i1].Count; i2++)
            {
              var hangerItem = armNet.GetGroups()[i1][i2];
              var hanger = hangerItem.GetBarData();
              hanger.Transform(tr);

              #region stirrupsPosition
              if (mp.GetBeamData().GetLocked())
              {
                barItem = GetRebarShapeByDir(GetRebarShapeNameByDir(hanger.ShapeDiameter, hanger.SteelName), hanger.SteelName, out material);
                if (barItem == null)
                  continue;

                hookBottom = SetStayPadType(hanger.ShapeEndHookAngle);
                hookTop = SetStayPadType(hanger.ShapeStartHookAngle);
              }
              else
              {
                revitBarType = rcadBarTypes.Bars[hanger.BarIndex].revitRebarBarType as RebarBarType;
                revitRebarHookStart = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_StartPoint as RebarHookType;
                revitRebarHookEnd = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_EndPoint as RebarHookType;
              }
              #endregion

              #region rebarShape geometry
              // dblSide takes the array reference before SwapPoints runs on hanger.Normal. Whether
              // the create call sees swapped values depends on whether SwapPoints changes the
              // array in place or assigns a new one.
              dblSide = hanger.Normal;
              SwapPoints(ref hanger.Normal);

              if (mp.GetBeamData().GetLocked())
              { SmoothLineByBarTypeNonTensiled(ref hanger.BarPoints, barItem); }
              else
              { SmoothLineByBarTypeTensiled(ref hanger.BarPoints, revitBarType); }

              // Straight bars get er and el from GetEndSigns, whereas stirrups get them from
              // GetSupportSigns.
              GetEndSigns(hanger, out er, out el);
              #endregion

              // Bar creation returns a success flag directly, and a false return clears the flag
              // for this region.
              if (mp.GetBeamData().GetLocked())
              {
                if (!BarLookup.CreateShapedBars(hanger.BarPoints, dblSide, 0, barItem, hookBottom, hookTop, er, el, material, hangerItem.Arrangement))
                  isExceptionNotNull = false;
              }
              else
              {
                if (!BarLookup.CreateBars(hanger.BarPoints, dblSide, 0, revitBarType, revitRebarHookStart, revitRebarHookEnd, er, el))
                  isExceptionNotNull = false;
              }
            }
          }

          if (!isExceptionNotNull)
          {
            mp.ReportError(REX.DReinfBeam.Resources.Strings.Texts.ErrorBarsTopGener(), REXErrorLevel.Warning);
          }
          #endregion

          #region bottom bars
          // Secondary groups follow the top-bar steps one for one and report with their own
          // warning text.
          isExceptionNotNull = armNet.GetSecondaryGroups().Count == 0 ? false : true;

          groupCount = armNet.GetSecondaryGroups().Count;
          for (i1 = 0; i1 < groupCount; i1++)
          {
            for (i2 = 0; i2 < armNet.GetSecondaryGroups()[i1].Count; i2++)
            {
              var hangerItem = armNet.GetSecondaryGroups()[i1][i2];
              var hanger = hangerItem.GetBarData();
              hanger.Transform(tr);

              #region stirrupsPosition
              if (mp.GetBeamData().GetLocked())
              {
                barItem = GetRebarShapeByDir(GetRebarShapeNameByDir(hanger.ShapeDiameter, hanger.SteelName), hanger.SteelName, out material);
                if (barItem == null)
                  continue;

                hookBottom = SetStayPadType(hanger.ShapeEndHookAngle);
                hookTop = SetStayPadType(hanger.ShapeStartHookAngle);
              }
              else
              {
                revitBarType = rcadBarTypes.Bars[hanger.BarIndex].revitRebarBarType as RebarBarType;
                revitRebarHookStart = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_StartPoint as RebarHookType;
                revitRebarHookEnd = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_EndPoint as RebarHookType;
              }
              #endregion

              #region rebarShape geometry
              dblSide = hanger.Normal;
              SwapPoints(ref hanger.Normal);

              if (mp.GetBeamData().GetLocked())
              { SmoothLineByBarTypeNonTensiled(ref hanger.BarPoints, barItem); }
              else
              { SmoothLineByBarTypeTensiled(ref hanger.BarPoints, revitBarType); }

              GetEndSigns(hanger, out er, out el);
              #endregion

              if (mp.GetBeamData().GetLocked())
              {
                if (!BarLookup.CreateShapedBars(hanger.BarPoints, dblSide, 0, barItem, hookBottom, hookTop, er, el, material, hangerItem.Arrangement))
                  isExceptionNotNull = false;
              }
              else
              {
                if (!BarLookup.CreateBars(hanger.BarPoints, dblSide, 0, revitBarType, revitRebarHookStart, revitRebarHookEnd, er, el))
                  isExceptionNotNull = false;
              }
            }
          }

          if (!isExceptionNotNull)
          {
            mp.ReportError(REX.DReinfBeam.Resources.Strings.Texts.ErrorBarsBotGener(), REXErrorLevel.Warning);
          }
          #endregion

          #region additional top bars
          // The rows, and the columns below, start the flag at true, so an empty list reports
          // nothing. The outer Count check only skips the loop.
          isExceptionNotNull = true;

          if (armNet.GetRows().Count > 0)
          {
            for (i1 = 0; i1 < armNet.GetRows().Count; i1++)
            {
              for (i2 = 0; i2 < armNet.GetRows()[i1].Count; i2++)
              {
                var hangerItem = armNet.GetRows()[i1][i2];
                var hanger = hangerItem.GetBarData();
                hanger.Transform(tr);

                #region stirrupsPosition
                if (mp.GetBeamData().GetLocked())
                {
                  barItem = GetRebarShapeByDir(GetRebarShapeNameByDir(hanger.ShapeDiameter, hanger.SteelName), hanger.SteelName, out material);
                  if (barItem == null)
                    continue;

                  hookBottom = SetStayPadType(hanger.ShapeEndHookAngle);
                  hookTop = SetStayPadType(hanger.ShapeStartHookAngle);
                }
                else
                {
                  revitBarType = rcadBarTypes.Bars[hanger.BarIndex].revitRebarBarType as RebarBarType;
                  revitRebarHookStart = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_StartPoint as RebarHookType;
                  revitRebarHookEnd = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_EndPoint as RebarHookType;
                }
                #endregion

                #region rebarShape geometry
                dblSide = hanger.Normal;
                SwapPoints(ref hanger.Normal);

                if (mp.GetBeamData().GetLocked())
                { SmoothLineByBarTypeNonTensiled(ref hanger.BarPoints, barItem); }
                else
                { SmoothLineByBarTypeTensiled(ref hanger.BarPoints, revitBarType); }

                GetEndSigns(hanger, out er, out el);
                #endregion

                if (mp.GetBeamData().GetLocked())
                {
                  if (!BarLookup.CreateShapedBars(hanger.BarPoints, dblSide, 0, barItem, hookBottom, hookTop, er, el, material, hangerItem.Arrangement))
                    isExceptionNotNull = false;
                }
                else
                {
                  if (!BarLookup.CreateBars(hanger.BarPoints, dblSide, 0, revitBarType, revitRebarHookStart, revitRebarHookEnd, er, el))
                    isExceptionNotNull = false;
                }
              }
            }
          }

          if (!isExceptionNotNull)
          {
            mp.ReportError(REX.DReinfBeam.Resources.Strings.Texts.ErrorBarsAddTopGener(), REXErrorLevel.Warning);
          }
          #endregion

          #region additional bottom bars
          isExceptionNotNull = true;

          // Columns carry the additional bottom bars and go through the same steps as the rows.
          if (armNet.GetColumns().Count > 0)
          {
            for (i1 = 0; i1 < armNet.GetColumns().Count; i1++)
            {
              for (i2 = 0; i2 < armNet.GetColumns()[i1].Count; i2++)
              {
                var hangerItem = armNet.GetColumns()[i1][i2];
                var hanger = hangerItem.GetBarData();
                hanger.Transform(tr);

                #region stirrupsPosition
                if (mp.GetBeamData().GetLocked())
                {
                  barItem = GetRebarShapeByDir(GetRebarShapeNameByDir(hanger.ShapeDiameter, hanger.SteelName), hanger.SteelName, out material);
                  if (barItem == null)
                    continue;

                  hookBottom = SetStayPadType(hanger.ShapeEndHookAngle);
                  hookTop = SetStayPadType(hanger.ShapeStartHookAngle);
                }
                else
                {
                  revitBarType = rcadBarTypes.Bars[hanger.BarIndex].revitRebarBarType as RebarBarType;
                  revitRebarHookStart = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_StartPoint as RebarHookType;
                  revitRebarHookEnd = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_EndPoint as RebarHookType;
                }
                #endregion

                #region rebarShape geometry
                dblSide = hanger.Normal;
                SwapPoints(ref hanger.Normal);

                if (mp.GetBeamData().GetLocked())
                { SmoothLineByBarTypeNonTensiled(ref hanger.BarPoints, barItem); }
                else
                { SmoothLineByBarTypeTensiled(ref hanger.BarPoints, revitBarType); }

                GetEndSigns(hanger, out er, out el);
                #endregion

                if (mp.GetBeamData().GetLocked())
                {
                  if (!BarLookup.CreateShapedBars(hanger.BarPoints, dblSide, 0, barItem, hookBottom, hookTop, er, el, material, hangerItem.Arrangement))
                    isExceptionNotNull = false;
                }
                else
                {
                  if (!BarLookup.CreateBars(hanger.BarPoints, dblSide, 0, revitBarType, revitRebarHookStart, revitRebarHookEnd, er, el))
                    isExceptionNotNull = false;
                }
              }
            }
          }

          if (!isExceptionNotNull)
          {
            mp.ReportError(REX.DReinfBeam.Resources.Strings.Texts.ErrorBarsAddBotGener(), REXErrorLevel.Warning);
          }
          #endregion

          #region single bars
          isExceptionNotNull = true;

          // Single bars pass the swapped hanger.Normal itself as their direction. Their create
          // results are not checked, and this group has no warning of its own.
          for (i1 = 0; i1 < armNet.GetSingles().Count; i1++)
          {
            var hangerItem = armNet.GetSingles()[i1];
            var hanger = hangerItem.GetBarData();
            hanger.Transform(tr);

            #region stirrupsPosition
            if (mp.GetBeamData().GetLocked())
            {
              barItem = GetRebarShapeByDir(GetRebarShapeNameByDir(hanger.ShapeDiameter, hanger.SteelName), hanger.SteelName, out material);
              if (barItem == null)
                continue;

              hookBottom = SetStayPadType(hanger.ShapeEndHookAngle);
              hookTop = SetStayPadType(hanger.ShapeStartHookAngle);
            }
            else
            {
              revitBarType = rcadBarTypes.Bars[hanger.BarIndex].revitRebarBarType as RebarBarType;
              revitRebarHookStart = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_StartPoint as RebarHookType;
              revitRebarHookEnd = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_EndPoint as RebarHookType;
            }
            #endregion

            #region rebarShape geometry
            SwapPoints(ref hanger.Normal);

            if (mp.GetBeamData().GetLocked())
            { SmoothLineByBarTypeNonTensiled(ref hanger.BarPoints, barItem); }
            else
            { SmoothLineByBarTypeTensiled(ref hanger.BarPoints, revitBarType); }

            GetEndSigns(hanger, out er, out el);
            #endregion

            if (mp.GetBeamData().GetLocked())
            {
              BarLookup.CreateShapedBars(hanger.BarPoints, hanger.Normal, 0, barItem, hookBottom, hookTop, er, el, material, hangerItem.Arrangement);
            }
            else
            {
              BarLookup.CreateBars(hanger.BarPoints, hanger.Normal, 0, revitBarType, revitRebarHookStart, revitRebarHookEnd, er, el);
            }
          }
          #endregion
        }

        // The anchorage groups run even when the load-case data is disabled, provided
        // AdditionalRods is set and the anchorage data is enabled.
        if (AdditionalRods && anchorage.IsEnabled())
        {
          #region anchorage bars
          isExceptionNotNull = true;

          for (i1 = 0; i1 < anchorage.GetLoads().Count; i1++)
          {
            var hangerItem = anchorage.GetLoads()[i1];
            var hanger = hangerItem.GetBarData();
            hanger.Transform(tr);

            #region stirrupsPosition
            if (mp.GetBeamData().GetLocked())
            {
              barItem = GetRebarShapeByDir(GetRebarShapeNameByDir(hanger.ShapeDiameter, hanger.SteelName), hanger.SteelName, out material);
              if (barItem == null)
                continue;

              hookBottom = SetStayPadType(hanger.ShapeEndHookAngle);
              hookTop = SetStayPadType(hanger.ShapeStartHookAngle);
            }
            else
            {
              revitBarType = rcadBarTypes.Bars[hanger.BarIndex].revitRebarBarType as RebarBarType;
              revitRebarHookStart = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_StartPoint as RebarHookType;
              revitRebarHookEnd = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_EndPoint as RebarHookType;
            }
            #endregion

            #region rebarShape geometry
            // Like the single bars, anchorage bars use the swapped hanger.Normal directly as their
            // direction.
            SwapPoints(ref hanger.Normal);

            if (mp.GetBeamData().GetLocked())
            { SmoothLineByBarTypeNonTensiled(ref hanger.BarPoints, barItem); }
            else
            { SmoothLineByBarTypeTensiled(ref hanger.BarPoints, revitBarType); }

            GetEndSigns(hanger, out er, out el);
            #endregion

            if (mp.GetBeamData().GetLocked())
            {
              if (!BarLookup.CreateShapedBars(hanger.BarPoints, hanger.Normal, 0, barItem, hookBottom, hookTop, er, el, material, hangerItem.Arrangement))
                isExceptionNotNull = false;
            }
            else
            {
              if (!BarLookup.CreateBars(hanger.BarPoints, hanger.Normal, 0, revitBarType, revitRebarHookStart, revitRebarHookEnd, er, el))
                isExceptionNotNull = false;
            }
          }

          if (!isExceptionNotNull)
          {
            mp.ReportError(REX.DReinfBeam.Resources.Strings.Texts.ErrorShrikeGener(), REXErrorLevel.Warning);
          }
          #endregion

          #region anchorage stirrups
          isExceptionNotNull = true;

          for (i1 = 0; i1 < anchorage.GetNodes().Count; i1++)
          {
            var hangerItem = anchorage.GetNodes()[i1];
            var hanger = hangerItem.GetPlacement();
            hanger.Transform(tr);

            #region stirrupsPosition
            if (mp.GetBeamData().GetLocked())
            {
              barItem = GetRebarShapeByDir(GetRebarShapeNameByDir(hanger.ShapeDiameter, hanger.SteelName), hanger.SteelName, out material);
              if (barItem == null)
                continue;

              hookBottom = SetStayPadType(hanger.ShapeEndHookAngle);
              hookTop = SetStayPadType(hanger.ShapeStartHookAngle);
            }
            else
            {
              revitBarType = rcadBarTypes.Bars[hanger.BarIndex].revitRebarBarType as RebarBarType;
              revitRebarHookStart = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_StartPoint as RebarHookType;
              revitRebarHookEnd = rcadBarTypes.Bars[hanger.BarIndex].revitRebarHookType_EndPoint as RebarHookType;
            }
            #endregion

            #region rebarShape geometry
            // Anchorage stirrups are not smoothed. Their normal, points and distribution direction
            // are all swapped, and the distribution direction is passed as the extra direction
            // argument.
            SwapPoints(ref hanger.Normal);
            SwapPoints(ref hanger.Points);
            SwapPoints(ref hanger.DistributionDirection);

            GetSupportSigns(hanger, out er, out el);
            #endregion

            if (mp.GetBeamData().GetLocked())
            {
              resultRebar = BarLookup.CreateShapedStirrups(hanger.Points, hanger.Normal, barItem, hookBottom, hookTop, er, el, material, hanger.DistributionDirection, hangerItem.Arrangement);
            }
            else
            {
              resultRebar = BarLookup.CreateStirrups(hanger.Points, hanger.Normal, revitBarType, revitRebarHookStart, revitRebarHookEnd, er, el, hanger.DistributionDirection);
            }

            // GetElements is read at the same index as GetNodes, so it must hold a non-null entry
            // with a non-null groups array for every node. Unlike the grid loops, groups with a
            // zero count are passed on here too.
            BarGroup[] temp = anchorage.GetElements()[i1].GetBarGroups();
            foreach (BarGroup ce in temp)
            {
              if (mp.GetBeamData().GetLocked())
              {
                if (!BarLookup.SetShapedBarGroup(resultRebar, ce.Start, ce.End, ce.Count))
                  isExceptionNotNull = false;
              }
              else
              {
                if (!BarLookup.SetBarGroup(resultRebar, ce.Start, ce.End, ce.Count))
                  isExceptionNotNull = false;
              }
            }
          }

          if (!isExceptionNotNull)
          {
            mp.ReportError(REX.DReinfBeam.Resources.Strings.Texts.ErrorStirrupGener(), REXErrorLevel.Warning);
          }
          #endregion
        }
      }

      catch (Exception ex)
      {
        // An exception anywhere stops all remaining groups. Only its message is reported, as a
        // warning, and nothing is rethrown.
        mp.ReportError(ex.Message, REXErrorLevel.Warning);
      }
    }

    /// <summary>
    /// Places each mounting part listed on the beam's supports through GeometryBuilder, in list
    /// order. The first exception stops the remaining parts and is reported as a warning.
    /// </summary>
    private void ApplyMountingParts(BeamReinforcementExtension mp)
    {
      try
      {
        List<MountingPart> mpList = mp.GetBeamData().Supports.MountingParts;
        for (int i1 = 0; i1 < mpList.Count; i1++)
          GeometryBuilder.PlaceMountingPart(mpList[i1]);
      }
      catch (Exception ex)
      {
        mp.ReportError(ex.Message, REXErrorLevel.Warning);
      }
    }
  }
}
