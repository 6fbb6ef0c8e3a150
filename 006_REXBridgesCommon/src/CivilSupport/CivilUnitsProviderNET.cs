/*
 * Reads a Civil 3D document's drawing-unit and ambient settings into fields and answers the
 * units-provider queries from them. Interface queries map the drawing unit system to "m" or a foot
 * symbol, and display queries map ambient linear and angle units to symbol strings.
 * GetDisplayRegion turns a station into text through FormatDistance, which converts a meter value
 * to the station display unit, rounds it with ApplyRounding and can append a localized unit name.
 * InitializeProvider must run before the answers reflect a drawing; until then the metric and
 * degree defaults apply. Most unit fields are static, so the last provider initialized sets them
 * for all instances.
 */
namespace REX.Bridges.Common.CivilSupport
{
	using System;
	using System.Windows.Forms;
	using Autodesk.Civil;
	using Autodesk.Civil.DatabaseServices;
	using Autodesk.Civil.ApplicationServices;
	using Autodesk.Civil.Settings;
	using Autodesk.AutoCAD.Runtime;
	using Autodesk.AutoCAD.DatabaseServices;
	using Autodesk.AutoCAD.ApplicationServices;
	using Autodesk.AutoCAD.EditorInput;
	using Autodesk.AutoCAD.Colors;
	using REX.Bridges.Common.Extension;

	/// <summary>
	/// Description of BCivilUnitsProvider.
	/// </summary>
	public class CivilUnitsProviderNET : AbstractUnitsProvider
	{
		#region Private members
		/// <summary>
		/// True for any drawing unit other than metric; false until InitializeProvider runs.
		/// </summary>
		private bool m_bImperial;
		// Display units
		private static LinearUnitType m_dimensionUnit = LinearUnitType.LinearUnitMeter;
		private static LinearUnitType m_distanceUnit = LinearUnitType.LinearUnitMeter;
		private static LinearUnitType m_stationUnit = LinearUnitType.LinearUnitMeter;
		private static LinearUnitType m_elevationUnit = LinearUnitType.LinearUnitMeter;
		private static LinearUnitType m_coordinateUnit = LinearUnitType.LinearUnitMeter;
		private static AngleUnitType m_AngleUnit = AngleUnitType.AngleUnitDegrees;
		/// <summary>
		/// Station rounding and sign are per instance, unlike the static unit fields above.
		/// </summary>
		private RoundingType m_StationRounding = RoundingType.RoundingUds;
		private SignType m_Posneg = SignType.SignPositive;
		private SignType m_StationSign = SignType.SignNegative;
		// Interface units
		private static DrawingUnitType m_LengthUnit = DrawingUnitType.DrawingUnitMetric;
		private static DrawingUnitType m_DistanceUnit = DrawingUnitType.DrawingUnitMetric;
		private static DrawingUnitType m_DimensionUnit = DrawingUnitType.DrawingUnitMetric;
		private static DrawingUnitType m_StationUnit = DrawingUnitType.DrawingUnitMetric;
		private static DrawingUnitType m_ElevationUnit = DrawingUnitType.DrawingUnitMetric;
		private static AngleUnitType m_iAngleUnit = AngleUnitType.AngleUnitDegrees;
		private BExtension m_Extension;
		#endregion
		public CivilUnitsProviderNET(BExtension extension)
		{
			m_Extension = extension;
		}

