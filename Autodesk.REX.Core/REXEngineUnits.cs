// The REX engine's units (Autodesk.REX.Core): base values are SI; a category ("UC_Length" ...) has a
// display unit per units system; an interface (host API or user interface) has its own units.
using System;
using System.Collections.Generic;
using System.Globalization;
using Autodesk.REX.Common;

namespace Autodesk.REX.Core
{
	/// <summary>
	/// Values are held in SI base units. Display and Base convert using the current units system's
	/// display factor, while Interface and the interface overloads of Base convert using a host's
	/// factor. A category that is not found converts with factor 1 and formats with 2 decimals.
	/// </summary>
	public class REXEngineUnits : IREXUnits2
	{
		/// <summary>
		/// A unit category: its dimension in lengths (for hosts that work in feet) and its display
		/// units, with the factor from the base (SI) unit, per units system.
		/// </summary>
		private class Category
		{
			/// <summary>
			/// LengthPower is the exponent of length in the unit and is used only for the Revit
			/// interface. Decimals and Exponential can be replaced by SetCategories.
			/// </summary>
			public int LengthPower;
			public string MetricName, ImperialName, BaseName;
			public double MetricFactor, ImperialFactor;
			public int Decimals;
			public bool Exponential;

			public Category(int LengthPower, string BaseName, string MetricName, double MetricFactor, string ImperialName, double ImperialFactor, int Decimals)
			{
				this.LengthPower = LengthPower;
				this.BaseName = BaseName;
				this.MetricName = MetricName;
				this.MetricFactor = MetricFactor;
				this.ImperialName = ImperialName;
				this.ImperialFactor = ImperialFactor;
				this.Decimals = Decimals;
			}
		}

		/// <summary>
		/// These are the foot and inch in metres and the kip in newtons, used to build the imperial
		/// factors.
		/// </summary>
		private const double Foot = 0.3048;
		private const double Inch = 0.0254;
		private const double Kip = 4448.2216152605;

		/// <summary>
		/// Keys are matched without regard to case, and "UC_" is stripped before lookup. A factor
		/// multiplies a base value to give the display value. For example, Force metric is 0.001,
		/// so 2500 N shows as 2.5 kN; SectionDim imperial is 1/0.0254, so 0.1 m shows as 3.937 in.
		/// </summary>
		private static readonly Dictionary<string, Category> categories = new Dictionary<string, Category>(StringComparer.OrdinalIgnoreCase)
		{
			{ "Length", new Category(1, "m", "m", 1.0, "ft", 1.0 / Foot, 3) },
			{ "StructureDim", new Category(1, "m", "m", 1.0, "ft", 1.0 / Foot, 3) },
			{ "Station", new Category(1, "m", "m", 1.0, "ft", 1.0 / Foot, 3) },
			{ "Elevation", new Category(1, "m", "m", 1.0, "ft", 1.0 / Foot, 3) },
			{ "Coordinate", new Category(1, "m", "m", 1.0, "ft", 1.0 / Foot, 3) },
			{ "SectionDim", new Category(1, "m", "mm", 1000.0, "in", 1.0 / Inch, 1) },
			{ "SectionDiam", new Category(1, "m", "mm", 1000.0, "in", 1.0 / Inch, 1) },
			{ "ConnectionDim", new Category(1, "m", "mm", 1000.0, "in", 1.0 / Inch, 1) },
			{ "CoverChar", new Category(1, "m", "mm", 1000.0, "in", 1.0 / Inch, 1) },
			{ "Spacing", new Category(1, "m", "mm", 1000.0, "in", 1.0 / Inch, 1) },
			{ "Displacement", new Category(1, "m", "mm", 1000.0, "in", 1.0 / Inch, 2) },
			{ "SectionChar", new Category(1, "m", "cm", 100.0, "in", 1.0 / Inch, 2) },
			{ "Surface", new Category(2, "m2", "m2", 1.0, "ft2", 1.0 / (Foot * Foot), 3) },
			{ "Volume", new Category(3, "m3", "m3", 1.0, "ft3", 1.0 / (Foot * Foot * Foot), 3) },
			{ "Angle", new Category(0, "rad", "Deg", 180.0 / Math.PI, "Deg", 180.0 / Math.PI, 2) },
			{ "Force", new Category(0, "N", "kN", 0.001, "kip", 1.0 / Kip, 2) },
			{ "ForceDistLen", new Category(0, "N/m", "kN/m", 0.001, "kip/ft", Foot / Kip, 2) },
			{ "SurfForce", new Category(0, "N/m2", "kN/m2", 0.001, "kip/ft2", Foot * Foot / Kip, 2) },
			{ "Moment", new Category(0, "Nm", "kNm", 0.001, "kip*ft", 1.0 / (Kip * Foot), 2) },
			{ "Stress", new Category(0, "Pa", "MPa", 1e-6, "ksi", Inch * Inch / Kip, 2) },
			{ "Pressure", new Category(0, "Pa", "MPa", 1e-6, "ksi", Inch * Inch / Kip, 2) },
			{ "Mass", new Category(0, "kg", "kg", 1.0, "lb", 1.0 / 0.45359237, 2) },
			{ "Percent", new Category(0, "", "%", 1.0, "%", 1.0, 2) },
			{ "Coefficient", new Category(0, "", "", 1.0, "", 1.0, 3) },
			{ "Number", new Category(0, "", "", 1.0, "", 1.0, 0) },
		};

