/*
 * Turns profile-point input into distribution zones and builds bar-parameter records from the
 * steel and diameter tables. ToDistributionZones chains zones so that each gap is measured from
 * the end of the previous zone; FlattenAndConvertZones merges nested point arrays in order first.
 * CreateBarResultFull looks up the bar record for the steel and diameter, stores the hook angles,
 * the corrected hook lengths and the bend diameters in metres, and picks hook lengths through
 * GetHookLength. ToDatabaseBars then turns those records into database bar entries.
 */
namespace BarZoning
{
	using System;
	using ParameterValues;
	using PlainUnitModel;
	using Primitives;
	using RBCTCOMSERVERLib;
	using Rcad.Common;
	using Rcad.Common.Reinforcement;
	using RebarModel;

	internal static class BarZoneHelper
	{
		/// <summary>
		/// X is the start of a zone, Y its length and Z its spacing; all three are converted from
		/// sourceUnit to targetUnit. Example: points (0, 1) and (1.5, 2) give zone 0 with offset 0
		/// and end 1, then zone 1 with offset 0.5 and end 3.5.
		/// </summary>
		internal static RCADDistrZone[] ToDistributionZones(object source, RCADSystem system, double factor, EUnit sourceUnit, EUnit targetUnit)
		{
			ProfilePoint[] points = (ProfilePoint[])source;
			RCADDistrZone[] array = new RCADDistrZone[points.Length];
			double num = 0.0;
			int num2 = 0;
			while (num2 < array.Length)
			{
				double num3 = system.Pref.Convert(points[num2].X, sourceUnit, targetUnit);
				double num4 = system.Pref.Convert(points[num2].Y, sourceUnit, targetUnit);
				array[num2].dOffsetBeg = num3 - num;
				array[num2].dEnd = num3 + num4;
				array[num2].dOffsetEnd = 0.0;
				array[num2].dSpace = system.Pref.Convert(points[num2].Z, sourceUnit, targetUnit);
				array[num2].nBar = points[num2].Kind;
				num = array[num2].dEnd;
				num2++;
			}
			return array;
		}

		/// <summary>
		/// Null inner arrays are skipped both when counting and when copying, so the zones are
		/// chained across all groups as one sequence.
		/// </summary>
		internal static RCADDistrZone[] FlattenAndConvertZones(object source, RCADSystem system, double factor, EUnit sourceUnit, EUnit targetUnit)
		{
			ProfilePoint[][] zones = (ProfilePoint[][])source;
			int num = 0;
			int num2 = 0;
			while (num2 < zones.Length)
			{
				if (zones[num2] != null)
				{
					num += zones[num2].Length;
				}
				num2++;
			}
			ProfilePoint[] array = new ProfilePoint[num];
			int num3 = 0;
			int num4 = 0;
			for (;;)
			{
				int num5 = num3;
				int num6 = zones.Length - 1;
				if (num5 > num6)
				{
					break;
				}
				if (!(zones[num3] == null))
				{
					for (int num7 = 0; num7 < zones[num3].Length; num7++)
					{
						array[num4++] = zones[num3][num7];
					}
				}
				num3++;
			}
			return BarZoneHelper.ToDistributionZones(array, system, factor, sourceUnit, targetUnit);
		}

		/// <summary>
		/// The non-seismic form of CreateBarResultFull.
		/// </summary>
		internal static ParameterRecord CreateBarResult(RCADSystem system, string steel, BarSet barSet, RebarHook startHook, RebarHook endHook, bool isStirrup)
		{
			return BarZoneHelper.CreateBarResultFull(system, steel, barSet, startHook, endHook, isStirrup, false);
		}