		#region Initialization
		public void InitializeProvider(CivilDocument doc)
		{
			// Only DrawingUnitMetric counts as metric; every other drawing unit makes the provider
			// imperial.
			if (doc.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits ==
				DrawingUnitType.DrawingUnitMetric) {
				m_bImperial = false;
			} else {
				m_bImperial = true;
			}
			// The five interface length fields all take the single drawing unit; only the angle
			// has its own setting.
			m_DimensionUnit = doc.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits;
			m_DistanceUnit = doc.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits;
			m_StationUnit = doc.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits;
			m_ElevationUnit = doc.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits;
			m_LengthUnit = doc.Settings.DrawingSettings.UnitZoneSettings.DrawingUnits;
			m_iAngleUnit = doc.Settings.DrawingSettings.UnitZoneSettings.AngularUnits;
			// Each ambient setting is cast to its generic settings type to reach Unit; a setting
			// of another runtime type makes the cast throw InvalidCastException.
			m_dimensionUnit = ((Autodesk.Civil.Settings.SettingsAmbient.SettingsUnitNumber<Autodesk.Civil.LinearUnitType>)doc.Settings.DrawingSettings.AmbientSettings.Dimension).Unit.Value;
			m_distanceUnit = ((Autodesk.Civil.Settings.SettingsAmbient.SettingsUnitNumber<Autodesk.Civil.LinearUnitType>)doc.Settings.DrawingSettings.AmbientSettings.Distance).Unit.Value;
			m_stationUnit = ((Autodesk.Civil.Settings.SettingsAmbient.SettingsUnitFormatNumber<Autodesk.Civil.LinearUnitType, Autodesk.Civil.StationFormatType>)doc.Settings.DrawingSettings.AmbientSettings.Station).Unit.Value;
			m_elevationUnit = ((Autodesk.Civil.Settings.SettingsAmbient.SettingsUnitNumber<Autodesk.Civil.LinearUnitType>)doc.Settings.DrawingSettings.AmbientSettings.Elevation).Unit.Value;
			m_coordinateUnit = ((Autodesk.Civil.Settings.SettingsAmbient.SettingsUnitNumber<Autodesk.Civil.LinearUnitType>)doc.Settings.DrawingSettings.AmbientSettings.Coordinate).Unit.Value;
			m_AngleUnit = ((Autodesk.Civil.Settings.SettingsAmbient.SettingsUnitFormatNumber<Autodesk.Civil.AngleUnitType, Autodesk.Civil.AngleFormatType>)doc.Settings.DrawingSettings.AmbientSettings.Angle).Unit.Value;
			// Sign and rounding are read from the Station ambient setting through its unitless
			// number type.
			m_Posneg = ((Autodesk.Civil.Settings.SettingsAmbient.SettingsUnitlessNumber)doc.Settings.DrawingSettings.AmbientSettings.Station).Sign.Value;
			m_StationRounding = ((Autodesk.Civil.Settings.SettingsAmbient.SettingsUnitlessNumber)doc.Settings.DrawingSettings.AmbientSettings.Station).Rounding.Value;
			m_StationSign = ((Autodesk.Civil.Settings.SettingsAmbient.SettingsUnitlessNumber)doc.Settings.DrawingSettings.AmbientSettings.Station).Sign.Value;
		}
		#endregion

		#region Private functions
		/// <summary>
		/// Values not listed in the switch fall back to "m", as does the meter case.
		/// </summary>
		private string AsDisplayLengthUnitSymbol(LinearUnitType unit)
		{
			string strSymbol = "m";
			switch (unit) {
				case LinearUnitType.LinearUnitCentimeter:
					strSymbol = UnitSymbolCentimeter;
					break;
				case LinearUnitType.LinearUnitDecimeter:
					strSymbol = UnitSymbolDecimeter;
					break;
				case LinearUnitType.LinearUnitFoot:
					strSymbol = UnitSymbolFoot;
					break;
				case LinearUnitType.LinearUnitInch:
					strSymbol = UnitSymbolInch;
					break;
				case LinearUnitType.LinearUnitKilometer:
					strSymbol = UnitSymbolKilometer;
					break;
				case LinearUnitType.LinearUnitMeter:
					strSymbol = "m";
					break;
				case LinearUnitType.LinearUnitMile:
					strSymbol = UnitSymbolMile;
					break;
				case LinearUnitType.LinearUnitMillimeter:
					strSymbol = UnitSymbolMillimeter;
					break;
				case LinearUnitType.LinearUnitYard:
					strSymbol = UnitSymbolYard;
					break;
			}
			return strSymbol;
		}

		/// <summary>
		/// Unlisted angle units fall back to the radian symbol.
		/// </summary>
		private string AsDisplayAngleUnitSymbol(AngleUnitType unit)
		{
			string strSymbol = UnitSymbolRadian;
			switch (unit) {
				case AngleUnitType.AngleUnitDegrees:
					strSymbol = UnitSymbolDegree;
					break;
				case AngleUnitType.AngleUnitRadians:
					strSymbol = UnitSymbolRadian;
					break;
				case AngleUnitType.AngleUnitGrads:
					strSymbol = UnitSymbolGrad;
					break;
			}
			return strSymbol;
		}