		/// <summary>
		/// Switching the system changes only the display factors and names. Base values are not
		/// touched.
		/// </summary>
		private REXUnitsSystemType unitsSystem = REXUnitsSystemType.Metric;

		public event REXUnitsCategorySettingsHandler CategoryEventHandler;

		public REXUnitsSystemType UnitsSystem
		{
			get { return unitsSystem; }
			set { unitsSystem = value; }
		}

		/// <summary>
		/// Offers every category to the host's handler, which may set its precision from the host's
		/// own settings.
		/// </summary>
		public void SetCategories(REXInterfaceType Type)
		{
			// With no handler attached, every category keeps the precision from the table.
			if (CategoryEventHandler == null)
				return;
			foreach (KeyValuePair<string, Category> pair in categories)
			{
				// The handler is offered 10 to the power of minus Decimals, so 3 decimals gives
				// 0.001. A positive precision it returns is turned back into a decimal count: 0.01
				// gives 2, and 0.5 rounds to 0. A zero or negative precision keeps the old count.
				// Exponential is overwritten in every case. The table is static, so these changes
				// hold for every REXEngineUnits object.
				REXUnitsCategorySettingsEventArgs e = new REXUnitsCategorySettingsEventArgs("UC_" + pair.Key, pair.Key, Math.Pow(10, -pair.Value.Decimals));
				CategoryEventHandler(this, ref e);
				if (e.Precision > 0)
					pair.Value.Decimals = Math.Max(0, (int)Math.Round(-Math.Log10(e.Precision)));
				pair.Value.Exponential = e.Exponential;
			}
		}

		private static Category Find(string UnitName)
		{
			if (UnitName == null)
				return null;
			// "UC_Length" and "Length" find the same category. A null or unlisted name gives null.
			string name = UnitName.StartsWith("UC_", StringComparison.OrdinalIgnoreCase) ? UnitName.Substring(3) : UnitName;
			Category category;
			categories.TryGetValue(name, out category);
			return category;
		}

		private double DisplayFactor(string UnitName)
		{
			Category c = Find(UnitName);
			if (c == null)
				return 1.0;
			// A name that is not found gives factor 1, so values pass through unchanged.
			return unitsSystem == REXUnitsSystemType.Imperial ? c.ImperialFactor : c.MetricFactor;
		}

		/// <summary>
		/// Factor from base units to the units of an interface: a host that works in feet (the BIM
		/// host) scales by the category's length power; the analysis program's joints as 003's and
		/// 024's connections write them (WPF) hold base units with angles in degrees; other hosts
		/// work in base units.
		/// </summary>
		private double InterfaceFactor(string UnitName, REXInterfaceType Type)
		{
			Category c = Find(UnitName);
			if (c == null)
				return 1.0;
			switch (Type)
			{
				case REXInterfaceType.Revit:
					// The factor is feet per metre raised to the category's length power. For
					// Surface (power 2), 1 m² becomes about 10.7639 ft². Angle and Force have
					// power 0, so they give 1.
					return Math.Pow(1.0 / Foot, c.LengthPower);
				case REXInterfaceType.WPF:
					// Only categories whose base unit is radians are scaled, turning π rad into
					// 180 degrees. All other categories pass through unchanged.
					return c.BaseName == "rad" ? 180.0 / Math.PI : 1.0;
			}
			return 1.0;
		}