		/// <summary>
		/// Returns an empty default record when barSet is null or when no database record matches
		/// the steel and the diameter, which is converted from metres to the work unit for the
		/// lookup. The record fields carry bar data: LowerBound holds the diameter, Precision and
		/// Order the hook angles in degrees, and Scale and Weight the hook lengths.
		/// </summary>
		internal static ParameterRecord CreateBarResultFull(RCADSystem system, string steel, BarSet barSet, RebarHook startHook, RebarHook endHook, bool isStirrup, bool isSeismic)
		{
			ParameterRecord result = default(ParameterRecord);
			if (barSet == null)
			{
				return result;
			}
			double srcVal = system.Pref.Convert(barSet.Diameter(), EUnit.M, system.Pref.Unit.Work);
			IRbcrBarNormRecordData barDiamParams = system.Database.GetBarDatabase().GetBarRecord(steel, srcVal);
			ParameterRecord result3;
			if (barDiamParams == null)
			{
				result3 = result;
			}
			else
			{
				result.LowerBound = barSet.Diameter();
				result.Name = steel;
				if (startHook != null)
				{
					// Rounded to whole degrees so that GetHookLength can match it exactly, e.g.
					// π/2 gives 90. A missing hook leaves the angle at 0 and so gives a hook
					// length of 0.
					result.Precision = (int)Math.Round(180.0 * startHook.GetAngle() / Math.PI);
				}
				if (endHook != null)
				{
					result.Order = (int)Math.Round(180.0 * endHook.GetAngle() / Math.PI);
				}
				// The hook length from the table is corrected by the database in work units and
				// then converted back to metres.
				result.Scale = system.Pref.Convert(system.Database.GetBarDatabase().ApplyHookGabaritCorrection(BarZoneHelper.GetHookLength(barDiamParams, result.Precision, isStirrup, isSeismic), steel, srcVal, isStirrup, result.Precision), system.Pref.Unit.Work, EUnit.M);
				result.Weight = system.Pref.Convert(system.Database.GetBarDatabase().ApplyHookGabaritCorrection(BarZoneHelper.GetHookLength(barDiamParams, result.Order, isStirrup, isSeismic), steel, srcVal, isStirrup, result.Order), system.Pref.Unit.Work, EUnit.M);
				if (isStirrup)
				{
					result.Tolerance = system.Pref.Convert(barDiamParams.StirrupBendDiam, system.Pref.Unit.Work, EUnit.M);
					result.UpperBound = system.Pref.Convert(barDiamParams.StirrupHookBendDiam, system.Pref.Unit.Work, EUnit.M);
				}
				else
				{
					result.Tolerance = system.Pref.Convert(barDiamParams.BarBendDiam, system.Pref.Unit.Work, EUnit.M);
					result.UpperBound = system.Pref.Convert(barDiamParams.BarHookBendDiam, system.Pref.Unit.Work, EUnit.M);
				}
				result.DefaultValue = barSet;
				result.CurrentValue = startHook;
				result.LimitValue = endHook;
				result3 = result;
			}
			return result3;
		}

		/// <summary>
		/// Only 90, 135 and 180 degrees have table entries; any other angle gives 0. Bar or stirrup
		/// and seismic or not select among four lengths for each angle.
		/// </summary>
		private static double GetHookLength(IRbcrBarNormRecordData record, int angle, bool isStirrup, bool isSeismic)
		{
			int num = angle;
			double result;
			if (num != 90)
			{
				if (num != 135)
				{
					if (num != 180)
					{
						result = 0.0;
					}
					else
					{
						if (isStirrup)
						{
							if (!isSeismic)
							{
								result = record.StirrupHookLength180;
							}
							else
							{
								result = record.StirrupHookLength180Seis;
							}
						}
						else
						{
							if (!isSeismic)
							{
								result = record.BarHookLength180;
							}
							else
							{
								result = record.BarHookLength180Seis;
							}
						}
					}
				}
				else
				{
					if (isStirrup)
					{
						if (!isSeismic)
						{
							result = record.StirrupHookLength135;
						}
						else
						{
							result = record.StirrupHookLength135Seis;
						}
					}
					else
					{
						if (!isSeismic)
						{
							result = record.BarHookLength135;
						}
						else
						{
							result = record.BarHookLength135Seis;
						}
					}
				}
			}
			else
			{
				if (isStirrup)
				{
					if (!isSeismic)
					{
						result = record.StirrupHookLength90;
					}
					else
					{
						result = record.StirrupHookLength90Seis;
					}
				}
				else
				{
					if (!isSeismic)
					{
						result = record.BarHookLength90;
					}
					else
					{
						result = record.BarHookLength90Seis;
					}
				}
			}
			return result;
		}

		/// <summary>
		/// Null input gives null. The diameter is multiplied by 1000, e.g. 0.012 becomes 12.
		/// </summary>
		internal static RCAD_DB_Bar[] ToDatabaseBars(ParameterRecord[] records)
		{
			bool flag = records == null;
			RCAD_DB_Bar[] result;
			RCAD_DB_Bar[] array;
			if (flag)
			{
				result = null;
			}
			else
			{
				array = new RCAD_DB_Bar[records.Length];
				int num = 0;
				while (num < array.Length)
				{
					array[num].Diameter = records[num].LowerBound * 1000.0;
					array[num].Steel = records[num].Name;
					num++;
				}
				result = array;
			}
			return result;
		}
	}
}
