/*
 * Converts, rounds and formats bridge parameter values between base units, display units and
 * interface (host product) units. It covers angle, length, station, slope, number and percent
 * kinds. The constructor caches unit display names, imperial flags and rounding precisions from
 * the extension's units. It also chooses feet or metres for stations to follow the length unit
 * system. The dispatch methods switch on IBType.Type and delegate to the per-kind methods; a kind
 * matching no branch yields 0, 0.1 or null. Stations and slopes are converted with their own unit
 * strings through CalculateFromBase and CalculateToBase rather than a units category. The Add
 * methods register controls with the dynamic format manager using the matching display definition.
 */
using System;


using REX.Common;

using REX.Bridges.Common.Bridge;
using REX.Bridges.Common.Collections;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Extension
{
    public class BExtensionUnitsBridge : BExtensionObject
    {
        #region Fields

        //Cached display names for units.
        private string _angleName;
        private string _lengthName;

        /// <summary>
        /// Category names used as keys for every angle and length call to the units service.
        /// </summary>
        public static readonly string AngleCategoryName = REXUnits.GetUnitName(REXUnits.EnumUnits.ANGLE);
        public static readonly string LengthCategoryName = REXUnits.GetUnitName(REXUnits.EnumUnits.LENGTH);

        /// <summary>
        /// Station unit string and rounding step, both written only by SetStationUnitsSystem.
        /// </summary>
        private string _unitDefinitionStation;
        private double _roundStation;
        /// <summary>
        /// Slope unit string and rounding step, fixed in the constructor to an empty string and
        /// 0.001.
        /// </summary>
        private string _unitDefinitionSlope;
        private double _roundSlope;

        //Cached display for imperial vs metric.
        private bool _isImperialAngle;
        private bool _isImperialLength;

        //Precision for rounding
        private double _roundAngle;
        /// <summary>
        /// Interface precisions are the display precisions converted to the host product's units,
        /// or 0.001 in the IFC_BRIDGEDESIGN product.
        /// </summary>
        private double _roundAngleInterface;
        private double _roundLength;
        private double _roundLengthInterface;


        #endregion

        #region Constructors

        public BExtensionUnitsBridge(BExtension extension)
            : base(extension)
        {

            // Both names are taken once here, so later unit changes in the extension are not seen
            // by this object.
            _angleName = this.Extension.Units.DisplayName(AngleCategoryName, 1.0, true);
            _lengthName = this.Extension.Units.DisplayName(LengthCategoryName, 1.0, true);
            _isImperialAngle = this.Extension.Units.DisplayUnitSystem(AngleCategoryName) == Autodesk.REX.Common.REXUnitsSystemType.REX_UNITS_SYSTEM_IMPERIAL;
            _isImperialLength = this.Extension.Units.DisplayUnitSystem(LengthCategoryName) == Autodesk.REX.Common.REXUnitsSystemType.REX_UNITS_SYSTEM_IMPERIAL;

            // For the IFC_BRIDGEDESIGN product, interface precisions are fixed at 0.001 instead of
            // converting the display precision with D2I.
            bool isBim = this.Extension.Context.Product.Type == Autodesk.REX.Common.REXInterfaceType.IFC_BRIDGEDESIGN;

            _roundAngle = this.Extension.Units.UnitsBase.Precision(AngleCategoryName);
            _roundAngleInterface = isBim ? 0.001 : this.Extension.Units.D2I(_roundAngle, AngleCategoryName, this.Extension.ThisContext.Product.Type);
            _roundLength = this.Extension.Units.UnitsBase.Precision(LengthCategoryName);
            _roundLengthInterface = isBim ? 0.001 : this.Extension.Units.D2I(_roundLength, LengthCategoryName, this.Extension.ThisContext.Product.Type);

            // Stations follow the length system: imperial gives "ft" with step 0.0001, metric
            // gives "m" with step 0.001.
            this.SetStationUnitsSystem(_isImperialLength);

            _roundSlope = 0.001;
            _unitDefinitionSlope = System.String.Empty;
        }

        #endregion

        #region Precision

        /// <summary>
        /// Angle and length precisions are converted to base units with the cached display names,
        /// while station and slope steps are returned unconverted; any other kind gets 0.1.
        /// </summary>
        public virtual double GetPrecision(IBType unitType)
        {
            double result = 0.1;
            if (unitType.Type == typeof(IBAngle))
            {
                result = this.Extension.Units.UnitsBase.Base(this.PrecisionDisplayAngle, this.AngleName);
            }
            else if (unitType.Type == typeof(IBLength))
            {
                result = this.Extension.Units.UnitsBase.Base(this.PrecisionDisplayLength, this.LengthName);
            }
            else if (unitType.Type == typeof(IBStation))
            {
                result = this.PrecisionStation;
            }
            else if (unitType.Type == typeof(IBSlope))
            {
                result = this.PrecisionSlope;
            }

            return result;
        }

        /// <summary>
        /// Same dispatch as GetPrecision but returns the display precisions without conversion.
        /// </summary>
        public virtual double GetDisplayPrecision(IBType unitType)
        {
            double result = 0.1;
            if (unitType.Type == typeof(IBAngle))
            {
                result = this.PrecisionDisplayAngle;
            }
            else if (unitType.Type == typeof(IBLength))
            {
                result = this.PrecisionDisplayLength;
            }
            else if (unitType.Type == typeof(IBStation))
            {
                result = this.PrecisionStation;
            }
            else if (unitType.Type == typeof(IBSlope))
            {
                result = this.PrecisionSlope;
            }

            return result;
        }

        #endregion

        #region Station

        /// <summary>
        /// Can be called again later to switch station units; every later station conversion,
        /// format and display definition reads the new values.
        /// </summary>
        public virtual void SetStationUnitsSystem(bool imperial)
        {
            _unitDefinitionStation = imperial ? "ft" : "m";
            _roundStation = imperial ? 0.0001 : 0.001;
        }

        #endregion

        #region Dyanmic Formatted Controls

        public virtual bool AddAngle(Autodesk.REX.Controls.Common.IUnitObject unitObject)
        {
            REXDFM.DisplayDefinition format = this.GetDisplayDefinitionAngle();
            // The middle argument 1 is passed the same way by every Add method.
            bool result = this.Extension.DFM.AddDisplayUnitObject(unitObject, REXUnits.EnumUnits.ANGLE, 1, format);

            return result;
        }

        public virtual bool AddNumber(Autodesk.REX.Controls.Common.IUnitObject unitObject)
        {
            REXDFM.DisplayDefinition format = GetDisplayDefinitionNumber();
            bool result = this.Extension.DFM.AddDisplayUnitObject(unitObject, REXUnits.EnumUnits.NUMBER, 1, format);

            return result;
        }

        public virtual bool AddLength(Autodesk.REX.Controls.Common.IUnitObject unitObject)
        {
            REXDFM.DisplayDefinition format = this.GetDisplayDefinitionLength();
            bool result = this.Extension.DFM.AddDisplayUnitObject(unitObject, REXUnits.EnumUnits.LENGTH, 1, format);

            return result;
        }

        public virtual bool AddStation(Autodesk.REX.Controls.Common.IUnitObject unitObject)
        {
            REXDFM.DisplayDefinition format = this.GetDisplayDefinitionStation();
            // Stations register under the LENGTH category but with their custom station
            // definition, so the control shows the station unit string and step.
            bool result = this.Extension.DFM.AddDisplayUnitObject(unitObject, REXUnits.EnumUnits.LENGTH, 1, format);

            return result;
        }

        public virtual bool AddSlope(Autodesk.REX.Controls.Common.IUnitObject unitObject)
        {
            REXDFM.DisplayDefinition format = this.GetDisplayDefinitionSlope();
            // Slopes also register under LENGTH, with the slope definition's empty unit string and
            // 0.001 step.
            bool result = this.Extension.DFM.AddDisplayUnitObject(unitObject, REXUnits.EnumUnits.LENGTH, 1, format);

            return result;
        }

        public virtual bool Remove(Autodesk.REX.Controls.Common.IUnitObject unitObject)
        {
            bool result = this.Extension.DFM.RemoveUnitObject(unitObject);

            return result;
        }

        #endregion

        #region Display

        public virtual double AsDisplayAngle(double value)
        {
            double result = this.Extension.Units.Display(value, BExtensionUnitsBridge.AngleCategoryName);

            return result;
        }

        public virtual double AsDisplayLength(double value)
        {
            double result = this.Extension.Units.Display(value, BExtensionUnitsBridge.LengthCategoryName);

            return result;
        }

        public virtual double AsDisplayPercent(double value)
        {
            double result = this.Extension.Units.Display(value, REXUnits.EnumUnits.PERCENT);

            return result;
        }

        public virtual double AsDisplayStation(double value)
        {
            // Converts with the station unit string directly, not through the length display
            // category.
            double result = this.AsStation(value);

            return result;
        }

        public virtual double AsDisplaySlope(double value)
        {
            double result = this.AsSlope(value);

            return result;
        }

        /// <summary>
        /// Number values pass through unchanged; a kind matching no branch returns 0.
        /// </summary>
        public virtual double AsDisplay(double value, IBType unitType)
        {
            double result = 0;
            if (unitType.Type == typeof(IBAngle)) { result = this.AsDisplayAngle(value); }
            else if (unitType.Type == typeof(IBLength)) { result = this.AsDisplayLength(value); }
            else if (unitType.Type == typeof(IBStation)) { result = this.AsDisplayStation(value); }
            else if (unitType.Type == typeof(IBNumber)) { result = value; }
            else if (unitType.Type == typeof(IBPercent)) { result = this.AsDisplayPercent(value); }
            else if (unitType.Type == typeof(IBSlope)) { result = this.AsDisplaySlope(value); }

            return result;
        }

        #endregion

        #region Interface

        /// <summary>
        /// Expects display values for stations: the station branch first turns display station
        /// units into base with FromStation, then into interface length. Slopes are returned
        /// unchanged.
        /// </summary>
        public virtual double AsInterface(double value, IBType unitType)
        {
            double result = 0;
            if (unitType.Type == typeof(IBAngle)) { result = this.AsInterfaceAngle(value); }
            else if (unitType.Type == typeof(IBLength)) { result = this.AsInterfaceLength(value); }
            else if (unitType.Type == typeof(IBStation)) { result = this.AsInterfaceLength(this.FromStation(value)); }
            else if (unitType.Type == typeof(IBNumber)) { result = value; }
            else if (unitType.Type == typeof(IBPercent)) { result = this.Extension.Units.Interface(value, REXUnits.EnumUnits.PERCENT, this.ThisContext.Product.Type); }
            else if (unitType.Type == typeof(IBSlope)) { result = value; }

            return result;
        }

        public virtual double AsInterfaceAngle(double value)
        {
            double result = this.Extension.Units.Interface(value, BExtensionUnitsBridge.AngleCategoryName, this.Extension.Context.Product.Type);

            return result;
        }

        public virtual double AsInterfaceLength(double value)
        {
            double result = this.Extension.Units.Interface(value, BExtensionUnitsBridge.LengthCategoryName, this.Extension.Context.Product.Type);

            return result;
        }

        #endregion

        #region Bridge

        /// <summary>
        /// Converts a value in base units to display stations.
        /// </summary>
        /// <param name="value">In base units.</param>
        /// <returns>The station value in display units.</returns>
        public virtual double AsStation(double value)
        {
            // Converts with the station unit string ("m" or "ft") instead of the user's length
            // display settings.
            double result = this.Extension.Units.CalculateFromBase(value, 1.0, this.UnitDefinitionStation);

            return result;
        }

        public virtual double AsSlope(double value)
        {
            // The slope unit string is empty, so the result depends on how CalculateFromBase
            // treats an empty unit definition.
            double result = this.Extension.Units.CalculateFromBase(value, 1.0, this.UnitDefinitionSlope);

            return result;
        }

        #endregion

        #region Format

        public virtual string FormatAngle(double value, bool forceUnits)
        {
            // Takes a base-unit value; the units service does the display conversion and rounding.
            string result = this.Extension.Units.DisplayTextFromBase(value, BExtensionUnitsBridge.AngleCategoryName, 1, forceUnits);

            return result;
        }

        public virtual string FormatAngle(double value)
        {
            return this.FormatAngle(value, false);
        }

        public virtual string FormatLength(double value, bool forceUnits)
        {
            string result = this.Extension.Units.DisplayTextFromBase(value, BExtensionUnitsBridge.LengthCategoryName, 1, forceUnits);

            return result;
        }

        public virtual string FormatLength(double value)
        {
            return this.FormatLength(value, false);
        }

        public virtual string FormatNumber(double value)
        {
            // Number text ignores unit settings; the step 1.0 and the other arguments are fixed.
            string result = Autodesk.REX.Controls.Common.NumberText.Format(value, Autodesk.REX.Controls.Common.EControlType.Double, 1.0, 0, false, null);

            return result;
        }

        public virtual string FormatPercent(double value)
        {
            double display = this.AsDisplayPercent(value);
            string result = this.Extension.Units.FormatDisplayValue(REXUnits.EnumUnits.PERCENT, display);

            return result;
        }

        public virtual string FormatSlope(double value)
        {
            double displayNumber = this.AsDisplaySlope(value);
            // Rounded with the 0.001 slope step, with no unit text appended.
            string result = Autodesk.REX.Controls.Common.NumberText.Format(displayNumber, Autodesk.REX.Controls.Common.EControlType.Double, this.PrecisionSlope, 0, false, null);
            return result;
        }

        public virtual string FormatStation(double value)
        {
            double displayNumber = this.AsDisplayStation(value);
            // Example: in metric, the value is converted to metres, formatted with step 0.001, and
            // " m" is appended.
            string result = Autodesk.REX.Controls.Common.NumberText.Format(displayNumber, Autodesk.REX.Controls.Common.EControlType.Double, this.PrecisionStation, 0, false, null);
            result = result + " " + this.UnitDefinitionStation;

            return result;
        }

        public virtual string FormatXyz(BXyz value)
        {
            // Each coordinate is formatted as a base-unit length and inserted into the resource
            // format string.
            string result = string.Format(REX.Bridges.Common.Resources.Strings.Formats.BXyz, FormatLength(value.X), FormatLength(value.Y), FormatLength(value.Z));

            return result;
        }

        public virtual string FormatXyz(RoadDataModel.Common.SpaceXYZ value)
        {
            // Relies on a conversion from SpaceXYZ to BXyz defined outside this file.
            return this.FormatXyz((BXyz)value);
        }

        public virtual string Format(double value, BType<IBUnit> unitType)
        {
            string result = null;
            if (unitType.Type == typeof(IBAngle)) { result = this.FormatAngle(value); }
            else if (unitType.Type == typeof(IBLength)) { result = this.FormatLength(value); }
            else if (unitType.Type == typeof(IBStation)) { result = this.FormatStation(value); }
            else if (unitType.Type == typeof(IBNumber)) { result = this.FormatNumber(value); }
            else if (unitType.Type == typeof(IBPercent)) { result = this.FormatPercent(value); }
            else if (unitType.Type == typeof(IBSlope)) { result = this.FormatSlope(value); }

            return result;
        }

        /// <summary>
        /// forceUnits affects only angle and length; the other kinds format as in the two-argument
        /// overload.
        /// </summary>
        public virtual string Format(double value, BType<IBUnit> unitType, bool forceUnits)
        {
            string result = null;
            if (unitType.Type == typeof(IBAngle)) { result = this.FormatAngle(value, forceUnits); }
            else if (unitType.Type == typeof(IBLength)) { result = this.FormatLength(value, forceUnits); }
            else if (unitType.Type == typeof(IBStation)) { result = this.FormatStation(value); }
            else if (unitType.Type == typeof(IBNumber)) { result = this.FormatNumber(value); }
            else if (unitType.Type == typeof(IBPercent)) { result = this.FormatPercent(value); }
            else if (unitType.Type == typeof(IBSlope)) { result = this.FormatSlope(value); }

            return result;
        }

        #endregion

        #region Display

        public virtual double FromDisplayAngle(double value)
        {
            // Inverse of AsDisplayAngle, passing the same factor 1.0 to the units service.
            double result = this.Extension.Units.Base(value, BExtensionUnitsBridge.AngleCategoryName, 1.0);

            return result;
        }

        public virtual double FromDisplayLength(double value)
        {
            double result = this.Extension.Units.Base(value, BExtensionUnitsBridge.LengthCategoryName, 1.0);

            return result;
        }

        public virtual double FromDisplayStation(double value)
        {
            double result = this.FromStation(value);
            return result;
        }

        public virtual double FromDisplaySlope(double value)
        {
            double result = this.FromSlope(value);
            return result;
        }

        /// <summary>
        /// Inverse of AsDisplay: display values back to base units; a kind matching no branch
        /// returns 0.
        /// </summary>
        public virtual double FromDisplay(double value, BType<IBUnit> unitType)
        {
            double result = 0;
            if (unitType.Type == typeof(IBAngle)) { result = this.FromDisplayAngle(value); }
            else if (unitType.Type == typeof(IBLength)) { result = this.FromDisplayLength(value); }
            else if (unitType.Type == typeof(IBStation)) { result = this.FromDisplayStation(value); }
            else if (unitType.Type == typeof(IBNumber)) { result = value; }
            else if (unitType.Type == typeof(IBPercent)) { result = this.Extension.Units.Base(value, REXUnits.EnumUnits.PERCENT); }
            else if (unitType.Type == typeof(IBSlope)) { result = this.FromDisplaySlope(value); }

            return result;
        }

        #endregion

        #region Interface

        public virtual double FromInterfaceAngle(double value)
        {
            double result = this.Extension.Units.Base(value, BExtensionUnitsBridge.AngleCategoryName, 1.0, this.Extension.Context.Product.Type);

            return result;
        }

        public virtual double FromInterfaceLength(double value)
        {
            double result = this.Extension.Units.Base(value, BExtensionUnitsBridge.LengthCategoryName, 1.0, this.Extension.Context.Product.Type);

            return result;
        }

        /// <summary>
        /// For stations this is the counterpart of AsInterface: interface length to base, then base
        /// to station units with AsStation. Slopes and numbers pass through unchanged.
        /// </summary>
        public virtual double FromInterface(double value, IBType unitType)
        {
            double result = 0;
            if (unitType.Type == typeof(IBAngle)) { result = this.FromInterfaceAngle(value); }
            else if (unitType.Type == typeof(IBLength)) { result = this.FromInterfaceLength(value); }
            else if (unitType.Type == typeof(IBStation)) { result = this.AsStation(this.FromInterfaceLength(value)); }
            else if (unitType.Type == typeof(IBNumber)) { result = value; }
            else if (unitType.Type == typeof(IBPercent)) { result = this.Extension.Units.Base(value, REXUnits.EnumUnits.PERCENT, this.ThisContext.Product.Type); }
            else if (unitType.Type == typeof(IBSlope)) { result = value; }

            return result;
        }

        #endregion

        #region Station

        /// <summary>
        /// Converts a station value in display units to base units.
        /// </summary>
        /// <param name="value">In display station units.</param>
        /// <returns>The value in base units.</returns>
        public virtual double FromStation(double value)
        {
            // Inverse of AsStation, using the same unit string, so a station round-trips when the
            // unit system is not changed in between.
            double result = this.Extension.Units.CalculateToBase(value, 1.0, this.UnitDefinitionStation);

            return result;
        }

        public virtual double FromSlope(double value)
        {
            double result = this.Extension.Units.CalculateToBase(value, 1.0, this.UnitDefinitionSlope);

            return result;
        }

        #endregion

        #region Display Definitions

        public virtual REXDFM.DisplayDefinition GetDisplayDefinitionAngle()
        {
            REXDFM.DisplayDefinition result = new REXDFM.DisplayDefinition(
                                                this.Extension.Units, BExtensionUnitsBridge.AngleCategoryName, 1.0);

            return result;
        }

        public virtual REXDFM.DisplayDefinition GetDisplayDefinitionLength()
        {
            REXDFM.DisplayDefinition result = new REXDFM.DisplayDefinition(
                                                this.Extension.Units, BExtensionUnitsBridge.LengthCategoryName, 1.0);

            return result;
        }

        public virtual REXDFM.DisplayDefinition GetDisplayDefinitionStation()
        {
            // Starts from the length definition, then overrides display type, rounding and unit
            // text; both branches set the same fields, and the feet or metres difference comes
            // from the values stored by SetStationUnitsSystem.
            REXDFM.DisplayDefinition result = this.GetDisplayDefinitionLength();

            string unitDefinition = this.UnitDefinitionStation;
            if (this.IsImperialLength)
            {
                result.DisplayType = Autodesk.REX.Common.REXUnitsDisplayTypes.REX_CUSTOM;
                result.RoundingIncrement = this.PrecisionStation;
                // The unit symbol is set to the same string as the definition, and only when the
                // definition differs.
                if (result.UnitDefinition != unitDefinition)
                {
                    result.UnitDefinition = unitDefinition;
                    result.UnitSymbol = unitDefinition;
                }
            }
            else
            {
                result.DisplayType = Autodesk.REX.Common.REXUnitsDisplayTypes.REX_CUSTOM;
                result.RoundingIncrement = this.PrecisionStation;
                if (result.UnitDefinition != unitDefinition)
                {
                    result.UnitDefinition = unitDefinition;
                    result.UnitSymbol = unitDefinition;
                }
            }

            return result;
        }

        public virtual REXDFM.DisplayDefinition GetDisplayDefinitionSlope()
        {
            // Built with the parameterless constructor, so the slope definition is not tied to any
            // units category.
            REXDFM.DisplayDefinition result = new REXDFM.DisplayDefinition();

            string unitDefinition = this.UnitDefinitionSlope;
            result.DisplayType = Autodesk.REX.Common.REXUnitsDisplayTypes.REX_CUSTOM;
            result.RoundingIncrement = this.PrecisionSlope;
            if (result.UnitDefinition != unitDefinition)
            {
                result.UnitDefinition = unitDefinition;
                result.UnitSymbol = unitDefinition;
            }

            return result;
        }

        public virtual REXDFM.DisplayDefinition GetDisplayDefinitionNumber()
        {
            REXDFM.DisplayDefinition result = new REXDFM.DisplayDefinition(
                                                this.Extension.Units, REXUnits.EnumUnits.NUMBER, 1.0);

            result.DisplayType = Autodesk.REX.Common.REXUnitsDisplayTypes.REX_CUSTOM;
            // Numbers display in whole steps of 1.0 with no unit text.
            result.RoundingIncrement = 1.0;
            result.UnitDefinition = System.String.Empty;
            result.UnitSymbol = System.String.Empty;

            return result;
        }

        public virtual REXDFM.DisplayDefinition GetDisplayDefinitionText()
        {
            REXDFM.DisplayDefinition result = new REXDFM.DisplayDefinition(
                                                this.Extension.Units, REXUnits.EnumUnits.TEXT, 1.0);

            return result;
        }

        public virtual REXDFM.DisplayDefinition GetDisplayDefinitionPercent()
        {
            REXDFM.DisplayDefinition result = new REXDFM.DisplayDefinition(
                                                this.Extension.Units, REXUnits.EnumUnits.PERCENT, 1.0);

            result.DisplayType = Autodesk.REX.Common.REXUnitsDisplayTypes.REX_CUSTOM;
            // Percent keeps its category unit text but rounds to 0.001.
            result.RoundingIncrement = 0.001;

            return result;
        }

        /// <summary>
        /// Only dispatcher with an IBText branch; a kind matching no branch returns null.
        /// </summary>
        public virtual REXDFM.DisplayDefinition GetDisplayDefinition(BType<IBUnit> unitType)
        {
            REXDFM.DisplayDefinition result = null;
            if (unitType.Type == typeof(IBAngle)) { result = this.GetDisplayDefinitionAngle(); }
            else if (unitType.Type == typeof(IBLength)) { result = this.GetDisplayDefinitionLength(); }
            else if (unitType.Type == typeof(IBStation)) { result = this.GetDisplayDefinitionStation(); }
            else if (unitType.Type == typeof(IBNumber)) { result = this.GetDisplayDefinitionNumber(); }
            else if (unitType.Type == typeof(IBPercent)) { result = this.GetDisplayDefinitionPercent(); }
            else if (unitType.Type == typeof(IBSlope)) { result = this.GetDisplayDefinitionSlope(); }
            else if (unitType.Type == typeof(IBText)) { result = this.GetDisplayDefinitionText(); }

            return result;
        }

        #endregion

        #region Round

        public virtual double RoundDisplayAngle(double value)
        {
            // Every Round method delegates to BComparer.Round with the matching cached precision.
            double result = BComparer.Round(value, this.PrecisionDisplayAngle);

            return result;
        }

        public virtual double RoundInterfaceAngle(double value)
        {
            double result = BComparer.Round(value, this.PrecisionInterfaceAngle);

            return result;
        }

        public virtual double RoundDisplayLength(double value)
        {
            double result = BComparer.Round(value, this.PrecisionDisplayLength);

            return result;
        }

        public virtual double RoundInterfaceLength(double value)
        {
            double result = BComparer.Round(value, this.PrecisionInterfaceLength);

            return result;
        }

        public virtual double RoundStation(double value)
        {
            double result = BComparer.Round(value, this.PrecisionStation);

            return result;
        }

        public virtual double RoundSlope(double value)
        {
            double result = BComparer.Round(value, this.PrecisionSlope);

            return result;
        }

        /// <summary>
        /// Formats a length value given in interface units.
        /// </summary>
        public virtual string FormatInterfaceLength(double value)
        {
            // The interface value is converted to base units first, because FormatLength expects a
            // base value.
            double displayValue = FromInterfaceLength(value);
            string result = FormatLength(displayValue);

            return result;
        }

        public virtual string FormatInterfaceAngle(double value)
        {
            double displayValue = FromInterfaceAngle(value);
            string result = FormatAngle(displayValue);

            return result;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Read-only views of the values cached in the constructor and in SetStationUnitsSystem.
        /// </summary>
        public virtual string AngleName { get { return _angleName; } }
        public virtual string LengthName { get { return _lengthName; } }

        public virtual string UnitDefinitionStation { get { return _unitDefinitionStation; } }
        public virtual double PrecisionStation { get { return _roundStation; } }

        public virtual string UnitDefinitionSlope { get { return _unitDefinitionSlope; } }
        public virtual double PrecisionSlope { get { return _roundSlope; } }

        public virtual bool IsImperialAngle { get { return _isImperialAngle; } }
        public virtual bool IsImperialLength { get { return _isImperialLength; } }

        public virtual double PrecisionDisplayAngle { get { return _roundAngle; } }
        public virtual double PrecisionInterfaceAngle { get { return _roundAngleInterface; } }
        public virtual double PrecisionDisplayLength { get { return _roundLength; } }
        public virtual double PrecisionInterfaceLength { get { return _roundLengthInterface; } }


        #endregion
    }

}
