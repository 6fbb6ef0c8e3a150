/*
 * Pushes a column's section and reinforcement from the extension data into a Robot concrete
 * column, and gathers Revit rebar type ids for the column's bars. BuildRobotColumn first checks
 * that a Robot application is reachable. It then rewrites layout families for bar sets marked
 * modified and picks or creates the target column. It derives section dimensions and a local
 * frame, and when asked to write it turns main and secondary bars into RebarShape2 lists, applies
 * them with progress reporting, recentres the stored bar data and saves parameters to the host.
 * The two Collect methods split bar types into non-parallel and parallel groups, adding a
 * description at the same index as each id, and resolve types by name when the data is extended,
 * otherwise by diameter.
 */
using System;
using System.Collections.Generic;

using Autodesk.Revit.DB.Structure;

using REX.Common;
using REX.Common.Revit.Geometry;
using REX.Common.Geometry;
using static REX.Common.REXSystem;
using REX.ContentGenerator.Converters;
using REX.DReinfColumn;
using REX.DReinfColumn.Resources;

using App.Dialogs;
using ColumnReinforcement.Calculation;
using ConcreteElements;
using GeometryModel;
using ColumnReinforcement;
using Materials;
using RebarBars;
using RebarDetailing;
using RebarGenerator;
using RebarGeometry;
using RebarLengths;
using RebarShapeLoad;
using ReinforcedColumn;
using RebarData;
using RobotGeometry;
using RobotRebarExport;
using Stirrups;

namespace RebarExport
{
	internal partial class ColumnRebarExtension : REXExtensionObject, IDialogHandler
	{
		#region Private methods
		
