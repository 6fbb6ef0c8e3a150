/*
 * A plain value type that groups one section's material properties, dimensions, offsets, section
 * constants and flags, with no behavior of its own. A default instance has all numbers zero, all
 * flags false, and all strings and arrays null.
 */
namespace Sections
{
	internal struct SectionData
	{
		/// <summary>
		/// Copying the struct copies array references, so the copies share the same StrainValues,
		/// ThermalExpansion, StressPoints, LayerIndices and Indices arrays.
		/// </summary>
		public double[] StrainValues;

		public bool IsValid;

		public double ShearModulus;

		public double ElasticModulus;

		public double[] ThermalExpansion;

		public double Density;

		public double PoissonRatio;

		public string Grade;

		public double YieldStrength;

		public double UltimateStrength;

		public string Standard;

		public double[] StressPoints;

		public int CodeYear;

		public int CodeVersion;

		public App.Roles.RoleKind Shape;

		public int[] LayerIndices;

		public double CoverDepth;

		public double Spacing;

		public double Width;

		public double Height;

		public int RowCount;

		public int ColumnCount;

		public App.SortOrders.SortOrder Geometry;

		public double OffsetX;

		public double OffsetY;

		public double OffsetZ;

		public double Thickness;

		public double Area;

		public bool IsHollow;

		public REX.Common.Geometry.REXSectionType SectionType;

		public App.Steps.StepKind Orientation;

		public double Inertia;

		public double InertiaY;

		public double TorsionConstant;

		public double ShearArea;

		public int Priority;

		public int[] Indices;

		public bool IsSymmetric;

		public bool IsLocked;
	}
}
