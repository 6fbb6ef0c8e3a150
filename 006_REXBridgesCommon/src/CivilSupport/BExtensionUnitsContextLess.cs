using System;
using REX.Bridges.Common.Extension;

using RoadDataModel.Common;
using static REX.Common.REXUnits;


namespace REX.Bridges.Common.CivilSupport
{
	/// <summary>
	/// Provides access to units and formatter.
	/// </summary>
	/// <includetopic cref="units/holist"/>
	public abstract class BExtensionUnitsContextLess : BExtensionUnitsBridge
	{
		/// <summary>
		/// Assigning a provider also switches the station unit system, so the provider must be
		/// non-null when set.
		/// </summary>
		private AbstractUnitsProvider unitsProvider;
		/// <summary>
		/// Gets or sets the Unit provider.
		/// </summary>
		public AbstractUnitsProvider civilUnits
		{
			get { return this.unitsProvider; }
			set
			{
				this.unitsProvider = value;
				// Runs on every assignment, so replacing the provider re-applies its imperial or
				// metric setting to stations.
				this.SetStationUnitsSystem(this.unitsProvider.IsImperial);
			}
		}


		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="extension"></param>
		public BExtensionUnitsContextLess(BExtension extension) : base(extension) { }

		private string lengthUnitName = "UC_Length";
		private string angleUnitName = "UC_Angle";


		#region Units

		#region Convert units from REX to CAD application



		/// <summary>
		/// Returns whether the prefered unit system is imperial or not.
		/// </summary>
		public override bool IsImperialLength
		{
			get
			{
				// Throws if no provider has been assigned yet.
				return this.civilUnits.IsImperial;
			}
		}
		#endregion

		/// <summary>
		/// Converts a value which is given in cad length units to the internal access in "meter" units.
		/// </summary>
		/// <param name="value">The value is in cad length units.</param>
		/// <returns>Retruns the value in "meter" units.</returns>
		private double fromUnit(string unit, EnumUnits enumUnit, double value)
		{
			// Converts from the given unit to metres through the REX unit calculator.
			string unit2Use = unit;
			double value2Use = value;

			// Decimetres are handled by multiplying by ten and passing cm to REX.
			if (unit == REX.Bridges.Common.CivilSupport.AbstractUnitsProvider.UnitSymbolDecimeter)
			{
				unit2Use = REX.Bridges.Common.CivilSupport.AbstractUnitsProvider.UnitSymbolCentimeter;
				value2Use = value * 10; // Use cm for REX
			}

			return Extension.Units.Calculate(value2Use, 1, enumUnit, unit2Use, REX.Bridges.Common.CivilSupport.AbstractUnitsProvider.UnitSymbolMeter);
		}

		/// <summary>
		/// The inverse direction: from metres to the given unit. Decimetres get the same cm
		/// substitution and divide by ten.
		/// </summary>
		private double asUnit(string unit, EnumUnits enumUnit, double value)
		{
			string unit2Use = unit;
			double value2Use = value;

			if (unit == REX.Bridges.Common.CivilSupport.AbstractUnitsProvider.UnitSymbolDecimeter)
			{
				unit2Use = REX.Bridges.Common.CivilSupport.AbstractUnitsProvider.UnitSymbolCentimeter;
				value2Use = value / 10; // Use cm for REX
			}

			return Extension.Units.Calculate(value2Use, 1, enumUnit, REX.Bridges.Common.CivilSupport.AbstractUnitsProvider.UnitSymbolMeter, unit2Use);
		}

		#region Point conversion
		/// <summary>
		/// Converts the units of the given value from the cad length units to the internal access "meter" units.
		/// </summary>
		/// <param name="point">The point which has to be converted.</param>
		/// <returns>Returns the converted unit.</returns>
		public SpaceXYZ FromInterfacePoint(SpaceXYZ point)
		{
			// The clone keeps any other data of the point; only the coordinates are replaced.
			SpaceXYZ value = point.Clone();
			value.X = this.FromInterfaceLength(point.X);
			value.Y = this.FromInterfaceLength(point.Y);
			// A null Z stays null instead of becoming zero.
			if (point.Z != null)
				value.Z = this.FromInterfaceLength((double)point.Z);

			return value;
		}
		#endregion

