/*
 * Helper members of the column rebar export extension. They look up hooks and bar types in
 * BarCatalog and build display and cover names. They copy layout rows into point and geometry
 * records, rebuild the stored reinforcement data for the selected columns, and check the
 * selection. They also reshape bar point lists and delete or save rebar and host parameters.
 * ValidateAndBuildRebar fills ColumnModel through AcceptElement, and most later methods loop over
 * its entries. The ExistingRebars, PendingRebars and HostedElements lists and the rebarEnumerator
 * field are shared by the delete, count and parameter-state methods. DeleteHostedRebars assigns
 * rebarEnumerator, and ProcessParameterStates resets and walks it.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows.Forms;

using Autodesk.REX.Common;

using REX.Common;
using REX.Common.Geometry;
using REX.Common.Revit.Geometry;
using REX.Common.Revit.Concrete;
using REX.DReinfColumn;
using REX.DReinfColumn.Resources.Strings;
using RCAD = Rcad.Common;

using RRC = REX.Reinforcement.ReinfAreas;
using ParameterState = REX.Common.REXParameter.ParameterState;
using DataOperationType = REX.Common.REXSystem.DataOperationType;

using RDB = Autodesk.Revit.DB;
using RDStructure = Autodesk.Revit.DB.Structure;

using App.Dialogs;
using App.Levels;
using PlainUnitModel;
using ParameterValues;
using ReinforcedColumn;
using GeometryModel;
using RebarGeometry;
using RebarData;
using ColumnReinforcement.Calculation;

namespace RebarExport
{
	internal partial class ColumnRebarExtension : REXExtensionObject, IDialogHandler
	{
		/// <summary>
		/// Scans BarCatalog.HookAngles in order and returns the first hook whose angle matches, or
		/// null when none does.
		/// </summary>
		private RebarHook FindHookByAngle(int angle)
		{
			ReadOnlyCollection<RebarHook> readOnlyCollection = BarCatalog.HookAngles;
			foreach (RebarHook rebarHook in readOnlyCollection)
			{
				// GetAngle is in radians; times RadiansToDegrees (180/pi) it is compared in degrees
				// against the absolute requested angle, and -90 matches the same hook as 90. The
				// first hook within 0.0001 degree wins.
				if (Math.Abs(rebarHook.GetAngle() * Geometry.AngleMath.RadiansToDegrees - Math.Abs((double)angle)) < 0.0001)
				{
					return rebarHook;
				}
			}
			return null;
		}

		/// <summary>
		/// Makes two passes over the catalog bar types, with diameters matched within 0.001. The
		/// first pass returns a type whose steel material has exactly the given name. If none has
		/// it, the second pass returns the first type of that diameter whatever its material. The
		/// result is null only when no diameter matches.
		/// </summary>
		private RDStructure.RebarBarType FindBarTypeByDiameter(double diameter, string materialName)
		{
			ReadOnlyCollection<RDStructure.RebarBarType> readOnlyCollection = BarCatalog.BarTypes;
			foreach (RDStructure.RebarBarType rebarBarType in readOnlyCollection)
			{
				if (Math.Abs(BarCatalog.GetBarDiameter(rebarBarType) - diameter) < 0.001)
				{
					RDB.MaterialSteel materialSteel = BarCatalog.GetBarMaterial(rebarBarType);
					if (materialSteel != null && materialSteel.Name == materialName)
					{
						return rebarBarType;
					}
				}
			}
			// Fallback pass: material is ignored here.
			foreach (RDStructure.RebarBarType rebarBarType2 in readOnlyCollection)
			{
				if (Math.Abs(BarCatalog.GetBarDiameter(rebarBarType2) - diameter) < 0.001)
				{
					return rebarBarType2;
				}
			}
			return null;
		}

		/// <summary>
		/// Matches the exact type name in the catalog first, then in every bar type of the active
		/// document, skipping null entries. Returns null when neither source holds the name.
		/// </summary>
		private RDStructure.RebarBarType FindBarTypeByName(string barTypeName)
		{
			ReadOnlyCollection<RDStructure.RebarBarType> readOnlyCollection = BarCatalog.BarTypes;
			if (readOnlyCollection.Count > 0)
			{
				foreach (RDStructure.RebarBarType rebarBarType in readOnlyCollection)
				{
					if (rebarBarType.Name == barTypeName)
					{
						return rebarBarType;
					}
				}
			}
			// Reached when the catalog is empty or has no type with this name.
			RDStructure.RebarBarTypeSet rebarBarTypes = this.ActiveDocument.RebarBarTypes;
			foreach (RDStructure.RebarBarType rebarBarType2 in rebarBarTypes)
			{
				if (rebarBarType2 != null)
				{
					string name = rebarBarType2.Name;
					if (name == barTypeName)
					{
						return rebarBarType2;
					}
				}
			}
			return null;
		}

		/// <summary>
		/// Joins the hook label, a separator, the angle as text and a degree suffix through
		/// ConnectString.
		/// </summary>
		private string BuildAngleDescription(int angle)
		{
			string[] value =
			{
				Texts.NameHook(),
				" - ",
				angle.ToString(),
				" deg."
			};
			return REXGeomUtilityBase.ConnectString(value);
		}

		private string FormatNumber(int number)
		{
			return number.ToString();
		}

		/// <summary>
		/// Turns a cover length into a name such as "REX_Cover_35". In SI units the value is
		/// multiplied by 1000, so 0.035 gives 35. Other unit systems scale by 100 / LengthScale.
		/// </summary>
		private string BuildCoverName(double cover)
		{
			if (ThisExtension.ThisApplication.Context2.Engine.Units.UnitsSystem == REXUnitsSystemType.rst_usSI)
			{
				cover *= 1000.0;
			}
			else
			{
				cover *= 100.0 / ColumnReinforcementData.LengthScale;
			}
			// The int cast truncates toward zero, so 35.9 becomes 35 and the name never carries a
			// fraction.
			cover = (double)((int)cover);
			return "REX_Cover_" + cover.ToString();
		}

		/// <summary>
		/// Copies the layout segment chosen by pattern.Variant into the pattern. Variant must lie
		/// in 0..Index-1, so an Index of 0 rejects every variant and the method returns false with
		/// the pattern unchanged.
		/// </summary>
		private bool ApplyHookRowData(ref PointPattern pattern, BarLayout layout)
		{
			if (pattern.Variant < 0 || pattern.Variant > layout.Index - 1)
			{
				return false;
			}
			// Field mapping: Tolerance goes to Width, LowerBound to Radius and UpperBound to
			// WebThickness.
			ParameterRecord record = layout.Segments[pattern.Variant];
			pattern.Width = record.Tolerance;
			pattern.Radius = record.LowerBound;
			pattern.WebThickness = record.UpperBound;
			RDStructure.RebarHookType rebarHookType = record.CurrentValue as RDStructure.RebarHookType;
			// Each end angle is the hook type's multiplier times LowerBound. A multiplier of 12
			// with LowerBound 0.02 gives 0.24; CurrentValue feeds the start and LimitValue the
			// end.
			double multiplier = BarCatalog.GetHookMultiplier(rebarHookType);
			pattern.StartAngle = multiplier * record.LowerBound;
			RDStructure.RebarHookType rebarHookType2 = record.LimitValue as RDStructure.RebarHookType;
			multiplier = BarCatalog.GetHookMultiplier(rebarHookType2);
			pattern.EndAngle = multiplier * record.LowerBound;
			return true;
		}

		/// <summary>
		/// Same row copy as ApplyHookRowData, but into a GeometryState: Kind selects the row, and
		/// the fields land in OriginY, OriginX, OriginZ, MinParameter and MaxParameter.
		/// </summary>
		private bool ApplyHookRowDataCompact(ref GeometryState state, BarLayout layout)
		{
			if (state.Kind < 0 || state.Kind > layout.Index - 1)
			{
				return false;
			}
			ParameterRecord record = layout.Segments[state.Kind];
			state.OriginY = record.Tolerance;
			state.OriginX = record.LowerBound;
			state.OriginZ = record.UpperBound;
			RDStructure.RebarHookType rebarHookType = record.CurrentValue as RDStructure.RebarHookType;
			double multiplier = BarCatalog.GetHookMultiplier(rebarHookType);
			state.MinParameter = multiplier * record.LowerBound;
			RDStructure.RebarHookType rebarHookType2 = record.LimitValue as RDStructure.RebarHookType;
			multiplier = BarCatalog.GetHookMultiplier(rebarHookType2);
			state.MaxParameter = multiplier * record.LowerBound;
			return true;
		}

		/// <summary>
		/// Like ApplyHookRowData, except the row's CurrentValue and LimitValue hold RebarHook
		/// objects. Their GetLengthFactor, not a hook-type multiplier, scales LowerBound into the
		/// start and end values.
		/// </summary>
		private bool ApplyShapeRowData(ref PointPattern pattern, BarLayout layout)
		{
			if (pattern.Variant < 0 || pattern.Variant > layout.Index - 1)
			{
				return false;
			}
			ParameterRecord record = layout.Segments[pattern.Variant];
			pattern.Width = record.Tolerance;
			pattern.Radius = record.LowerBound;
			pattern.WebThickness = record.UpperBound;
			RebarHook rebarHook = record.CurrentValue as RebarHook;
			pattern.StartAngle = rebarHook.GetLengthFactor() * record.LowerBound;
			RebarHook rebarHook2 = record.LimitValue as RebarHook;
			pattern.EndAngle = rebarHook2.GetLengthFactor() * record.LowerBound;
			return true;
		}

		/// <summary>
		/// GeometryState version of ApplyShapeRowData, with the same index check and field mapping
		/// as ApplyHookRowDataCompact.
		/// </summary>
		private bool ApplyShapeRowDataCompact(ref GeometryState state, BarLayout layout)
		{
			if (state.Kind < 0 || state.Kind > layout.Index - 1)
			{
				return false;
			}
			ParameterRecord record = layout.Segments[state.Kind];
			state.OriginY = record.Tolerance;
			state.OriginX = record.LowerBound;
			state.OriginZ = record.UpperBound;
			RebarHook rebarHook = record.CurrentValue as RebarHook;
			state.MinParameter = rebarHook.GetLengthFactor() * record.LowerBound;
			RebarHook rebarHook2 = record.LimitValue as RebarHook;
			state.MaxParameter = rebarHook2.GetLengthFactor() * record.LowerBound;
			return true;
		}

		/// <summary>
		/// Takes the boundary box of the stored section and overwrites its sixth entry with the
		/// stored column height.
		/// </summary>
		private double[] GetBoundingBox()
		{
			ColumnReinforcementExtension extension = (ColumnReinforcementExtension)ThisExtension;
			double[] boundaryBox = REXGeomUtilityBase.GetBoundaryBox(extension.GetExtensionData().Geometry.Section);
			boundaryBox[5] = extension.GetExtensionData().Geometry.Height;
			return boundaryBox;
		}

		/// <summary>
		/// Rebuilds the extension data for the current selection. It resets stale state, reloads or
		/// fills the reinforcement data, and replaces TopBarSet with a summary of the selected
		/// columns. It then validates every data block and pulls reinforcement areas from the host
		/// columns.
		/// </summary>
		private void RefreshRebarModel(ColumnReinforcementData data)
		{
			// Data is reset when the geometry no longer matches the selected column, or when
			// defaults were never applied.
			if (!this.EnsureGeometryValid(data) || !data.DefaultsApplied)
			{
				data.ResetState();
			}
			// Extended data is restored from what is stored; otherwise the lists are filled from
			// scratch.
			if (data.IsExtended())
			{
				this.RestoreReinforcementData();
			}
			else
			{
				this.PopulateReinforcementData();
			}
			// The new section keeps everything from the old TopBarSet and then takes fresh values
			// from ColumnModel, which must already hold the accepted columns.
			ColumnReinforcementData.ExtendedSection extendedSection = new ColumnReinforcementData.ExtendedSection();
			extendedSection.CopyFrom(data.TopBarSet);
			extendedSection.EntryCount = this.ColumnModel.GetEntryCount();
			extendedSection.CommonValue = this.ColumnModel.GetCommonValue();
			extendedSection.CommonSecondaryValue = this.ColumnModel.GetCommonSecondaryValue();
			extendedSection.FamilyName = this.ColumnModel.GetFamilyName();
			extendedSection.InstanceName = this.ColumnModel.GetInstanceName();
			extendedSection.CommonLabel = this.ColumnModel.GetCommonLabel();
			extendedSection.CommonSecondaryLabel = this.ColumnModel.GetCommonSecondaryLabel();
			extendedSection.SameLabels = this.ColumnModel.AllSameLabels();
			extendedSection.SameDimensions = this.ColumnModel.AllSameDimensions();
			extendedSection.ElevationValue = this.ColumnModel.GetElevationValue(this.ColumnModel.GetFirstEntryElement());
			extendedSection.LevelElevation = this.ColumnModel.GetLevelElevation(this.ColumnModel.GetFirstEntryElement());
			// Top elevation is the base plus the common value: an elevation of 3.0 with a common
			// value of 4.5 gives 7.5. The level elevation is derived the same way from the
			// secondary value.
			extendedSection.TopElevation = extendedSection.ElevationValue + extendedSection.CommonValue;
			extendedSection.TopLevelElevation = extendedSection.LevelElevation + extendedSection.CommonSecondaryValue;
			extendedSection.SetSymbolCache(this.ModelView.GetSymbolCache());
			data.TopBarSet = extendedSection;
			// The blocks resolve their bars and hooks against the lists filled above, keeping the
			// values loaded (a template, the column's stored data) or set as defaults; fresh data
			// was reset at the top.
			data.StateBlock.Validate();
			data.SectionParams.Validate();
			data.BarLayout.Validate();
			data.AreaList.Validate();
			data.MountingList.Validate();
			// Results tables are loaded only when the data did not come from RST and secondary
			// reinforcement is switched on.
			if (data.SourceProgram != eSourceProgram.RST && data.SecondaryReinf.IsEnabled())
			{
				data.LoadResultsTables(Texts.StandardBar(), Texts.StirrupTie());
			}
			// Areas read from a host column set the extension to suppressed; the areas layout flag
			// is set in every case.
			if (this.LoadReinforcementAreas(data))
			{
				((ColumnReinforcementExtension)ThisExtension).SetSuppressed(true);
			}
			((ColumnReinforcementExtension)ThisExtension).SetReinfAreasLayout(true);
		}

		/// <summary>
		/// Compares the stored geometry with one built from the current column and always leaves
		/// the freshly built geometry in data. It returns true only when the stored data still
		/// fits. Unsupported geometry returns false at once, without replacing anything.
		/// </summary>
		private bool EnsureGeometryValid(ColumnReinforcementData data)
		{
			if (!data.Geometry.IsFullSupportedGeom())
			{
				return false;
			}
			DataGeometry dataGeometry = this.BuildDataGeometry();
			// A positive section type with near-zero sizes is accepted only when its section type
			// equals the rebuilt one.
			if (data.Geometry.SectType > 0 && data.Geometry.B < 1E-05 && data.Geometry.B < 1E-05 && data.Geometry.Rad < 1E-05)
			{
				if (data.Geometry.SectType == dataGeometry.SectType)
				{
					data.Geometry = dataGeometry;
					return true;
				}
				data.Geometry = dataGeometry;
				return false;
			}
			else
			{
				// RealElemHeight is zeroed on the stored geometry before it is compared with the
				// rebuilt one.
				data.Geometry.RealElemHeight = 0.0;
				if (dataGeometry == data.Geometry)
				{
					// On a match, the stored bottom reference point is copied aside and written
					// back over the rebuilt geometry's, so that point survives the swap.
					double[] array = new double[data.Geometry.BottomRefPt.GetLength(0)];
					data.Geometry.BottomRefPt.CopyTo(array, 0);
					data.Geometry = dataGeometry;
					data.Geometry.BottomRefPt = new double[array.GetLength(0)];
					array.CopyTo(data.Geometry.BottomRefPt, 0);
					return true;
				}
				data.Geometry = dataGeometry;
				return false;
			}
		}

		/// <summary>
		/// Only section types 2 and 7 read areas from the host. Every column whose areas load
		/// clears AreaList first, so the last column that loads decides the list. Returns true if
		/// any column loaded areas.
		/// </summary>
		private bool LoadReinforcementAreas(ColumnReinforcementData data)
		{
			bool result = false;
			for (int i = 0; i < this.ColumnModel.GetEntryCount(); i++)
			{
				if (2 == data.Geometry.SectType || 7 == data.Geometry.SectType)
				{
					RRC.REXReinfAreaColumn rexreinfAreaColumn = new RRC.REXReinfAreaColumn(this.commandData.Application.Application);
					if (rexreinfAreaColumn.LoadFromHost(this.ColumnModel.GetFamilyInstance(i)))
					{
						data.AreaList.Areas.Clear();
						foreach (RRC.CalculationPoints.ReinfArea item in rexreinfAreaColumn.ReinfAreasList)
						{
							data.AreaList.Areas.Add(item);
						}
						result = true;
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Checks the selection and fills ColumnModel, reporting the first blocking problem as an
		/// error and returning false. A single slanted column stops the whole run. Columns that
		/// fail HasConcreteMaterial are skipped, not rejected.
		/// </summary>
		private bool ValidateAndBuildRebar(string sourceName)
		{
			if (this.selectedElements.Size == 0)
			{
				((ColumnReinforcementExtension)ThisExtension).ReportError(Texts.ErrorSelect(), REXErrorLevel.rst_el_Error);
				return false;
			}
			List<RDB.FamilyInstance> list = this.GetHostColumns();
			if (list.Count == 0)
			{
				((ColumnReinforcementExtension)ThisExtension).ReportError(Texts.ErrorSelectType(), REXErrorLevel.rst_el_Error);
				return false;
			}
			for (int i = 0; i <= list.Count - 1; i++)
			{
				if (list[i].IsSlantedColumn)
				{
					((ColumnReinforcementExtension)ThisExtension).ReportError(Texts.ErrorSlantedColumn(), REXErrorLevel.rst_el_Error);
					return false;
				}
				if (this.HasConcreteMaterial(list[i]))
				{
					this.ColumnModel.AcceptElement(list[i]);
				}
			}
			// The "Robot" source validates with all three level flags and always loads bar types.
			// Because of the &&, LoadBarTypes is skipped when the model check fails. Problems and
			// catalog errors are reported even when the result is true.
			if (sourceName == "Robot")
			{
				LevelFlags levelFlags = LevelFlags.Low | LevelFlags.Medium | LevelFlags.High;
				if (this.ColumnModel.GetEntryCount() == 0)
				{
					((ColumnReinforcementExtension)ThisExtension).ReportError(Texts.ErrorElement(), REXErrorLevel.rst_el_Error);
					return false;
				}
				bool flag = this.ColumnModel.Validate(true, levelFlags) && BarCatalog.LoadBarTypes();
				((ColumnReinforcementExtension)ThisExtension).SetHasSecondaryBars(this.ModelView.ValidateMountingParts());
				((ColumnReinforcementExtension)ThisExtension).ReportErrors(this.ColumnModel.GetProblems());
				((ColumnReinforcementExtension)ThisExtension).ReportErrors(BarCatalog.Errors);
				return flag;
			}
			else
			{
				// Other sources validate with no level flags. Extended data re-initializes the
				// catalog instead of loading bar types, and both run before the model check.
				LevelFlags levelFlags2 = LevelFlags.None;
				if (this.ColumnModel.GetEntryCount() == 0)
				{
					((ColumnReinforcementExtension)ThisExtension).ReportError(Texts.ErrorElement(), REXErrorLevel.rst_el_Error);
					return false;
				}
				bool typesLoaded = false;
				if (((ColumnReinforcementExtension)ThisExtension).GetExtensionData().IsExtended())
				{
					typesLoaded = BarCatalog.Initialize(false);
				}
				else
				{
					typesLoaded = BarCatalog.LoadBarTypes();
				}
				bool valid = this.ColumnModel.Validate(false, levelFlags2) && typesLoaded;
				((ColumnReinforcementExtension)ThisExtension).SetHasSecondaryBars(this.ModelView.ValidateMountingParts());
				((ColumnReinforcementExtension)ThisExtension).ReportErrors(this.ColumnModel.GetProblems());
				((ColumnReinforcementExtension)ThisExtension).ReportErrors(BarCatalog.Errors);
				return valid;
			}
		}

		/// <summary>
		/// Walks a flat x,y,z list as a chain of segments, point k to point k+1. Each end point is
		/// moved along its segment so the clear length (distance minus bar diameter) exceeds the
		/// bar type's minimum. The moved point is written back and becomes the next segment's
		/// start.
		/// </summary>
		private void AdjustBarPoints(ref double[] points, RDStructure.RebarBarType barType)
		{
			double diameter = BarCatalog.GetBarDiameter(barType);
			double minLength = BarCatalog.GetMinimumSegmentLength(barType);
			double[] sPoint = new double[3];
			double[] ePoint = new double[3];
			int lowerBound;
			// The index steps by one point per pass: i ends at start+2, lowerBound is i-3, and the
			// next i is start+3. With 9 values (3 points) this handles segments 0-1 and 1-2, then
			// stops at i = 6.
			for (int i = points.GetLowerBound(0); i < points.GetUpperBound(0) - 2; i = lowerBound + 4)
			{
				sPoint[0] = points[i];
				i++;
				sPoint[1] = points[i];
				i++;
				sPoint[2] = points[i];
				ePoint[0] = points[i + 1];
				ePoint[1] = points[i + 2];
				ePoint[2] = points[i + 3];
				double[] direction = REXGeomUtilityBase.UnitVector(REXGeomUtilityBase.SubXYZ(ePoint, sPoint));
				double length = REXGeomUtilityBase.GetLength(sPoint, ePoint) - diameter;
				// A clear length at or below the minimum is raised to 1.25 times the minimum. With
				// diameter 0.02, minimum 0.1 and distance 0.1, the clear length 0.08 becomes
				// 0.125, so the end is placed 0.145 from the start. Longer segments keep their
				// length.
				if (length < minLength || Math.Abs(length - minLength) < 0.0001)
				{
					length = minLength * 1.25;
				}
				length += diameter;
				direction = REXGeomUtilityBase.MultiplyVector(direction, length);
				ePoint = REXGeomUtilityBase.AddXYZ(sPoint, direction);
				points[i + 1] = ePoint[0];
				points[i + 2] = ePoint[1];
				points[i + 3] = ePoint[2];
				lowerBound = i - 3;
			}
		}

		/// <summary>
		/// Needs at least three points (9 values, since Length/3 is integer division). It uses only
		/// the first three, with the second as the corner. It combines the unit vectors toward the
		/// first and third points and normalizes the result. With fewer points it returns false and
		/// leaves normal unchanged.
		/// </summary>
		private bool ComputePlaneNormal(double[] points, ref double[] normal)
		{
			int pointCount = points.Length / 3;
			if (pointCount > 2)
			{
				double[] first = new double[]
				{
					points[0],
					points[1],
					points[2]
				};
				double[] second = new double[]
				{
					points[3],
					points[4],
					points[5]
				};
				double[] third = new double[]
				{
					points[6],
					points[7],
					points[8]
				};
				double[] toFirst = REXGeomUtilityBase.SubXYZ(first, second);
				double[] toThird = REXGeomUtilityBase.SubXYZ(third, second);
				toFirst = REXGeomUtilityBase.UnitVector(toFirst);
				toThird = REXGeomUtilityBase.UnitVector(toThird);
				normal = REXGeomUtilityBase.MultiplyVector(toFirst, toThird);
				normal = REXGeomUtilityBase.UnitVector(normal);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Deletes the tracked existing and pending rebars and clears both lists. The progress bar
		/// is sized for those plus HostedElements, so DeleteQueuedElements can keep stepping the
		/// same bar afterwards.
		/// </summary>
		private void DeleteRebarElements(ColumnReinforcementExtension extension)
		{
			int total = this.CountRebarsToDelete() + this.CountElementsToDelete();
			if (total != 0 && this.ShowProgress)
			{
				extension.System.SystemBase.Tools.Prograss.Show(total);
				extension.System.SystemBase.Tools.Prograss.Header = Texts.ProgressHeader();
				extension.System.SystemBase.Tools.Prograss.Text = Texts.ProgressDelete();
				extension.System.SystemBase.Tools.Prograss.Steps = total;
			}
			for (int i = 0; i < this.ExistingRebars.Count; i++)
			{
				if (this.ShowProgress)
				{
					this.ThisExtension.System.SystemBase.Tools.Prograss.Step();
				}
				this.ActiveDocument.Delete(this.ExistingRebars[i]);
			}
			for (int j = 0; j < this.PendingRebars.Count; j++)
			{
				if (this.ShowProgress)
				{
					this.ThisExtension.System.SystemBase.Tools.Prograss.Step();
				}
				this.ActiveDocument.Delete(this.PendingRebars[j]);
			}
			this.ExistingRebars.Clear();
			this.PendingRebars.Clear();
		}

		/// <summary>
		/// Finds every Rebar in the active document whose host id equals one of the selected
		/// columns. It collects them all first and deletes them afterwards. RebarElements and
		/// rebarEnumerator are replaced here and left pointing at the full rebar collection.
		/// </summary>
		private void DeleteHostedRebars(ColumnReinforcementExtension extension)
		{
			List<RDStructure.Rebar> list = new List<RDStructure.Rebar>();
			this.RebarElements = REXGeomUtility.FilterElements(this.commandData.Application.ActiveUIDocument.Document, new Type[]
			{
				typeof(RDStructure.Rebar)
			});
			this.rebarEnumerator = this.RebarElements.GetEnumerator();
			this.rebarEnumerator.Reset();
			for (int i = 0; i < this.ColumnModel.GetEntryCount(); i++)
			{
				RDB.Element element = this.ColumnModel.GetFamilyInstance(i);
				// Reset for each column so the whole rebar collection is scanned again per host.
				this.rebarEnumerator.Reset();
				while (this.rebarEnumerator.MoveNext())
				{
					RDStructure.Rebar rebar = this.rebarEnumerator.Current as RDStructure.Rebar;
					if (rebar != null && rebar.Host.Id.IntegerValue == element.Id.IntegerValue)
					{
						list.Add(rebar);
					}
				}
			}
			int num = list.Count;
			if (num != 0 && this.ShowProgress)
			{
				extension.System.SystemBase.Tools.Prograss.Show(num);
				extension.System.SystemBase.Tools.Prograss.Header = Texts.ProgressHeader();
				extension.System.SystemBase.Tools.Prograss.Text = Texts.ProgressDelete();
				extension.System.SystemBase.Tools.Prograss.Steps = num;
			}
			foreach (RDStructure.Rebar element2 in list)
			{
				if (this.ShowProgress)
				{
					extension.System.SystemBase.Tools.Prograss.Step();
				}
				this.ActiveDocument.Delete(element2);
			}
		}

		/// <summary>
		/// Deletes and clears HostedElements, stepping a progress bar that this method never shows
		/// or sizes itself.
		/// </summary>
		private void DeleteQueuedElements(ColumnReinforcementExtension extension)
		{
			for (int i = 0; i < this.HostedElements.Count; i++)
			{
				if (this.ShowProgress)
				{
					this.ThisExtension.System.SystemBase.Tools.Prograss.Step();
				}
				this.ActiveDocument.Delete(this.HostedElements[i]);
			}
			this.HostedElements.Clear();
		}

		private int CountRebarsToDelete()
		{
			return this.ExistingRebars.Count + this.PendingRebars.Count;
		}

		private int CountElementsToDelete()
		{
			return this.HostedElements.Count;
		}

		/// <summary>
		/// For each column, it records the ids of catalog rebars hosted by that column and saves
		/// data to them. Every placed model element is then recorded, saved and linked to that
		/// column, and finally the column itself is saved. The start and end id lists are cleared
		/// per column, so after the loop they hold only the last column's ids.
		/// </summary>
		private void SaveRebarParameters(ColumnReinforcementExtension extension)
		{
			ColumnReinforcementData.ElementLists elementLists = extension.GetExtensionData().TopBarSet;
			ReadOnlyCollection<RDStructure.Rebar> readOnlyCollection = BarCatalog.Rebars;
			ReadOnlyCollection<RDB.Element> readOnlyCollection2 = this.ModelView.GetPlacedElements();
			for (int i = 0; i < this.ColumnModel.GetEntryCount(); i++)
			{
				RDB.Element element = this.ColumnModel.GetFamilyInstance(i);
				elementLists.ClearStartIndices();
				elementLists.ClearEndIndices();
				foreach (RDStructure.Rebar rebar in readOnlyCollection)
				{
					if (element.Id.IntegerValue == rebar.Host.Id.IntegerValue)
					{
						elementLists.AddStartIndex(rebar.Id.IntegerValue);
						extension.Revit.Parameters.SaveToHost(rebar, DataOperationType.Data, false);
					}
				}
				// Placed elements are not filtered by host, so each one is linked to every column
				// in turn.
				foreach (RDB.Element element2 in readOnlyCollection2)
				{
					elementLists.AddEndIndex(element2.Id.IntegerValue);
					extension.Revit.Parameters.SaveToHost(element2, DataOperationType.Data, true);
					extension.Revit.Parameters.SetHostId(element, element2);
				}
				extension.Revit.Parameters.SaveToHost(element);
			}
		}

		private void ClearHostParameters(ColumnReinforcementExtension extension)
		{
			for (int i = 0; i < this.ColumnModel.GetEntryCount(); i++)
			{
				extension.Revit.Parameters.ClearHost(this.ColumnModel.GetFamilyInstance(i));
			}
		}

		public void RemoveParametersFromHost(ColumnReinforcementExtension extension)
		{
			for (int i = 0; i < this.ColumnModel.GetEntryCount(); i++)
			{
				extension.Revit.Parameters.RemoveFromHost(this.ColumnModel.GetFamilyInstance(i));
			}
		}

		/// <summary>
		/// Discards the bool result of ProcessParameterStates.
		/// </summary>
		private void ApplyParameterStatesWithoutConfirm(ParameterState[] states)
		{
			ColumnReinforcementExtension extension = (ColumnReinforcementExtension)ThisExtension;
			ProcessParameterStates(states, extension);
		}

		/// <summary>
		/// Computes reinforcement areas for the current data. On the first call with extended data,
		/// it initializes the catalog and restores the data, and the IsDialogShown flag keeps this
		/// from repeating. The builders share the section, layout and bar arrays by ref, so each
		/// one sees what the previous one added.
		/// </summary>
		public void GetReinforcementAreas(out List<RRC.CalculationPoints.ReinfArea> areas)
		{
			ColumnReinforcementExtension extension = (ColumnReinforcementExtension)ThisExtension;
			SectionModels.SectionData sectionModel = default(SectionModels.SectionData);
			ColumnReinforcement.ColumnReinforcementBuilder calculator = new ColumnReinforcement.ColumnReinforcementBuilder();
			VectorMath.VectorOps vectorOps = new VectorMath.VectorOps();
			RCAD.RCAD_DB_Bar[] bars = null;
			BarLayout layout = default(BarLayout);
			if (extension.GetExtensionData().IsExtended() && !this.IsDialogShown)
			{
				BarCatalog.Initialize(false);
				this.RestoreReinforcementData();
				this.IsDialogShown = true;
			}
			Sections.SectionData section = default(Sections.SectionData);
			SetBaseParameters(ref section, extension);
			// Without added bars, sectionModel stays at its default value and is passed as is to
			// ComputeReinfAreas.
			if (extension.GetExtensionData().AddedBars.IsEnabled())
			{
				if (extension.GetExtensionData().IsExtended())
				{
					BuildColumnBars(ref section, ref layout, ref bars, extension);
					BuildBeamBars(ref section, ref layout, ref bars, extension);
					BuildSpanBars(ref section, ref layout, ref bars, extension);
				}
				else
				{
					BuildStirrups(ref section, ref layout, ref bars, extension);
					BuildHookedBars(ref section, ref layout, ref bars, extension);
					this.BuildCrossBars(ref section, ref layout, ref bars, extension);
				}
				sectionModel = calculator.Calculate(ref section, layout);
			}
			areas = calculator.ComputeReinfAreas(sectionModel, section, extension.GetExtensionData().AreaList.Areas, extension.GetExtensionData().GetRatio());
		}

		/// <summary>
		/// Both mount-parameter getters pass through to ModelView: this one reads instance
		/// parameters, the next reads symbol parameters.
		/// </summary>
		public List<MountParam> GetMountParams(string familyName, string typeName)
		{
			return this.ModelView.ReadInstanceParams(familyName, typeName);
		}

		public List<MountParam> GetMountParamsWithFilter(string familyName, string typeName)
		{
			return this.ModelView.ReadSymbolParams(familyName, typeName);
		}

		public string GetNameByIndex(int index)
		{
			return this.ModelView.GetElementName(index);
		}

		/// <summary>
		/// Faces of the first entry of the current pattern.
		/// </summary>
		public List<PatternFace> GetPatternFaces()
		{
			return this.ModelView.GetCurrentPattern().GetFirstEntryElement().faces;
		}

		public double[] GetFaceBoundary(REXFaceType faceType)
		{
			return this.ModelView.GetFaceOffsets(faceType);
		}

		/// <summary>
		/// Prepares the rebar lists for applying parameter states. It returns false only when the
		/// user declines to overwrite existing reinforcement. Both lists are cleared and
		/// rebarEnumerator is rewound first, so each call starts from an empty state.
		/// </summary>
		private bool ProcessParameterStates(ParameterState[] states, ColumnReinforcementExtension extension)
		{
			this.rebarEnumerator.Reset();
			this.ExistingRebars.Clear();
			this.PendingRebars.Clear();
			// The overwrite question is asked only for closed data outside the "Revit" and "RCad"
			// run contexts. A context object "REX_NoMessageForOverwrite" set to true suppresses
			// it.
			if (extension.GetExtensionData().TopBarSet.IsClosed && extension.ExtensionContext.Control.RunContext != "Revit" && extension.ExtensionContext.Control.RunContext != "RCad")
			{
				bool flag = false;
				object obj = null;
				extension.ThisApplication.ContextProduct2.Objects.TryGetValue("REX_NoMessageForOverwrite", out obj);
				if (obj != null)
				{
					flag = (bool)obj;
				}
				if (!flag && MessageBox.Show(this.ThisExtension.ThisApplication.Context2.Control.Parent, Texts.ErrorReinforcementInfo(), Texts.RexModuleDescription(), MessageBoxButtons.YesNo) == DialogResult.No)
				{
					((ColumnReinforcementExtension)ThisExtension).ReportError("", REXErrorLevel.rst_el_Information);
					return false;
				}
			}
			// Stored versions 1 to 5 sort every rebar from the enumerator by state and turn the
			// arbitrary layout off.
			if (extension.GetExtensionData().VersionData < 6L && extension.GetExtensionData().VersionData > 0L)
			{
				while (this.rebarEnumerator.MoveNext())
				{
					RDStructure.Rebar rebar = this.rebarEnumerator.Current as RDStructure.Rebar;
					if (rebar != null)
					{
						SortRebarByState(rebar, states);
					}
				}
				extension.SetHasArbitraryLayout(false);
			}
			else
			{
				// Version 0 or 6 and above collects hosted rebars and elements. The arbitrary
				// layout is turned on only for non-RST data with secondary reinforcement and is
				// otherwise left as it was.
				this.CollectHostedRebars();
				this.CollectHostedElements();
				this.PrepareRebarData();
				if (extension.GetExtensionData().SourceProgram != eSourceProgram.RST && extension.GetExtensionData().SecondaryReinf.IsEnabled())
				{
					extension.SetHasArbitraryLayout(true);
				}
			}
			return true;
		}
	}
}