		/// <summary>
		/// Returns false when Robot cannot be reached or no column is found; otherwise returns
		/// true, including when writeReinforcement is false and only the steel grades, geometry and
		/// cover are touched.
		/// </summary>
		bool BuildRobotColumn(Sections.SectionData section, Rcad.Common.RCAD_DB_Bar[] bars, SectionModels.SectionData model, RebarData.BarLayout layout, ColumnReinforcementExtension extension, bool writeReinforcement, bool forceWrite, MaterialData material, ColumnReinforcement.ColumnReinforcementBuilder calculator)
		{
			// Any exception raised while reaching the Robot application is handled like a missing
			// application: the method reports failure instead of propagating it.
			try
			{
				if (this.ThisExtension.Robot.RobotApplication == null)
					return false;
			}
			catch (Exception)
			{
				return false;
			}
			
			// A non-null CurrentColumn means an existing Robot column is being reconfigured; this
			// flag then skips project creation, geometry setting and progress updates below, and
			// makes the reinforcement write happen whenever writeReinforcement is true.
			bool reinfConfigIsSet = this.CurrentColumn != null;
			
			RobotRebarExporter exporter =
				new RobotRebarExporter(
					(RobotOM.RobotApplication)this.ThisExtension.Robot.RobotApplication,
					this.RobotSettings);
			
			ColumnReinforcementData.AddedReinforcement addedBars = extension.GetExtensionData().AddedBars;
			ColumnReinforcementData.ReinforcementSet secondaryReinf = extension.GetExtensionData().SecondaryReinf;
			
			// The modified flag is read once and kept, then cleared here. The later checks use
			// the kept value, so main bars still add progress steps and are applied with
			// ExportMode.Standard in this call.
			bool mainBarsModified = addedBars.IsModified();
			if (mainBarsModified)
			{
				addedBars.ClearModified();
				this.WriteLayoutFamilies(model, layout, exporter.GetShapeLibraryName());
			}
			
			if (secondaryReinf.IsModified())
				this.UpdateLayoutNamed(layout, exporter.GetShapeLibraryName());
			
			// Only a fresh configuration creates a new Robot project, named with a localised
			// column text, before the active column is looked up.
			if (!reinfConfigIsSet)
				exporter.BuildColumnProject(REX.DReinfColumn.Resources.Strings.Texts.NameColumn());
			
			bcl.RCColumn column = null;
			
			// Without a current column the exporter's active column is used; with one, its
			// transverse and longitudinal steel names are overwritten from RobotSettings before
			// any other change.
			if (this.CurrentColumn == null)
				column = exporter.FindActiveColumn();
			else
			{
				column = this.CurrentColumn;
				
				butl.RCSteel steel = (butl.RCSteel)((bcl.IRCColumn)column).Steel;
				
				((butl.IRCSteel)steel).set_SelectedName(butl.IRCSteelType.RBT_TRANSVERSAL, this.RobotSettings.TranSteelName);
				((butl.IRCSteel)steel).set_SelectedName(butl.IRCSteelType.RBT_LONGITUDINAL, this.RobotSettings.LongSteelName);
			}
			
			if (column == null)
				return false;

			((butl.IRCReinforcement)((bcl.IRCColumn)column).Reinforcement).Freeze(false);
			
			double dimension1 = 0, dimension2 = 0, dimension3 = 0;
			// The origin starts at zero for the builder used for section properties; it is
			// replaced per section type below and then becomes the origin of the bar transform.
			double[] origin = new double[3] { 0, 0, 0 };
			
			bool isRound = (section.SectionType == REXSectionType.RoundD);
			
			RebarShapeBuilder sectionBuilder = new RebarShapeBuilder(exporter.GetShapeCode(), origin, 0, 0);
			
			double diameter = 0, computedHeight = 0, computedWidth = 0, stirrupParam = 0, extra = 0,
					  bound0 = 0, bound1 = 0, bound2 = 0, bound3 = 0, bound4 = 0, bound5 = 0;

			// Six bounds feed ComputeSectionPropertiesA, which yields the dimensions passed to
			// SetColumnGeometry plus the diameter, width, height and stirrupParam used by the
			// rectangle and round branches and by round stirrups.
			this.CalculateSectionBounds(section, out bound0, out bound1, out bound2, out bound3, out bound4, out bound5);
			
			sectionBuilder.ComputeSectionPropertiesA(bound0, bound1, bound2, bound3, bound4, bound5,
				section.StrainValues, isRound, section.ElasticModulus, section.Inertia,
				out dimension1, out dimension2, out dimension3,
				out diameter, out computedWidth, out computedHeight, out stirrupParam, out extra);
			
			double height = 0, width = 0, thickness = 0, flangeWidth = 0, flangeThickness = 0;
			double[] axisY = new double[3], axisZ = new double[3];
			
			switch (section.SectionType)
			{
				case REXSectionType.CShaped:
					{
						calculator.GetSectionDimensions(out width, out height, out thickness, out flangeWidth,
							out axisY, out axisZ, out origin);
					}
					break;
				case REXSectionType.IShaped:
					{
						calculator.GetLayoutDimensions(out width, out height, out thickness, out flangeWidth, out flangeThickness,
							out axisY, out axisZ, out origin);
					}
					break;
				case REXSectionType.Rectangle:
					{
						height = computedHeight;
						width = computedWidth;
						axisY = new double[3] { 1, 0, 0 };
						axisZ = new double[3] { 0, 1, 0 };
						origin = new double[3] { section.StrainValues[9], section.StrainValues[10], section.StrainValues[11] };
					}
					break;
				case REXSectionType.RoundD:
					{
						height = computedHeight;
						width = computedWidth;
						axisY = new double[3] { 1, 0, 0 };
						axisZ = new double[3] { 0, 1, 0 };
						// The round origin subtracts half the diameter in X and Y only; e.g.
						// ThermalExpansion (0.3, 0.3, z) with diameter 0.4 gives origin (0.1, 0.1,
						// z).
						origin = new double[3] { section.ThermalExpansion[0] - 0.5 * diameter,
												section.ThermalExpansion[1] - 0.5 * diameter,
												section.ThermalExpansion[2] };
					}
					break;
			}
			
			// Geometry is written only for a freshly configured column; an existing one keeps its
			// section and only has its cover set below.
			if (!reinfConfigIsSet)
				exporter.SetColumnGeometry(
					ref column,
					section.SectionType,
					dimension1, dimension2, dimension3,
					width, height, diameter,
					thickness, thickness,
					flangeWidth, flangeThickness, material);
			
			bcl.IRCColumnCalcOptions options = (bcl.IRCColumnCalcOptions)((bcl.IRCColumn)column).CalculationOptions;
			// The cover is set on every call that gets this far, whatever the value of
			// writeReinforcement.
			options.Cover = extension.GetExtensionData().BarLayout.EdgeDistance;
			
			
			if (writeReinforcement)
			{
				// For an existing column the write always happens; for a new one it needs
				// forceWrite.
				if (forceWrite || reinfConfigIsSet)
				{
					TransformDbl sectionTransform = new TransformDbl();
					// BasisX is fixed to (0,0,1), so bar shapes run along global Z, while BasisY
					// and BasisZ are the section axes scaled to unit length.
					sectionTransform.BasisX = new double[3] { 0, 0, 1 };

					sectionTransform.BasisY = REXGeomUtilityBase.UnitVector(axisY);
					sectionTransform.BasisZ = REXGeomUtilityBase.UnitVector(axisZ);
					sectionTransform.Origin = origin;
					
					RebarShapeBuilder builder = new RebarShapeBuilder(exporter.GetShapeCode(), sectionTransform);
					
					List<RebarShape2> mainLongitudinal = new List<RebarShape2>();
					List<RebarShape2> mainTransversal = new List<RebarShape2>();
					
					// Bars() must hold at least NodeCount entries, ExtraBars() at least EdgeCount,
					// and Stirrups() and model.Cells at least PartCount, or the indexing below
					// throws.
					if (model.NodeCount > 0)
					{
						for (int i = 0; i < model.NodeCount; i++)
						{
							RebarShape2 shape = builder.CreateBeamBarShape(addedBars.Bars()[i]);
							shape.SetBarType(butl.IRCBarType.RBT_LONGITUDINAL);
							shape.SetBarSubType(butl.IRCBarSubType.RBST_NO);
							mainLongitudinal.Add(shape);
						}
					}

					if (model.EdgeCount > 0)
					{
						for (int i = 0; i < model.EdgeCount; i++)
						{
							// Extra bars go out as longitudinal with the spiral subtype, while
							// main bars use no subtype.
							RebarShape2 shape = builder.CreateBeamBarShape(addedBars.ExtraBars()[i]);
							shape.SetBarType(butl.IRCBarType.RBT_LONGITUDINAL);
							shape.SetBarSubType(butl.IRCBarSubType.RBST_SPIRAL);
							mainLongitudinal.Add(shape);
						}
					}
					
				
					if (model.PartCount > 0)
					{
						for (int i = 0; i < model.PartCount; i++)
						{
							RebarShape2 stirrup = null;
					
							// Round stirrups use stirrupParam and a diameter-derived value. Each
							// position is then moved to Y = ElasticModulus and Z =
							// 2·ElasticModulus − Inertia − half the bar diameter; e.g. 0.3, 0.2
							// and a 0.01 bar give Y 0.3 and Z 0.395.
							if (section.SectionType == REXSectionType.RoundD)
							{
								stirrup = builder.BuildStirrupShape(addedBars.Stirrups()[i], stirrupParam, diameter / 18);
								stirrup.SetDirectionY(new RobotPoint(0, 1, 0));
								
								foreach (RobotPoint position in stirrup.Positions)
								{
									position.SetY(section.ElasticModulus);
									position.SetZ(2 * section.ElasticModulus - section.Inertia - stirrup.GetDiameter() * 0.5);
								}
							}
							else
								stirrup = builder.CreateBarShape(addedBars.Stirrups()[i]);
					
							stirrup.SetBarType(butl.IRCBarType.RBT_TRANSVERSAL);
							stirrup.SetBarSubType(butl.IRCBarSubType.RBST_NO);
							// Each stirrup is repeated along the column by the cell list with the
							// same index before it is collected.
							builder.AppendBarGroupsByList(stirrup, model.Cells[i], true);
							mainTransversal.Add(stirrup);
						}
					}
					
					
					List<RebarShape2> secondaryLongitudinal = new List<RebarShape2>();
					List<RebarShape2> secondaryTransversal = new List<RebarShape2>();
					
					// Secondary stirrups and bars are walked with a parallel index into Zones()
					// and BarZones(), so each zone list must be at least as long as its shape
					// list. Segment points are added only when a zone holds entries.
					if (secondaryReinf.Stirrups().Count > 0)
					{
						int index = 0;
						foreach (StirrupShape stirrupShape in secondaryReinf.Stirrups())
						{
							RebarShape2 shape = builder.CreateBarShape(stirrupShape);
							shape.SetBarType(butl.IRCBarType.RBT_TRANSVERSAL);
							shape.SetBarSubType(butl.IRCBarSubType.RBST_NO);
							
							if (secondaryReinf.Zones()[index].GetZoneCount() > 0)
								builder.AddSegmentPointsAlongS(stirrupShape.GetGeometryState(), shape, secondaryReinf.Zones()[index].GetZones());
							
							secondaryTransversal.Add(shape);
							index++;
						}
					}

					if (secondaryReinf.Bars().Count > 0)
					{
						int index = 0;
						foreach (RebarBar bar in secondaryReinf.Bars())
						{
							RebarShape2 shape = builder.CreateBeamBarShape(bar);
							shape.SetBarType(butl.IRCBarType.RBT_LONGITUDINAL);
							shape.SetBarSubType(butl.IRCBarSubType.RBST_NO);
	
							if (secondaryReinf.BarZones()[index].GetZoneCount() > 0)
								builder.AddSegmentPointsAlongX(bar.GetShapeData(), shape, secondaryReinf.BarZones()[index].GetZones());
							
							secondaryLongitudinal.Add(shape);
							index++;
						}
					}
					

					// The progress total is one step per bar position in each group that will be
					// applied, plus four; e.g. 8 main longitudinal and 12 main stirrup positions,
					// with secondary unmodified, give 24.
					int stepCount = 0;
					if (mainBarsModified)
					{
						for (int i = 0; i < mainLongitudinal.Count; i++)
							stepCount += mainLongitudinal[i].AsReadOnlyPositions().Count;
						
						for (int i = 0; i < mainTransversal.Count; i++)
							stepCount += mainTransversal[i].AsReadOnlyPositions().Count;
					}
					
					if (secondaryReinf.IsModified())
					{
						for (int i = 0; i < secondaryLongitudinal.Count; i++)
							stepCount += secondaryLongitudinal[i].AsReadOnlyPositions().Count;

						for (int i = 0; i < secondaryTransversal.Count; i++)
							stepCount += secondaryTransversal[i].AsReadOnlyPositions().Count;
					}
					
					stepCount += 4;
					
					// Progress is driven only for a fresh configuration; for an existing column
					// the exporter receives a null progress object instead.
					if (!reinfConfigIsSet)
					{
						extension.System.SystemBase.Tools.Prograss.Steps = stepCount;
						extension.System.SystemBase.Tools.Prograss.Step();
					}
					
					butl.RCReinforcement reinforcement = (butl.RCReinforcement)((bcl.IRCColumn)column).Reinforcement;
					butl.RCSteel columnSteel = (butl.RCSteel)((bcl.IRCColumn)column).Steel;
					
					// All four shape lists are placed on span 1 before they are applied.
					foreach (RebarShape2 shape in mainLongitudinal)
						shape.SetSpan(1);
					
					foreach (RebarShape2 shape in mainTransversal)
						shape.SetSpan(1);
					
					foreach (RebarShape2 shape in secondaryLongitudinal)
						shape.SetSpan(1);
					
					foreach (RebarShape2 shape in secondaryTransversal)
						shape.SetSpan(1);
					
					if (!reinfConfigIsSet)
						extension.System.SystemBase.Tools.Prograss.Step();
					
					// Secondary bars are applied first, in Alternate mode; main bars follow in
					// Standard mode. A group is sent only when its modified flag is set.
					if (secondaryReinf.IsModified())
						exporter.ApplyReinforcementMode(
							ref reinforcement, ref columnSteel,
							ref secondaryLongitudinal, ref secondaryTransversal,
							reinfConfigIsSet ? null : extension.System.SystemBase.Tools.Prograss,
							RobotRebarExporter.ExportMode.Alternate);
					
					if (mainBarsModified)
						exporter.ApplyReinforcementMode(
							ref reinforcement, ref columnSteel,
							ref mainLongitudinal, ref mainTransversal,
							reinfConfigIsSet ? null : extension.System.SystemBase.Tools.Prograss,
							RobotRebarExporter.ExportMode.Standard);
					
					// After writing, the data is marked extended and takes the exporter's database
					// name, and the top bar set's modified flag is cleared.
					extension.GetExtensionData().SetExtended(true);
					extension.GetExtensionData().SectionName = exporter.GetDatabaseName();
					extension.GetExtensionData().TopBarSet.ClearModified();

					// Stored bars are shifted by half the width and height plus the old bottom
					// reference point, which is then reset to (−B/2, −H/2, 0). For example, B 0.4,
					// H 0.6 and reference (0,0,0) shift the bars by (0.2, 0.3, 0) and leave the
					// reference at (−0.2, −0.3, 0).
					TransformDbl shift = new TransformDbl();
					shift.Origin = new double[3] {
						0.5 * extension.GetExtensionData().Geometry.B + extension.GetExtensionData().Geometry.BottomRefPt[0],
						0.5 * extension.GetExtensionData().Geometry.H + extension.GetExtensionData().Geometry.BottomRefPt[1],
							0};

					extension.GetExtensionData().AddedBars.Transform(shift);
					extension.GetExtensionData().SecondaryReinf.Transform(shift);
					
					extension.GetExtensionData().Geometry.BottomRefPt[0] = -0.5 * extension.GetExtensionData().Geometry.B;
					extension.GetExtensionData().Geometry.BottomRefPt[1] = -0.5 * extension.GetExtensionData().Geometry.H;
					extension.GetExtensionData().Geometry.BottomRefPt[2] = 0;
					
					// Marks the data as coming from RSA; the Collect methods include secondary
					// bars and stirrups for any source other than RST.
					extension.GetExtensionData().SourceProgram = eSourceProgram.RSA;
					
					RobotOM.IRConcrColumn robotColumn = (RobotOM.IRConcrColumn)column;
					// Parameters are saved to the host under the column's UniqueId, which needs
					// the same object to cast to IRConcrColumn.
					extension.Robot.Parameters.SaveToHost(robotColumn.UniqueId, DataOperationType.Data);

					
					if (!reinfConfigIsSet)
						extension.System.SystemBase.Tools.Prograss.Step();
					
				}
			}
			
			// Clears the local reference to the column before returning.
			column = null;
			
			return true;
		}
		
		
		/// <summary>
		/// Collects the diameters of the column's rebars.
		/// </summary>
		/// <returns>Returns a sorted set of diameters.</returns>
		List<double> GetRebarDiameters()
		{
			List<double> diams = new List<double>();
			
			// Managed rebars are read only when ExistingRebars is non-empty, so no existing rebars
			// means an empty list. Duplicates are skipped by exact double equality, and the result
			// is sorted ascending; e.g. 16, 12, 16, 20 gives 12, 16, 20.
			if (this.ExistingRebars.Count > 0)
			{
				//collects rebars
				double d;
				foreach (Rebar rebar in this.ExistingRebars)
				{
					d = this.BarCatalog.GetBarDiameter(REXGeomUtility.GetRebarBarType(rebar, this.ActiveDocument));
					
					if (!diams.Contains(d))
						diams.Add(d);
				}
				
				//collects managed rebars
				double d2;
				foreach (Rebar rebar2 in this.ManagedRebars)
				{
					d2 = this.BarCatalog.GetBarDiameter(REXGeomUtility.GetRebarBarType(rebar2, this.ActiveDocument));
					
					if (!diams.Contains(d2))
						diams.Add(d2);
				}
				
				//sorting
				diams.Sort();
			}
			
			return diams;
		}
		