		private static REXInterfaceType ParseInterface(string InterfaceName)
		{
			REXInterfaceType type;
			// The name is parsed without regard to case. A null or unrecognised name gives
			// Unknown, which converts with factor 1.
			if (InterfaceName != null && Enum.TryParse(InterfaceName, true, out type))
				return type;
			return REXInterfaceType.Unknown;
		}

		public string FormatDisplayValue(string UnitName, double Value)
		{
			return FormatDisplayValue(UnitName, Value, 1.0);
		}

		public string FormatDisplayValue(string UnitName, double Value, double Power)
		{
			Category c = Find(UnitName);
			int decimals = c == null ? 2 : c.Decimals;
			// The decimal count comes from the category, or 2 when it is not found, and the
			// current culture supplies the separator. The value is formatted as passed, with no
			// unit conversion. For example, Length 1.5 gives "1.500".
			return Value.ToString("F" + decimals, CultureInfo.CurrentCulture);
		}

		public double Display(double BaseValue, string UnitName)
		{
			return Display(BaseValue, UnitName, 1.0);
		}

		public double Display(double BaseValue, string UnitName, double Power)
		{
			// Power raises the factor for derived quantities. In the imperial system, Display(1,
			// "Length", 2) gives about 10.7639. Base divides by the same factor, so
			// Base(Display(x)) returns x.
			return BaseValue * Math.Pow(DisplayFactor(UnitName), Power);
		}

		public double Base(double DisplayValue, string UnitName)
		{
			return Base(DisplayValue, UnitName, 1.0);
		}

		public double Base(double DisplayValue, string UnitName, double Power)
		{
			return DisplayValue / Math.Pow(DisplayFactor(UnitName), Power);
		}

		public double Interface(double BaseValue, string UnitName, REXInterfaceType InterfaceType)
		{
			return Interface(BaseValue, UnitName, 1.0, InterfaceType);
		}

		public double Interface(double BaseValue, string UnitName, double Power, REXInterfaceType InterfaceType)
		{
			// This uses the interface factor to the given power. For example, 2 m of Length sent
			// to Revit becomes about 6.5617.
			return BaseValue * Math.Pow(InterfaceFactor(UnitName, InterfaceType), Power);
		}

		public double Interface(double BaseValue, string UnitName, string InterfaceName)
		{
			return Interface(BaseValue, UnitName, 1.0, ParseInterface(InterfaceName));
		}

		public double Interface(double BaseValue, string UnitName, double Power, string InterfaceName)
		{
			return Interface(BaseValue, UnitName, Power, ParseInterface(InterfaceName));
		}

		public double Base(double InterfaceValue, string UnitName, REXInterfaceType InterfaceType)
		{
			return Base(InterfaceValue, UnitName, 1.0, InterfaceType);
		}

		public double Base(double InterfaceValue, string UnitName, double Power, REXInterfaceType InterfaceType)
		{
			return InterfaceValue / Math.Pow(InterfaceFactor(UnitName, InterfaceType), Power);
		}

		public double Base(double InterfaceValue, string UnitName, string InterfaceName)
		{
			return Base(InterfaceValue, UnitName, 1.0, ParseInterface(InterfaceName));
		}

		public double Base(double InterfaceValue, string UnitName, double Power, string InterfaceName)
		{
			return Base(InterfaceValue, UnitName, Power, ParseInterface(InterfaceName));
		}