		/// <summary>
		/// Only metric and English drawing units are mapped; anything else reports "m".
		/// </summary>
		private string AsInterfaceUnitSymbol(DrawingUnitType unit)
		{
			string strUnitSymbol = "m";
			switch (unit) {
				case Autodesk.Civil.Settings.DrawingUnitType.DrawingUnitMetric:
					strUnitSymbol = "m";
					break;
				case Autodesk.Civil.Settings.DrawingUnitType.DrawingUnitEnglish:
					strUnitSymbol = UnitSymbolFoot;
					break;
			}
			return strUnitSymbol;
		}

		/// <summary>
		/// Scales by 10^precision, rounds the magnitude and restores the sign, so halves round away
		/// from zero. Example with 1.25 and precision 1: 12.5 becomes 13 for RoundingUds and
		/// RoundingUp and 12 for RoundingDown, giving "1.3" or "1.2"; -1.25 with RoundingUds gives
		/// "-1.3".
		/// </summary>
		private string ApplyRounding(double val, int precision, RoundingType roundStyle)
		{
			double factPrecission = 1.0 * Math.Pow(10, precision);
			double dX = val * factPrecission;
			double abs = 0.0;
			double sign = 0.0;
			abs = Math.Abs(dX);
			// Math.Sign of zero is 0, so a zero input stays zero under every style.
			sign = Math.Sign(dX);

			// Any other RoundingType leaves the scaled value unrounded.
			switch (roundStyle) {
				case RoundingType.RoundingUds:
					dX = sign * Math.Floor(abs + 0.5);
					break;
				case RoundingType.RoundingDown:
					dX = sign * Math.Floor(abs);
					break;
				case RoundingType.RoundingUp:
					dX = sign * Math.Ceiling(abs);
					break;
			}
			// double.ToString uses the current culture for the decimal separator and drops
			// trailing zeros, so 1.30 prints as "1.3".
			return (dX / factPrecission).ToString();
		}
		#endregion

		#region Public methods
		/// <summary>
		/// The input is treated as meters and always shown in the station display unit, whatever
		/// quantity it is. Example: 0.25 with centimeters and precision 4 gives 25, rounded to
		/// "25", then a space and the cm resource string when showUnitSymbol is set.
		/// </summary>
		public string FormatDistance(double value,
			int precision,
			RoundingType rounding,
			SignType sign,
			bool showUnitSymbol)
		{
			double displayedValue = value;
			// Only the magnitude is formatted, so a negative value prints without a minus sign.
			displayedValue = Math.Abs(value);

			string strReturn = string.Empty;
			// A station unit missing from this switch leaves the result empty.
			switch (m_stationUnit) {
				case LinearUnitType.LinearUnitCentimeter:
					displayedValue *= 100.0;
					strReturn = ApplyRounding(displayedValue, precision, rounding);
					if (showUnitSymbol) {
						strReturn += " " + Resources.Strings.BCivilRoadDefinitionForm.cm;
					}
					break;
				case LinearUnitType.LinearUnitDecimeter:
					displayedValue *= 10.0;
					strReturn = ApplyRounding(displayedValue, precision, rounding);
					if (showUnitSymbol) {
						strReturn += " " + Resources.Strings.BCivilRoadDefinitionForm.dm;
					}
					break;
				case LinearUnitType.LinearUnitFoot:
					displayedValue *= 3.28083;
					strReturn = ApplyRounding(displayedValue, precision, rounding);
					if (showUnitSymbol) {
						strReturn += " " + Resources.Strings.BCivilRoadDefinitionForm.ft;
					}
					break;
				case LinearUnitType.LinearUnitInch:
					// The inch, mile and yard paths divide by 0.3048006096012 meters per foot,
					// while the foot path multiplies by 3.28083, so results across these units can
					// differ slightly in the last digits.
					displayedValue = displayedValue * 12.0 / 0.3048006096012;
					strReturn = ApplyRounding(displayedValue, precision, rounding);
					if (showUnitSymbol) {
						strReturn += " " + Resources.Strings.BCivilRoadDefinitionForm.inch;
					}
					break;
				case LinearUnitType.LinearUnitKilometer:
					displayedValue /= 1000.0;
					strReturn = ApplyRounding(displayedValue, precision, rounding);
					if (showUnitSymbol) {
						strReturn += " " + Resources.Strings.BCivilRoadDefinitionForm.km;
					}
					break;
				case LinearUnitType.LinearUnitMeter:
					strReturn = ApplyRounding(displayedValue, precision, rounding);
					if (showUnitSymbol) {
						strReturn += " " + Resources.Strings.BCivilRoadDefinitionForm.m;
					}
					break;
				case LinearUnitType.LinearUnitMile:
					// Meters divided by the foot length give feet; dividing by 3 gives yards and
					// by 1760 gives miles.
					displayedValue = displayedValue / 1760.0 / 3.0 / 0.3048006096012;
					strReturn = ApplyRounding(displayedValue, precision, rounding);
					if (showUnitSymbol) {
						strReturn += " " + Resources.Strings.BCivilRoadDefinitionForm.mile;
					}
					break;
				case LinearUnitType.LinearUnitMillimeter:
					displayedValue = displayedValue * 1000.0;
					strReturn = ApplyRounding(displayedValue, precision, rounding);
					if (showUnitSymbol) {
						strReturn += " " + Resources.Strings.BCivilRoadDefinitionForm.mm;
					}
					break;
				case LinearUnitType.LinearUnitYard:
					displayedValue = displayedValue / 3.0 / 0.3048006096012;
					strReturn = ApplyRounding(displayedValue, precision, rounding);
					if (showUnitSymbol) {
						strReturn += " " + Resources.Strings.BCivilRoadDefinitionForm.yd;
					}
					break;
			}
			return strReturn;
		}
		#endregion