		#region Distance conversion
		/// <summary>
		/// Converts the units of the given value from the cad distance units to the internal access "meter" units.
		/// </summary>
		/// <param name="value">The value which has to be converted.</param>
		/// <returns>Returns the converted unit.</returns>
		public double FromInterfaceDistance(double value)
		{
			return this.fromUnit(this.civilUnits.GetInterfaceDistanceUnit(),
				EnumUnits.LENGTH, value);
		}
		#endregion

		#region Dimension conversion
		/// <summary>
		/// Converts the units of the given value from the cad dimension units to the internal access "meter" units.
		/// </summary>
		/// <param name="value">The value which has to be converted.</param>
		/// <returns>Returns the converted unit.</returns>
		public double FromInterfaceDimension(double value)
		{
			return this.fromUnit(this.civilUnits.GetInterfaceDimensionUnit(),
				EnumUnits.LENGTH, value);
		}
		#endregion

		#region Elevation conversion
		/// <summary>
		/// Converts the units of the given value from the cad elevation units to the internal access "meter" units.
		/// </summary>
		/// <param name="value">The value which has to be converted.</param>
		/// <returns>Returns the converted unit.</returns>
		public double FromInterfaceElevation(double value)
		{
			return this.fromUnit(civilUnits.GetInterfaceElevationUnit(),
				EnumUnits.LENGTH, value);
		}
		#endregion

		#region Length conversion
		/// <summary>
		/// Converts the units of the given value from the cad length units to the internal access "meter" units.
		/// </summary>
		/// <param name="value">The value which has to be converted.</param>
		/// <returns>Returns the converted unit.</returns>
		public override double FromInterfaceLength(double value)
		{
			return this.fromUnit(this.civilUnits.GetInterfaceLengthUnit(),
				EnumUnits.LENGTH, value);
		}
		#endregion

		#region Station conversion
		/// <summary>
		/// Converts the units of the given value from the cad station units to the internal access "meter" units.
		/// </summary>
		/// <param name="value">The value which has to be converted.</param>
		/// <returns>Returns the converted unit.</returns>
		public override double FromStation(double value)
		{
			return this.fromUnit(this.civilUnits.GetInterfaceStationUnit(),
				EnumUnits.LENGTH, value);
		}
		#endregion

		#endregion

		#region Angle conversion
		/// <summary>
		/// Converts the units of the given value from the cad angle units to the internal access "radiant" units.
		/// </summary>
		/// <param name="value">The value which has to be converted.</param>
		/// <returns>Returns the converted unit.</returns>
		public override double FromInterfaceAngle(double value)
		{
			// Angles go straight to REX with no decimetre-style adjustment; "rad" is the target
			// symbol here rather than UnitSymbolRadian.
			return this.Extension.Units.Calculate(value, 1, EnumUnits.ANGLE,
				civilUnits.GetInterfaceAngleUnit(), "rad");
		}
		#endregion


		/// <summary>
		/// Converts the units of the given value from the "meter" units to the internal access cad station units.
		/// </summary>
		/// <param name="value">The value which has to be converted.</param>
		/// <returns>Returns the converted unit.</returns>
		public override double AsStation(double value)
		{
			return this.asUnit(civilUnits.GetInterfaceStationUnit(),
				EnumUnits.LENGTH, value);
		}

		/// <summary>
		/// Converts the units of the given value from the "meter" units to the internal access cad length units.
		/// </summary>
		/// <param name="value">The value which has to be converted.</param>
		/// <returns>Returns the converted unit.</returns>
		public override double AsInterfaceLength(double value)
		{
			return this.asUnit(civilUnits.GetInterfaceLengthUnit(),
						EnumUnits.LENGTH, value);
		}

		/// <summary>
		/// Converts the units of the given value from the "radiant" units to the internal access cad angle units.
		/// </summary>
		/// <param name="value">The value which has to be converted.</param>
		/// <returns>Returns the converted unit.</returns>
		public override double AsInterfaceAngle(double value)
		{
			return this.Extension.Units.Calculate(value, 1,
				EnumUnits.ANGLE, "rad", civilUnits.GetInterfaceAngleUnit());
		}





		/// <summary>
		/// Formats a station for a textual representation.
		/// </summary>
		/// <param name="value">The value that has to formatted</param>
		/// <includetopic cref="units/convert"/>
		public override string FormatStation(double value)
		{
			// Only delegates to the base class; the override leaves station formatting unchanged.
			string result = base.FormatStation(value);

			return result;
		}
	}
}
