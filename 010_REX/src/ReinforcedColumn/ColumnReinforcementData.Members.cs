using System.Collections.Generic;

namespace ReinforcedColumn
{
	/// <summary>
	/// Members of the column reinforcement data that its handlers and dialogs use and that the
	/// data class did not declare: the selected element, the host reinforcement flags, the
	/// change tracking of the bar lists and the selection summary kept with the section lists.
	/// </summary>
	internal partial class ColumnReinforcementData
	{
		/// <summary>
		/// Index of the selected column in the element selector.
		/// </summary>
		public int SelectedElementIndex;

		/// <summary>
		/// Set when the host already carries a reinforcement object for this column.
		/// </summary>
		public bool HasReinfObject;

		/// <summary>
		/// Set when loaded added reinforcement had neither longitudinal bars nor stirrups and was
		/// switched off.
		/// </summary>
		public bool AreaReinforcementCleared;

		public partial class AddedReinforcement
		{
			private bool hasParametricBars;
			private int[] savedCounts;

			/// <summary>
			/// True when the lists changed since the last ClearModified (or when it was never
			/// called). Changes are detected from the list sizes.
			/// </summary>
			public bool IsModified()
			{
				return savedCounts == null || !EqualCounts(savedCounts, CurrentCounts());
			}

			public void ClearModified()
			{
				savedCounts = CurrentCounts();
			}

			public bool HasBars()
			{
				return (bars != null && bars.Count > 0) || (extraBars != null && extraBars.Count > 0) || (stirrups != null && stirrups.Count > 0);
			}

			public void SetHasParametricBars(bool value)
			{
				hasParametricBars = value;
			}

			public bool HasParametricBars()
			{
				return hasParametricBars;
			}

			private int[] CurrentCounts()
			{
				return new int[] { enabled ? 1 : 0, Count(stirrups), Count(zones), Count(bars), Count(extraBars) };
			}

			private static int Count<T>(List<T> list)
			{
				return list == null ? 0 : list.Count;
			}
		}

		public partial class ReinforcementSet
		{
			private int[] savedCounts;

			/// <summary>
			/// True when the lists changed since the last ClearModified (or when it was never
			/// called). Changes are detected from the list sizes.
			/// </summary>
			public bool IsModified()
			{
				return savedCounts == null || !EqualCounts(savedCounts, CurrentCounts());
			}

			public void ClearModified()
			{
				savedCounts = CurrentCounts();
			}

			public bool HasBars()
			{
				return (bars != null && bars.Count > 0) || (stirrups != null && stirrups.Count > 0);
			}

			private int[] CurrentCounts()
			{
				return new int[] { enabled ? 1 : 0, stirrups == null ? 0 : stirrups.Count, zones == null ? 0 : zones.Count, bars == null ? 0 : bars.Count, barZones == null ? 0 : barZones.Count };
			}
		}

		public partial class ElementLists
		{
			private int[] savedCounts;

			/// <summary>
			/// True when the lists changed since the last ClearModified (or when it was never
			/// called). Changes are detected from the list sizes.
			/// </summary>
			public bool IsModified()
			{
				return savedCounts == null || !EqualCounts(savedCounts, CurrentCounts());
			}

			public void ClearModified()
			{
				savedCounts = CurrentCounts();
			}

			private int[] CurrentCounts()
			{
				return new int[] { SectionCount(), PointCount(), AreaCount(), StartIndexCount(), EndIndexCount() };
			}
		}

		/// <summary>
		/// The selection summary kept with the section lists: the column and section names read
		/// from the analysis program, and the labels, heights and elevations of the selected
		/// columns.
		/// </summary>
		public partial class ExtendedSection
		{
			public string ColumnName = "";
			public string SectionName = "";
			public string FamilyName = "";
			public string InstanceName = "";
			public string CommonLabel = "";
			public string CommonSecondaryLabel = "";
			public bool SameLabels;
			public bool SameDimensions;
			public double CommonValue;
			public double CommonSecondaryValue;
			public double ElevationValue;
			public double LevelElevation;
			public double TopElevation;
			public double TopLevelElevation;

			/// <summary>
			/// Steel of the section's bars, copied into the section data by the bar export.
			/// </summary>
			public double Density;
			public double PoissonRatio;
			public string Grade = "";
			public double YieldStrength;
			public double UltimateStrength;
			public string Standard = "";

			/// <summary>
			/// Number of selected columns, kept in Number.
			/// </summary>
			public int EntryCount
			{
				get { return Number; }
				set { Number = value; }
			}
		}

		private static bool EqualCounts(int[] a, int[] b)
		{
			if (a.Length != b.Length)
			{
				return false;
			}
			for (int i = 0; i < a.Length; i++)
			{
				if (a[i] != b[i])
				{
					return false;
				}
			}
			return true;
		}
	}
}