		/// <summary>
		/// Collects suitable bars from Revit model.
		/// Additionaly fills the string list with descriptions.
		/// </summary>
		/// <returns>Set array with ID of RebarBarType</returns>
		List<int> CollectNonParallelBarTypeIds(List<string> descriptions)
		{
			// Each id added below is paired with a description appended at the same time, so ids
			// and descriptions line up by index.
			List<int> IDs = new List<int>();
			ColumnReinforcementData data = ((ColumnReinforcementExtension)(ThisExtension)).GetExtensionData();
			
			if (descriptions == null)
				descriptions = new List<string>();
			else
				descriptions.Clear();
			
			if (data.AddedBars.Bars().Count > 0)
			{
				// Only the first main bar decides the main type; the other entries are not
				// inspected.
				PointPattern mainPattern = data.AddedBars.Bars()[0].GetShapeData();

				RebarBarType barType = null;
				
				// For extended data, a shape name from the radius and label goes into
				// BuildTypeName. If no type has that name, the BuildAlternateTypeName order is
				// tried. Otherwise the type is found by radius and label. A type found by neither
				// adds nothing.
				if (data.IsExtended())
				{
					string d0 = this.FindShapeNameByLength(mainPattern.Radius, mainPattern.Label);
					string d1 = this.BuildTypeName(d0, mainPattern.Label);
					
					barType = this.FindBarTypeByName(d1);
					
					if (barType == null)
					{
						d1 = this.BuildAlternateTypeName(d0, mainPattern.Label);
						barType = this.FindBarTypeByName(d1);
					}
				}
				else
					barType = this.FindBarTypeByDiameter(mainPattern.Radius, mainPattern.Label);
				
				if (barType != null)
				{
					int idInt = barType.Id.IntegerValue;
					IDs.Add(idInt);
					descriptions.Add(REX.DReinfColumn.Resources.Strings.Texts.RebarDescMainBar());
				}
			}
			
			if (data.AddedBars.ExtraBars().Count > 0)
			{
				PointPattern additionalPattern = data.AddedBars.ExtraBars()[0].GetShapeData();
				
				RebarBarType barType = null;
				
				if (data.IsExtended())
				{
					string d0 = this.FindShapeNameByLength(additionalPattern.Radius, additionalPattern.Label);
					string d1 = this.BuildTypeName(d0, additionalPattern.Label);
					barType = this.FindBarTypeByName(d1);
					
					if (barType == null)
					{
						d1 = this.BuildAlternateTypeName(d0, additionalPattern.Label);
						barType = this.FindBarTypeByName(d1);
					}
				}
				else
					barType = this.FindBarTypeByDiameter(additionalPattern.Radius, additionalPattern.Label);
				
				if (barType != null)
				{
					int idInt = barType.Id.IntegerValue;
					IDs.Add(idInt);
					descriptions.Add(REX.DReinfColumn.Resources.Strings.Texts.RebarDescAddBar());
				}
			}

			
			// Secondary bars are skipped for RST data; otherwise every bar is looked up, so
			// repeated types give repeated ids.
			if ((data.SourceProgram != eSourceProgram.RST) && (data.SecondaryReinf.Bars().Count > 0))
			{
				for(int i = 0; i < data.SecondaryReinf.Bars().Count; i++)
				{
					PointPattern pattern = data.SecondaryReinf.Bars()[i].GetShapeData();
					RebarBarType barType = null;
					if (data.IsExtended())
					{
						string d0 = this.FindShapeNameByLength(pattern.Radius, pattern.Label);
						string d1 = this.BuildTypeName(d0, pattern.Label);
						barType = this.FindBarTypeByName(d1);
						
						if (barType == null)
						{
							d1 = this.BuildAlternateTypeName(d0, pattern.Label);
							barType = this.FindBarTypeByName(d1);
						}
					}
					else
						barType = this.FindBarTypeByDiameter(pattern.Radius, pattern.Label);
					
					if (barType != null)
					{
						int idInt = barType.Id.IntegerValue;
						IDs.Add(idInt);
						descriptions.Add(REX.DReinfColumn.Resources.Strings.Texts.RebarDescArbitBar());
					}
				}
			}
			
			if (this.ManagedRebars.Count > 0)
			{
				REXElement element = this.ColumnModel.GetFirstEntryElement();
				
				// The catalog's converter is reused when it has one; otherwise a new one is built
				// from commandData.
				RVTFamilyConverter converter = this.BarCatalog.GetFamilyConverter();
				if (converter == null)
					converter = new RVTFamilyConverter(this.commandData, true);
				
				//element Z-axis, absolute components
				double[] projectOrientation =
					new double[3] 
					{   
						Math.Abs(element.rvtTransform.BasisZ[0]),
						Math.Abs(element.rvtTransform.BasisZ[1]),
						Math.Abs(element.rvtTransform.BasisZ[2])	};

				REXxyz contourVector, contourVectorBuffer;
				double scalarValue;
				int localIdInt;
				
				double[] collumnOrientation;
				
				foreach (Rebar rebar in this.ManagedRebars)
				{
					converter.GetRebarContour(rebar, out contourVector, out scalarValue, out localIdInt, out contourVectorBuffer);
					
					collumnOrientation = new double[3] {
						Math.Abs(contourVector.x),
						Math.Abs(contourVector.y),
						Math.Abs(contourVector.z) };
					
					// Absolute components make the test ignore direction sign. A contour of
					// (0,0,−1) against a Z axis of (0,0,1) is at distance 0 and is skipped, while
					// (1,0,0) is at about 1.41 and its type id is added.
					if (REXGeomUtilityBase.GetLength(
					    	REXGeomUtilityBase.SubXYZ(
					    		REXGeomUtilityBase.UnitVector(collumnOrientation),
					    		REXGeomUtilityBase.UnitVector(projectOrientation))) > 0.01)
					{					
						localIdInt = rebar.GetTypeId().IntegerValue;
						IDs.Add(localIdInt);
						descriptions.Add(REX.DReinfColumn.Resources.Strings.Texts.RebarDescArbitBar());
					}
				}
			}
			
			return IDs;
		}
		