		#region IUnitsProvider interface members
		public override bool IsImperial
		{
			get {
				return m_bImperial;
			}
		}

		public override string GetInterfaceLengthUnit()
		{
			return AsInterfaceUnitSymbol(m_LengthUnit);
		}

		public override string GetInterfaceDistanceUnit()
		{
			return AsInterfaceUnitSymbol(m_DistanceUnit);
		}

		public override string GetInterfaceDimensionUnit()
		{
			return AsInterfaceUnitSymbol(m_DimensionUnit);
		}

		public override string GetInterfaceStationUnit()
		{
			return AsInterfaceUnitSymbol(m_StationUnit);
		}

		public override string GetInterfaceElevationUnit()
		{
			return AsInterfaceUnitSymbol(m_ElevationUnit);
		}

		/// <summary>
		/// The drawing's angular unit is an AngleUnitType, so it shares the display angle mapping.
		/// </summary>
		public override string GetInterfaceAngleUnit()
		{
			return AsDisplayAngleUnitSymbol(m_iAngleUnit);
		}

		/// <summary>
		/// Display length is reported in the ambient coordinate unit.
		/// </summary>
		public override string GetDisplayLengthUnit()
		{
			return AsDisplayLengthUnitSymbol(m_coordinateUnit);
		}

		public override string GetDisplayDistanceUnit()
		{
			return AsDisplayLengthUnitSymbol(m_distanceUnit);
		}

		public override string GetDisplayDimensionUnit()
		{
			return AsDisplayLengthUnitSymbol(m_dimensionUnit);
		}

		public override string GetDisplayStationUnit()
		{
			return AsDisplayLengthUnitSymbol(m_stationUnit);
		}

		/// <summary>
		/// Station text uses four decimals, the drawing's station rounding and the unit name; the
		/// sign passed in does not restore a minus, because FormatDistance formats the absolute
		/// value.
		/// </summary>
		public override string GetDisplayRegion(double value)
		{
			return FormatDistance(value, 4, m_StationRounding, m_Posneg, true);
		}

		public override string GetDisplayElevationUnit()
		{
			return AsDisplayLengthUnitSymbol(m_elevationUnit);
		}

		public override string GetDisplayAngleUnit()
		{
			return AsDisplayAngleUnitSymbol(m_AngleUnit);
		}
		#endregion
	}
}
