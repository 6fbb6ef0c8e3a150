/*
 * Prepares beam reinforcement data for a drawing export. Three helpers turn start and end
 * direction values into a pair of end conditions. The two Fill methods for stirrups, like
 * FillSectionGeometry, read the beam data held by the extension and write into parameter objects
 * passed by reference. SubmitParameters then bundles the filled objects into a keyed list and
 * hands them to the exporter, but only when the extension runs in the "RCad" context.
 * CountReinforcementBars totals the bars described by a reinforcement object.
 */
using System;
using System.Collections;
using System.Timers;
using System.Xml.Serialization;
using System.Xml.Schema;
using System.Collections.Generic;

using Autodesk.Revit.Attributes;
using Autodesk.Revit.DB;
using Autodesk.Revit.UI;

using Autodesk.Revit.DB.Structure;
using Autodesk.Revit.DB.Analysis;

using Rcad.Common;

namespace BeamDetailing
{
	partial class RebarBeamExtension : REX.Common.REXExtensionObject, ExtensionCommands.IRebarExtension
	{
		/// <summary>
		/// Starts from the pair (Start, End) and turns each side to the opposite condition when its
		/// hook direction is negative; zero or positive keeps the default. For example,
		/// StartDirection -1 and EndDirection 1 give (End, End). The result is always true.
		/// </summary>
		bool GetEndSigns(HookModels.BarHookData hook, out EndConditions.EndCondition startCondition, out EndConditions.EndCondition endCondition)
		{
			startCondition = EndConditions.EndCondition.Start;
			endCondition = EndConditions.EndCondition.End;
			if (hook.StartDirection < 0) {
				startCondition = EndConditions.EndCondition.End;
			}
			if (hook.EndDirection < 0) {
				endCondition = EndConditions.EndCondition.Start;
			}
			return true;
		}
		/// <summary>
		/// Applies the same sign mapping as GetEndSigns, using the start and end directions of a
		/// placement instead of a hook. The result is always true.
		/// </summary>
		bool GetSupportSigns(PlacementModels.RebarPlacement placement, out EndConditions.EndCondition startCondition, out EndConditions.EndCondition endCondition)
		{
			startCondition = EndConditions.EndCondition.Start;
			endCondition = EndConditions.EndCondition.End;
			if (placement.StartDirection < 0) {
				startCondition = EndConditions.EndCondition.End;
			}
			if (placement.EndDirection < 0) {
				endCondition = EndConditions.EndCondition.Start;
			}
			return true;
		}
		/// <summary>
		/// First applies the same sign mapping as GetSupportSigns. If the placement direction does
		/// not match the given direction, both conditions are then turned around. For example,
		/// StartDirection -1 gives End; a placement along (1,0,0) checked against (-1,0,0) turns it
		/// back to Start.
		/// </summary>
		bool GetDirectionSigns(PlacementModels.RebarPlacement placement, out EndConditions.EndCondition startCondition, out EndConditions.EndCondition endCondition, double[] direction)
		{
			startCondition = EndConditions.EndCondition.Start;
			endCondition = EndConditions.EndCondition.End;
			if (placement.StartDirection < 0) {
				startCondition = EndConditions.EndCondition.End;
			}
			if (placement.EndDirection < 0) {
				endCondition = EndConditions.EndCondition.Start;
			}

			double[] unitPlacement = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(placement.Direction);

			// Both the placement direction and the passed direction are normalized before the
			// comparison.
			double[] unitDirection = REX.Common.Geometry.REXGeomUtilityBase.UnitVector(direction);

			// The match uses a per-component tolerance of 0.001. Opposite vectors differ by 2 in
			// at least one component, so reversed directions always cause the turn.
			if (Math.Abs(unitPlacement[0]-unitDirection[0])>0.001||
				Math.Abs(unitPlacement[1]-unitDirection[1])>0.001||
				Math.Abs(unitPlacement[2]-unitDirection[2])>0.001)
			{
				if (startCondition == EndConditions.EndCondition.End)
				{
					startCondition=EndConditions.EndCondition.Start;
				}
				else
				{
					startCondition=EndConditions.EndCondition.End;
				}
				if (endCondition == EndConditions.EndCondition.End)
				{
					endCondition=EndConditions.EndCondition.Start;
				}
				else
				{
					endCondition=EndConditions.EndCondition.End;
				}
			}
			return true;
		}
		/// <summary>
		/// Returns false and does nothing unless the run context is exactly "RCad"; the progress
		/// display opens only when ShowProgress is set. Each parameter object is stored under a
		/// fixed string key, and the exporter receives the whole list. SortedList.Add throws on a
		/// duplicate key, so each key may appear only once.
		/// </summary>
		bool SubmitParameters(GeometryModels.GeometryParams geometryParams, StirrupModels.StirrupParameters stirrupParams, BarModels.BarParameters barParams, ShrinkageModels.ShrinkageParams shrinkageParams, BarLists.SteelParameters steelParams, ExportModels.ReinforcementObject reinforcement, RCAD_DB_Bar[] barDatabase, BeamReinforcement.BeamReinforcementExtension extension)
		{
			if (extension.ExtensionContext.Control.RunContext=="RCad")
			{
				if (ShowProgress)
				{
					extension.System.SystemBase.Tools.Prograss.Show(0);
					extension.System.SystemBase.Tools.Prograss.Header=REX.DReinfBeam.Resources.Strings.Texts.ProgressHeader();
					extension.System.SystemBase.Tools.Prograss.Text=REX.DReinfBeam.Resources.Strings.Texts.ProgressGenerated();
				}
				System.Collections.SortedList parameters = new System.Collections.SortedList();

				// Set before the Add below, so the entry stored under the geometry key carries the
				// current formwork setting.
				geometryParams.FormworkOnly=ReinfSettings.FormworkOnly;

				parameters.Add("GEOMPARAM", geometryParams);
				parameters.Add("STIRPARAM", stirrupParams);
				parameters.Add("BARPARAM", barParams);
				parameters.Add("SHRINKPARAM", shrinkageParams);
				parameters.Add("STEELPARAM", steelParams);
				parameters.Add("REINFOBJ", reinforcement);
				parameters.Add("BARDBASE", barDatabase);

				RcadDrawingExport.DrawingExportExtension exporter = new RcadDrawingExport.DrawingExportExtension(extension);
				exporter.ExportToRcad(parameters);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Walks top sets up to TopSetCount and bottom sets up to BottomSetCount, so those counts,
		/// not the array lengths, bound the loops. A null set or a null group array adds nothing.
		/// The scalar counts are added next, then the entries of each optional count array when it
		/// is not null. Example: one top set holding arrays of length 2 and 3, plus StirrupCount
		/// 10, gives 15.
		/// </summary>
		int CountReinforcementBars(ExportModels.ReinforcementObject reinforcement)
		{
			int count = 0;
			for (int index=0;index<reinforcement.TopSetCount;index++)
			{
				if (reinforcement.TopBarSets[index]!=null)
				{
					foreach (BarGroups.BarGroup[] barGroups in reinforcement.TopBarSets[index])
					{

						if (barGroups!=null)
						{
							count+=barGroups.Length;
						}
					}
				}
			}
			for (int index=0;index<reinforcement.BottomSetCount;index++)
			{
				if (reinforcement.BottomBarSets[index]!=null)
				{
					foreach (BarGroups.BarGroup[] barGroups in reinforcement.BottomBarSets[index])
					{

						if (barGroups!=null)
						{
							count+=barGroups.Length;
						}
					}
				}
			}
			count+=reinforcement.StirrupCount;
			count+=reinforcement.LinkCount;
			count+=reinforcement.ShrinkageBarCount;
			count+=reinforcement.SideBarCount;
			if (null!=reinforcement.AdditionalBarCounts)
			{
				for (int index=0;index<reinforcement.AdditionalBarCounts.Length;index++)
				{
					count+=reinforcement.AdditionalBarCounts[index];
				}
			}
			if (null!=reinforcement.SupportBarCounts)
			{
				for (int index=0;index<reinforcement.SupportBarCounts.Length;index++)
				{
					count+=reinforcement.SupportBarCounts[index];
				}
			}
			return count;
		}



		/// <summary>
		/// Builds the cross-section and support layout from the extension's beam data. By default
		/// the cover type is made from MiddleSpacing; when a link set exists, that set replaces it.
		/// </summary>
		void FillSectionGeometry(ref GeometryModels.GeometryParams geometryParams, ref CoordinateArrays.CoordinateArrayHelper coordinates, BeamReinforcement.BeamReinforcementExtension extension) {

			BeamDesign.BeamDesignData beamData = extension.GetBeamData();
			REX.DReinfBeam.DataGeometry geometry = beamData.SpanGeometry;
			BeamDesign.BeamDesignData.ConcreteMaterial material = beamData.Concrete;

			CoverTypes.CoverTypeInfo coverType = new CoverTypes.CoverTypeInfo(GetCoverName(material.MiddleSpacing),material.MiddleSpacing);

			if (beamData.Concrete.LinkSet!=null)
			{
				// A link set with an empty name gets a generated name written back into the beam
				// data, so later reads see the name.
				if (beamData.Concrete.LinkSet.GetName()=="")
				{
					beamData.Concrete.LinkSet.SetName(GetCoverName(beamData.Concrete.LinkSet.Value));
				}
				coverType=beamData.Concrete.LinkSet;
			}


			// The same cover type goes to the first three slots and null to the last two. This is
			// registered on BarCollection before the section is fetched from it.
			BarCollection.SetCoverTypes(coverType,coverType,coverType,null,null);
			REX.Common.Revit.Geometry.ParamSection section = BarCollection.GetSection(REX.Common.Revit.Geometry.REXSectionTypeCut.AShapeOfIBeam);

			double[] contour = section.dblContour;


			geometryParams.Orientation = REX.Common.Geometry.REXGeomUtilityBase.OrientSection(contour);

			geometryParams.Contour = contour;
			// Both extreme indices are moved up by one before they are stored, and the corner
			// indices below are moved the same way.
			int[] indices = BarCollection.GetVerticalExtremes(contour);
			indices[0]++;
			indices[1]++;
			geometryParams.BottomIndex = indices[0];
			geometryParams.TopIndex = indices[1];
			// Default2 layouts take the bottom corners; every other layout kind takes the top
			// corners.
			if (material.LayoutKind==DesignModes.DesignMode.Default2)
			{
				indices=BarCollection.GetBottomCorners(contour);
			}
			else
			{
				indices=BarCollection.GetTopCorners(contour);
			}
			// After the shift the two corner indices swap places; for example, [3,5] becomes [4,6]
			// and is stored as [6,4].
			indices[0]++;
			indices[1]++;
			int first=indices[0];
			indices[0]=indices[1];
			indices[1]=first;

			geometryParams.CornerIndices = indices;

			geometryParams.SpanCount = geometry.GeomNumberSpan;

			int supportCount = geometry.GeomNumberSupp;
			double removedWidth = 0;
			double[] positions = new double[supportCount];
			double[] widths = new double[supportCount];

			REX.DReinfBeam.TypeSupportConnect[] connections = geometry.GeomSuppConnect;
			geometryParams.SupportConnections = connections;
			geometryParams.SupportTypes = REX.DReinfBeam.SolradexBeamSupport.GetSupportTypeFromConnectionType(geometry.GeomSuppConnect);


			// Each support width comes from GetSupportPosition. At the first or last support, when
			// the DOWN_SEPERATE flag is set, the width is halved and half of the halved width is
			// added to removedWidth.
			for (int support = 0; support < supportCount; support++)
			{
				widths[support]=beamData.GetSupportPosition(support);
				if (support==0 && (connections[support] & REX.DReinfBeam.TypeSupportConnect.DOWN_SEPERATE)!=0)
				{
					widths[support]=widths[support]/2.0;
					removedWidth+=widths[support]/2.0;
				}
				else if (support==supportCount-1 && (connections[support] & REX.DReinfBeam.TypeSupportConnect.DOWN_SEPERATE)!=0)
				{
					widths[support]=widths[support]/2.0;
					removedWidth+=widths[support]/2.0;
				}

				if (support==0)
				{
					// The array starts zeroed, so this places the first support at half its width.
					positions[support] += widths[support]/2.0;
				}
				else
				{
					// Every later support is placed at the previous position plus the previous
					// span's length, minus removedWidth. That sum holds the first support's share,
					// which is kept until support 1, plus the last support's own share. Example
					// with two flagged supports of width 0.4 and a span of 5: widths 0.2 and 0.2,
					// positions 0.1 and 0.1+5-0.2=4.9.
					positions[support] = positions[support-1] + beamData.GetSpanLength(support-1) - removedWidth;
				}
				if (support!=0) removedWidth=0;
			}
			geometryParams.SupportPositions = positions;
			geometryParams.SupportWidths = widths;
		}
		/// <summary>
		/// Fills the stirrup parameters from Revit bar and hook types. Default2 takes its hooks
		/// from the bottom groups and other layouts from the top groups. The rebar style comes from
		/// the start hook, or from the end hook when no start hook is found. FindOrAddBar may
		/// extend steelParams and barDatabase, and the index it returns becomes BarIndex.
		/// </summary>
		void FillBarsFromGeometry(ref StirrupModels.StirrupParameters stirrupParams, ref BarLists.SteelParameters steelParams, ref RCAD_DB_Bar[] barDatabase, BeamReinforcement.BeamReinforcementExtension extension) {

			BeamDesign.BeamDesignData.ConcreteMaterial material = extension.GetBeamData().Concrete;
			BeamDesign.BeamDesignData.BeamResultSet results = extension.GetBeamData().ResultSet;
			REX.DReinfBeam.DataGeometry geometry=extension.GetBeamData().SpanGeometry;

			RebarBarType barType = BarLookup.GetRevitBarType(material.SpanBarSet);
			RebarHookType endHook=null,startHook=null;

			if (material.LayoutKind==DesignModes.DesignMode.Default2)
			{
				startHook = BarLookup.Revit_FindRebarHookType(material.BottomGroup,RebarStyle.Standard);
				endHook = BarLookup.Revit_FindRebarHookType(material.BottomSideGroup,RebarStyle.Standard);
			}
			else
			{
				startHook = BarLookup.Revit_FindRebarHookType(material.TopGroup,RebarStyle.Standard);
				endHook = BarLookup.Revit_FindRebarHookType(material.SideGroup,RebarStyle.Standard);
			}

			RebarStyle rebarStyle=BarLookup.GetRebarStyle(startHook);

			if (startHook==null)
				rebarStyle=BarLookup.GetRebarStyle(endHook);

			BarTypes.BarTypeEntry barTypeEntry=material.SpanStirrups.GetBarType();
			// A missing bar type entry gives an empty name, not null.
			string barTypeName=barTypeEntry!=null ? barTypeEntry.GetName():"";


			stirrupParams.BarIndex = FindOrAddBar(ref steelParams,ref barDatabase,barTypeName,rebarStyle,barType,startHook,endHook);


			stirrupParams.Spacing = material.MiddleSpacing;
			stirrupParams.Arrangement = material.LayoutKind;
			stirrupParams.LayoutKind = material.LayoutKind;


			int spanCount=geometry.GeomNumberSpan;
			stirrupParams.Offsets = new double[spanCount];
			stirrupParams.Lengths = new double[spanCount];
			stirrupParams.ZoneLengths = new double[spanCount][];
			stirrupParams.ZoneSpacings = new double[spanCount][];

			stirrupParams.IsCustomLayout = new bool[spanCount];

			for (int span = 0, count = spanCount; span < count; span++) {
				List<int> barCounts = null;
				List<double> spacings = null;
				// GetShapeBarCount sets how many zones this span has and, for custom layouts,
				// supplies per-zone bar counts and spacings.
				int zoneCount = GetShapeBarCount(results,span,out barCounts,out spacings);

				stirrupParams.ZoneSpacings[span] = new double[zoneCount];
				stirrupParams.ZoneLengths[span] = new double[zoneCount];

				stirrupParams.IsCustomLayout[span]=(results.Kinds[span]==BarKinds.BarKind.ShapeOffset);

				// Standard layouts fill only 1, 2 or 3 zones from the result getters. Any other
				// zone count leaves the arrays zeroed. Spacings are rounded to 5 decimals for 2 or
				// 3 zones, but not for one.
				if (results.Kinds[span]!=BarKinds.BarKind.ShapeOffset)
				{
					if (1==zoneCount)
					{
						stirrupParams.ZoneLengths[span][0]=results.GetClearDepth(span);
						stirrupParams.ZoneSpacings[span][0]=results.GetPrimaryArea(span);
					}
					else if (3==zoneCount)
					{
						stirrupParams.ZoneLengths[span][0]=results.GetClearDepth(span);
						stirrupParams.ZoneSpacings[span][0]=Math.Round(results.GetPrimaryArea(span),5);

						stirrupParams.ZoneLengths[span][1]=results.GetAnchoredDepth(span);
						stirrupParams.ZoneSpacings[span][1]=Math.Round(results.GetSpecialArea(span),5);

						stirrupParams.ZoneLengths[span][2]=results.GetAdjustedPitch(span);
						stirrupParams.ZoneSpacings[span][2]=Math.Round(results.GetExtraArea(span),5);
					}
					else if (2==zoneCount)
					{
						stirrupParams.ZoneLengths[span][0]=results.GetClearDepth(span);
						stirrupParams.ZoneSpacings[span][0]=Math.Round(results.GetPrimaryArea(span),5);

						stirrupParams.ZoneLengths[span][1]=results.GetAnchoredDepth(span);
						stirrupParams.ZoneSpacings[span][1]=Math.Round(results.GetSpecialArea(span),5);
					}

				}
				else
				{
					// A custom layout sets each zone length to bar count times spacing. For
					// Default1 and Default2 the stirrup diameter is added, and when the material
					// is locked with no second layer, half the sum of both diameters is added too.
					// Example: 4 bars at 0.15 gives 0.6, +0.01 gives 0.61, and with an end
					// diameter of 0.02 a further 0.015 gives 0.625.
					double stirrupDiameter=material.SpanBarSet.GetDiameter();
					double endDiameter=material.EndBarSet.GetDiameter();
					for (int zone=0;zone<zoneCount;zone++)
					{
						stirrupParams.ZoneSpacings[span][zone] = spacings[zone];
						stirrupParams.ZoneLengths[span][zone] = barCounts[zone]*spacings[zone];
						if (material.LayoutKind==DesignModes.DesignMode.Default1 || material.LayoutKind==DesignModes.DesignMode.Default2)
						{
							stirrupParams.ZoneLengths[span][zone] += stirrupDiameter;
						}

						if (material.IsLocked && !material.HasSecondLayer)
						{
							stirrupParams.ZoneLengths[span][zone] += 0.5*(endDiameter+stirrupDiameter);
						}
					}
				}




				stirrupParams.Offsets[span]=results.GetOffset(span);
				stirrupParams.Lengths[span]=results.GetLength(span);
			}

			// MidDepth and StartDepth are copied only for continuous results; otherwise they keep
			// their earlier values. CoverAdjust and EndDepth below follow the same rule for
			// cantilever results.
			if (results.IsContinuous)
			{
				stirrupParams.MidDepth = results.MidDepth;
				stirrupParams.StartDepth = results.StartDepth;
			}

			if (results.IsCantilever)
			{
				stirrupParams.CoverAdjust = results.CoverAdjust;
				stirrupParams.EndDepth = results.EndDepth;
			}



		}

		/// <summary>
		/// Builds the same stirrup data as FillBarsFromGeometry, with three differences. The bar
		/// index comes from FindOrAddRecord using the material's bar sets and hook groups. Zone
		/// spacings are never rounded. An existing IsCustomLayout array is kept, and each span's
		/// entry is rewritten in the loop.
		/// </summary>
		void FillBarsFromSpans(ref StirrupModels.StirrupParameters stirrupParams, ref BarLists.SteelParameters steelParams, ref RCAD_DB_Bar[] barDatabase, BeamReinforcement.BeamReinforcementExtension extension) {

			BeamDesign.BeamDesignData.ConcreteMaterial material = extension.GetBeamData().Concrete;
			BeamDesign.BeamDesignData.BeamResultSet results = extension.GetBeamData().ResultSet;
			REX.DReinfBeam.DataGeometry geometry=extension.GetBeamData().SpanGeometry;

			// Hook groups are chosen as in FillBarsFromGeometry: bottom groups for Default2, top
			// groups otherwise.
			if (material.LayoutKind==DesignModes.DesignMode.Default2)
			{
				stirrupParams.BarIndex = FindOrAddRecord(ref steelParams,ref barDatabase,true,material.SpanBarSet,material.SpanStirrups,material.BottomGroup,material.BottomSideGroup);
			}
			else
			{
				stirrupParams.BarIndex = FindOrAddRecord(ref steelParams,ref barDatabase,true,material.SpanBarSet,material.SpanStirrups,material.TopGroup,material.SideGroup);
			}
			stirrupParams.Spacing = material.MiddleSpacing;
			stirrupParams.Arrangement = material.LayoutKind;
			stirrupParams.LayoutKind = material.LayoutKind;


			int spanCount=geometry.GeomNumberSpan;
			stirrupParams.Offsets = new double[spanCount];
			stirrupParams.Lengths = new double[spanCount];
			stirrupParams.ZoneLengths = new double[spanCount][];
			stirrupParams.ZoneSpacings = new double[spanCount][];
			if (stirrupParams.IsCustomLayout==null)
				stirrupParams.IsCustomLayout = new bool[spanCount];

			for (int span = 0, count = spanCount; span < count; span++) {
				List<int> barCounts = null;
				List<double> spacings = null;
				int zoneCount = GetShapeBarCount(results,span,out barCounts,out spacings);

				stirrupParams.ZoneLengths[span] = new double[zoneCount];
				stirrupParams.ZoneSpacings[span] = new double[zoneCount];

				// Standard layouts mark the span as not custom and fill 1, 2 or 3 zones from the
				// result getters. Other zone counts stay zero.
				if (results.Kinds[span]!=BarKinds.BarKind.ShapeOffset)
				{
					stirrupParams.IsCustomLayout[span]=false;

					if (1==zoneCount)
					{
						stirrupParams.ZoneLengths[span][0]=results.GetClearDepth(span);
						stirrupParams.ZoneSpacings[span][0]=results.GetPrimaryArea(span);
					}
					else if (3==zoneCount)
					{
						stirrupParams.ZoneLengths[span][0]=results.GetClearDepth(span);
						stirrupParams.ZoneSpacings[span][0]=results.GetPrimaryArea(span);

						stirrupParams.ZoneLengths[span][1]=results.GetAnchoredDepth(span);
						stirrupParams.ZoneSpacings[span][1]=results.GetSpecialArea(span);

						stirrupParams.ZoneLengths[span][2]=results.GetAdjustedPitch(span);
						stirrupParams.ZoneSpacings[span][2]=results.GetExtraArea(span);
					}
					else if (2==zoneCount)
					{
						stirrupParams.ZoneLengths[span][0]=results.GetClearDepth(span);
						stirrupParams.ZoneSpacings[span][0]=results.GetPrimaryArea(span);

						stirrupParams.ZoneLengths[span][1]=results.GetAnchoredDepth(span);
						stirrupParams.ZoneSpacings[span][1]=results.GetSpecialArea(span);
					}

				}
				else
				{
					// Custom layouts use the same length rule as FillBarsFromGeometry: count times
					// spacing, plus the diameter terms that depend on the layout kind and the lock
					// state.
					stirrupParams.IsCustomLayout[span]=true;
					double stirrupDiameter=material.SpanBarSet.GetDiameter();
					double endDiameter=material.EndBarSet.GetDiameter();
					for (int zone=0;zone<zoneCount;zone++)
					{
						stirrupParams.ZoneSpacings[span][zone] = spacings[zone];
						stirrupParams.ZoneLengths[span][zone] = barCounts[zone]*spacings[zone];
						if (material.LayoutKind==DesignModes.DesignMode.Default1 || material.LayoutKind==DesignModes.DesignMode.Default2)
							stirrupParams.ZoneLengths[span][zone] += stirrupDiameter;

						if (material.IsLocked && !material.HasSecondLayer)
						{
							stirrupParams.ZoneLengths[span][zone] += 0.5*(endDiameter+stirrupDiameter);
						}
					}
				}




				stirrupParams.Offsets[span]=results.GetOffset(span);
				stirrupParams.Lengths[span]=results.GetLength(span);
			}

			// As in FillBarsFromGeometry, the continuous and cantilever fields are copied only
			// when their flag is set.
			if (results.IsContinuous)
			{
				stirrupParams.MidDepth = results.MidDepth;
				stirrupParams.StartDepth = results.StartDepth;
			}

			if (results.IsCantilever)
			{
				stirrupParams.CoverAdjust = results.CoverAdjust;
				stirrupParams.EndDepth = results.EndDepth;
			}



		}

	}
}