		/// <summary>
		/// Works like CollectNonParallelBarTypeIds but for transverse bars: the first main stirrup,
		/// secondary stirrups unless the source is RST, and managed rebars whose direction lies
		/// within 0.01 of the element Z axis. Lookups use GeometryState.OriginX where bar lookups
		/// use Radius.
		/// </summary>
		List<int> CollectParallelBarTypeIds(List<string> descriptions)
		{
			List<int> IDs = new List<int>();
			ColumnReinforcementData data = ((ColumnReinforcementExtension)(ThisExtension)).GetExtensionData();
			
			if (descriptions == null)
				descriptions = new List<string>();
			else
				descriptions.Clear();
			
			if (data.AddedBars.Stirrups().Count > 0)
			{
				GeometryState stirrupGeometry = data.AddedBars.Stirrups()[0].GetGeometryState();
				
				RebarBarType barType = null;
				
				if (data.IsExtended())
				{
					string d0 = this.FindShapeNameByLength(stirrupGeometry.OriginX, stirrupGeometry.Label);
					string d1 = this.BuildTypeName(d0, stirrupGeometry.Label);
					
					barType = this.FindBarTypeByName(d1);
					
					if (barType == null)
					{
						d1 = this.BuildAlternateTypeName(d0, stirrupGeometry.Label);
						barType = this.FindBarTypeByName(d1);
					}
				}
				else
					barType = this.FindBarTypeByDiameter(stirrupGeometry.OriginX, stirrupGeometry.Label);
				
				if (barType != null)
				{
					int idInt = barType.Id.IntegerValue;
					IDs.Add(idInt);
					descriptions.Add(REX.DReinfColumn.Resources.Strings.Texts.RebarDescStirrups());
				}
			}


			
			if ((data.SourceProgram != eSourceProgram.RST) && (data.SecondaryReinf.Stirrups().Count > 0))
			{
				for(int i = 0; i < data.SecondaryReinf.Stirrups().Count; i++)
				{
					GeometryState geometry = data.SecondaryReinf.Stirrups()[i].GetGeometryState();
					
					RebarBarType barType = null;
					
					if (data.IsExtended())
					{
						string d0 = this.FindShapeNameByLength(geometry.OriginX, geometry.Label);
						string d1 = this.BuildTypeName(d0, geometry.Label);
						barType = this.FindBarTypeByName(d1);

						if (barType == null)
						{
							d1 = this.BuildAlternateTypeName(d0, geometry.Label);
							barType = this.FindBarTypeByName(d1);
						}
					}
					else
						barType = this.FindBarTypeByDiameter(geometry.OriginX, geometry.Label);
					
					if (barType != null)
					{
						int idInt = barType.Id.IntegerValue;
						IDs.Add(idInt);
						descriptions.Add(REX.DReinfColumn.Resources.Strings.Texts.RebarDescArbitStir());
					}
				}
			}
			
			if (this.ManagedRebars.Count > 0)
			{
				REXElement element = this.ColumnModel.GetFirstEntryElement();
				RVTFamilyConverter converter = this.BarCatalog.GetFamilyConverter();
				if (converter == null)
					converter = new RVTFamilyConverter(this.commandData, true);
				
				//element Z-axis, absolute components
				double[] projectOrientation =
					new double[3] 
					{   
						Math.Abs(element.rvtTransform.BasisZ[0]),
						Math.Abs(element.rvtTransform.BasisZ[1]),
						Math.Abs(element.rvtTransform.BasisZ[2])	};

				REXxyz contourVector, contourVectorBuffer;
				double scalarValue;
				int localIdInt;
				
				double[] collumnOrientation;
				
				foreach (Rebar rebar in this.ManagedRebars)
				{
					converter.GetRebarContour(rebar, out contourVector, out scalarValue, out localIdInt, out contourVectorBuffer);
					
					collumnOrientation = new double[3] {
						Math.Abs(contourVector.x),
						Math.Abs(contourVector.y),
						Math.Abs(contourVector.z) };
					
					// This strict < 0.01 test and the strict > 0.01 test in the non-parallel
					// method both exclude exactly 0.01, so a rebar at that distance appears in
					// neither list.
					if (REXGeomUtilityBase.GetLength(
					    	REXGeomUtilityBase.SubXYZ(
					    		REXGeomUtilityBase.UnitVector(collumnOrientation),
					    		REXGeomUtilityBase.UnitVector(projectOrientation)))
					    < 0.01)
					{
						localIdInt = rebar.GetTypeId().IntegerValue;
						IDs.Add(localIdInt);
						descriptions.Add(REX.DReinfColumn.Resources.Strings.Texts.RebarDescArbitStir());
					}
				}
			}
			
			return IDs;
		}
				
		/// <summary>
		/// Drops the first four characters of the database name when it is longer than four, then
		/// joins shape, label and the rest with hyphens; e.g. "DB01XYZ" gives "shape-label-XYZ". A
		/// name of four or fewer characters is kept whole.
		/// </summary>
		string BuildTypeName(string shapeName, string label)
		{
			string dbName = ((RebarContentGenerator)(this.BarCatalog)).DatabaseName;
			
			if (dbName.Length > 4)
				dbName = dbName.Substring(4);

			return REXGeomUtilityBase.ConnectString(shapeName, "-", label, "-", dbName);
		}
		
		/// <summary>
		/// Used as the fallback lookup: the full database name comes first and the shape name last,
		/// e.g. "DB01XYZ-label-shape".
		/// </summary>
		string BuildAlternateTypeName(string shapeName, string label)
		{
			string dbName = ((RebarContentGenerator)(this.BarCatalog)).DatabaseName;
			
			return REXGeomUtilityBase.ConnectString(dbName, "-", label, "-", shapeName);
		}
		
		#endregion
	}
}
