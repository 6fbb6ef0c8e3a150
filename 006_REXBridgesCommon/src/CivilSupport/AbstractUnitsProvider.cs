using static REX.Common.REXUnits;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;

namespace REX.Bridges.Common.CivilSupport
{
	/// <summary>
	/// Supplies unit symbols for the host API and for display; BExtensionUnitsContextLess passes
	/// these symbols to the REX unit calculator.
	/// </summary>
	public abstract class AbstractUnitsProvider
	{
        #region Unit symbols
			///<summary>
			/// Contains the string representing the cm unit symbol (centimetres).
			///</summary>
			public const string UnitSymbolCentimeter = "cm";
			
			///<summary>
			/// Contains the string representing the dm unit symbol (decimetres).
			///</summary>
			public const string UnitSymbolDecimeter = "dm";
			
			///<summary>
			/// Contins the string representing the foot unit symbol.
			/// Note that this symbol is also used for survey feet, as this unit
			/// has no seperate unit symbol.
			///</summary>
			public const string UnitSymbolFoot = "ft";
			
			///<summary>
			/// Contains the string representing the inch unit symbol.
			///</summary>
			public const string UnitSymbolInch = "in";
			
			///<summary>
			/// Contains the string representing the km unit symbol (kilometers).
			///</summary>
			public const string UnitSymbolKilometer = "km";
			
			///<summary>
			/// Contains the string representing the meter unit symbol.
			///</summary>
			public const string UnitSymbolMeter = "m";
			
			///<summary>
			/// Contains the string representing the mile unit symbol.
			///</summary>
			public const string UnitSymbolMile = "mile";
			
			///<summary>
			/// Contains the string representing the mm unit symbol (millimeters).
			///</summary>
			public const string UnitSymbolMillimeter = "mm";
			
			///<summary>
			/// Contains the string representing the yard unit symbol.
			///</summary>
			public const string UnitSymbolYard = "yd";
			
			///<summary>
			/// Contains the string representing the degree unit symbol.
			///</summary>
			public const string UnitSymbolDegree = "Deg";
			
			///<summary>
			/// Contains the string representing the radian unit symbol.
			///</summary>
			public const string UnitSymbolRadian = "Rad";

			///<summary>
			/// Contains the string representing the grad unit symbol.
			///</summary>
            public const string UnitSymbolGrad = "Grad";
        #endregion

        /// <summary>
		/// Returns if the currently used unit system is Imperial.
		/// </summary>
		/// <value>Returns <c>true</c> if the unit system is Imperial, otherwise <c>false</c>.</value>
		public abstract bool IsImperial { get; }
		
		/// <summary>
		/// Returns the unit symbol that is used for lengths in the Civil 3D API.
		/// </summary>
		/// <remarks>The Civil 3D API always uses meters by default.</remarks>
		/// <returns>The unit symbol used for lengths in the Civil 3D API.</returns>
		public abstract string GetInterfaceLengthUnit();
		
		/// <summary>
		/// Returns the unit symbol that is used for distances in the Civil 3D API.
		/// </summary>
		/// <includetopic cref="SetGetPreferenceUnitSwitcher" />
		/// <remarks>The Civil 3D API always uses meters by default.</remarks>
		/// <returns>The unit symbol used for distances in the Civil 3D API.</returns>
		public abstract string GetInterfaceDistanceUnit();
		
		/// <summary>
		/// Returns the unit symbol that is used for dimensions in the Civil 3D API.
		/// </summary>
		/// <includetopic cref="SetGetPreferenceUnitSwitcher" />
		/// <remarks>The Civil 3D API always uses meters by default.</remarks>
		/// <returns>The unit symbol used for dimensions in the Civil 3D API.</returns>
		public abstract string GetInterfaceDimensionUnit();
		
		/// <summary>
		/// Returns the unit symbol that is used for stations in the Civil 3D API.
		/// </summary>
		/// <includetopic cref="SetGetPreferenceUnitSwitcher" />
		/// <remarks>The Civil 3D API always uses meters by default.</remarks>
		/// <returns>The unit symbol used for stations in the Civil 3D API.</returns>
		public abstract string GetInterfaceStationUnit();
		
		/// <summary>
		/// Returns the unit symbol that is used for elevations in the Civil 3D API.
		/// </summary>
		/// <includetopic cref="SetGetPreferenceUnitSwitcher" />
		/// <remarks>The Civil 3D API always uses meters by default.</remarks>
		/// <returns>The unit symbol used for elevations in the Civil 3D API.</returns>
		public abstract string GetInterfaceElevationUnit();

		/// <summary>
		/// Returns the unit symbol that is used for angles in the Civil 3D API.
		/// </summary>
		/// <includetopic cref="SetGetPreferenceUnitSwitcher" />
		/// <remarks>The Civil 3D API always uses degrees by default.</remarks>
		/// <returns>The unit symbol used for angles in the Civil 3D API.</returns>
		public abstract string GetInterfaceAngleUnit();

		/// <summary>
		/// Returns the unit symbol that is used for lengths in the authoring tool.
		/// </summary>
		/// <remarks>
		/// The length unit is adjusted by the user via the option setting.
		/// </remarks>
		/// <returns>The unit symbol used for lengths in the authoring tool.</returns>
		public abstract string GetDisplayLengthUnit();
		
		/// <summary>
		/// Returns the unit symbol that is used for distances in the authoring tool.
		/// </summary>
		/// <remarks>
		/// The length unit is adjusted by the user via the option setting.
		/// </remarks>
		/// <returns>The unit symbol used for distances in the authoring tool.</returns>
		public abstract string GetDisplayDistanceUnit();
		
		/// <summary>
		/// Returns the unit symbol that is used for dimensions in the authoring tool.
		/// </summary>
		/// <remarks>
		/// The length unit is adjusted by the user via the option setting.
		/// </remarks>
		/// <returns>The unit symbol used for dimensions in the authoring tool.</returns>
		public abstract string GetDisplayDimensionUnit();
		
		/// <summary>
		/// Returns the unit symbol that is used for stationsin the authoring tool.
		/// </summary>
		/// <remarks>
		/// The length unit is adjusted by the user via the option setting.
		/// </remarks>
		/// <returns>The unit symbol used for stationsin the authoring tool.</returns>
		public abstract string GetDisplayStationUnit();
		
		/// <summary>
		/// Returns the unit symbol that is used for elevations in the authoring tool.
		/// </summary>
		/// <remarks>
		/// The length unit is adjusted by the user via the option setting.
		/// </remarks>
		/// <returns>The unit symbol used for elevations in the authoring tool.</returns>
		public abstract string GetDisplayElevationUnit();

		/// <summary>
		/// Returns the unit symbol that is used for angles in the authoring tool.
		/// </summary>
		/// <remarks>
		/// The angular unit is adjusted by the user via the option setting.
		/// </remarks>
		/// <returns>The unit symbol used for angles in the authoring tool.</returns>
		public abstract string GetDisplayAngleUnit();

		/// <summary>
		/// Calculates the formatted station region.
		/// </summary>
		/// <param name="value">The value.</param>
		/// <returns>Returns the formatted station region string.</returns>
		public abstract string GetDisplayRegion(double value);
	}
}