		/// <summary>
		/// Converts between two named unit definitions of a category ("m", "mm", "ft" ...).
		/// </summary>
		public double Calculate(double Value, double Power, string CategoryName, string FromDefinition, string ToDefinition)
		{
			// The conversion goes through the base unit. For example, 1 "ft" divided by 3.28084
			// gives 0.3048, and multiplying by the "mm" factor 1000 gives 304.8. CategoryName is
			// not used to pick the factors.
			return CalculateFromBase(CalculateToBase(Value, Power, FromDefinition), Power, ToDefinition);
		}

		public double CalculateFromBase(double Value, double Power, string ToDefinition)
		{
			return Value * Math.Pow(DefinitionFactor(ToDefinition), Power);
		}

		public double CalculateToBase(double Value, double Power, string FromDefinition)
		{
			return Value / Math.Pow(DefinitionFactor(FromDefinition), Power);
		}

		/// <summary>
		/// The first category found whose metric or imperial name matches wins, so "mm" gives 1000,
		/// "in" gives 1/0.0254 and "Deg" gives about 57.2958. A name matching no category gives 1.
		/// </summary>
		private static double DefinitionFactor(string Definition)
		{
			foreach (Category c in categories.Values)
			{
				if (string.Equals(c.MetricName, Definition, StringComparison.OrdinalIgnoreCase))
					return c.MetricFactor;
				if (string.Equals(c.ImperialName, Definition, StringComparison.OrdinalIgnoreCase))
					return c.ImperialFactor;
			}
			return 1.0;
		}

		public string DisplayName(string UnitName)
		{
			return DisplayName(UnitName, 1.0);
		}

		public string DisplayName(string UnitName, double Power)
		{
			Category c = Find(UnitName);
			if (c == null)
				return "";
			string name = unitsSystem == REXUnitsSystemType.Imperial ? c.ImperialName : c.MetricName;
			// A power other than 1 is added to the name, so "m" with power 2 becomes "m^2". A
			// category that is not found gives an empty name.
			return Power == 1.0 ? name : name + "^" + Power.ToString(CultureInfo.InvariantCulture);
		}

		/// <summary>
		/// Angles are shown as decimals, counts as integers, everything else as decimals.
		/// </summary>
		public REXUnitsDisplayTypes DisplayType(string UnitName)
		{
			Category c = Find(UnitName);
			// Integer is returned only for categories with 0 decimals: Number, or any category a
			// handler has set to 0.
			if (c != null && c.Decimals == 0)
				return REXUnitsDisplayTypes.Integer;
			return REXUnitsDisplayTypes.Decimal;
		}

		public double Precision(string UnitName)
		{
			return Precision(UnitName, 1.0);
		}

		public double Precision(string UnitName, double Power)
		{
			Category c = Find(UnitName);
			// The precision is 10 to the power of minus the category's decimals, or 0.01 when the
			// category is not found. Power plays no part.
			return Math.Pow(10, -(c == null ? 2 : c.Decimals));
		}

		public string DecimalSeparatorDisplay
		{
			get { return CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator; }
		}

		public bool Exponential(string UnitName)
		{
			Category c = Find(UnitName);
			return c != null && c.Exponential;
		}

		/// <summary>
		/// With ForceReturn the unit name itself is returned when the category is unknown.
		/// </summary>
		public string DisplayName(string UnitName, bool ForceReturn)
		{
			return DisplayName(UnitName, 1.0, ForceReturn);
		}

		public string DisplayName(string UnitName, double Power, bool ForceReturn)
		{
			// For a name that is not found, ForceReturn returns the name as it was passed, so "kN"
			// stays "kN" instead of becoming empty.
			if (Find(UnitName) == null)
				return ForceReturn ? UnitName : "";
			return DisplayName(UnitName, Power);
		}

		public REXUnitsSystemType DisplayUnitSystem(string UnitName)
		{
			// A category that is not found reports UNITS_SYSTEM_NONE. Any known one reports the
			// current system.
			return Find(UnitName) == null ? REXUnitsSystemType.UNITS_SYSTEM_NONE : unitsSystem;
		}

		public string BaseName(string UnitName)
		{
			Category c = Find(UnitName);
			// Gives the SI base unit name, such as "N" for Force or "rad" for Angle. A category
			// that is not found gives an empty string.
			return c == null ? "" : c.BaseName;
		}
	}
}
