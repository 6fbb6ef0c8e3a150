/*
 * Provides Civil 3D unit handling on top of the context-less units bridge, taking unit names and
 * region text from a CivilUnitsProviderNET built for the extension. The constructor sets the
 * station unit system from that provider's IsImperial flag. Display length and station conversions
 * defer to the interface and station conversions. Display definitions keep the base settings but
 * substitute the provider's unit strings.
 */
using Autodesk.AutoCAD.Geometry;
using ACadDBObjs = Autodesk.AutoCAD.DatabaseServices;
using ACadGeom = Autodesk.AutoCAD.Geometry;
using ACadGraph = Autodesk.AutoCAD.GraphicsInterface;
using ACadNet = Autodesk.AutoCAD.Runtime;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.CivilSupport;
using Autodesk.REX.Common;

namespace REX.Bridges.Common.Extension.Civil3D
{
    public class BExtensionCivilUnitsBridge : REX.Bridges.Common.CivilSupport.BExtensionUnitsContextLess
    {
        public BExtensionCivilUnitsBridge(BExtension extension) 
            : base(extension)
        {
            // The provider must exist before SetStationUnitsSystem reads its IsImperial flag.
            this.civilUnits = new CivilUnitsProviderNET(extension);
            SetStationUnitsSystem(this.civilUnits.IsImperial);
        }

        /// <summary>
        /// Uses the provider's region text, falling back to value.ToString() when the provider has
        /// been set to null.
        /// </summary>
        public string AsDisplayRegion(double value)
        {
            if (this.civilUnits != null)
            {
                return this.civilUnits.GetDisplayRegion(value);
            }
            else
            {
                return value.ToString();
            }            
        }

        /// <summary>
        /// Write-only. A new provider affects later region text and display definitions, but the
        /// station unit system chosen in the constructor stays as it was.
        /// </summary>
        public AbstractUnitsProvider UnitsFormatProvider
        {
            set
            {
                this.civilUnits = value;
            }
        }

        /// <summary>
        /// Display and interface lengths are treated as the same quantity, and FromDisplayLength
        /// mirrors this.
        /// </summary>
        public override double AsDisplayLength(double value)
        {
            return this.AsInterfaceLength(value);
        }

        public override double FromDisplayLength(double value)
        {
            return this.FromInterfaceLength(value);
        }

        /// <summary>
        /// The outgoing station is rounded by NumberText.Round with a 0.0001 step argument, while
        /// FromDisplayStation converts back without rounding.
        /// </summary>
        public override double AsDisplayStation(double value)
        {
            return Autodesk.REX.Controls.Common.NumberText.Round(this.AsStation(value), Autodesk.REX.Controls.Common.EControlType.Double, 0.0001, 0);
        }

        public override double FromDisplayStation(double value)
        {
            return this.FromStation(value);
        }
        

        /// <summary>
        /// Only UnitDefinition is replaced; the angle unit symbol stays as the base class set it.
        /// </summary>
        public override REX.Common.REXDFM.DisplayDefinition GetDisplayDefinitionAngle()
        {
            REX.Common.REXDFM.DisplayDefinition ddAngle = base.GetDisplayDefinitionAngle();
            ddAngle.UnitDefinition = this.civilUnits.GetDisplayAngleUnit();
            return ddAngle;
        }

        /// <summary>
        /// The unit definition and the symbol both receive the same interface length unit string
        /// from the provider; the station definition below does the same.
        /// </summary>
        public override REX.Common.REXDFM.DisplayDefinition GetDisplayDefinitionLength()
        {
            REX.Common.REXDFM.DisplayDefinition ddLength = base.GetDisplayDefinitionLength();
            ddLength.UnitDefinition = this.civilUnits.GetInterfaceLengthUnit();
            ddLength.UnitSymbol = this.civilUnits.GetInterfaceLengthUnit();
            return ddLength;
        }

        public override REX.Common.REXDFM.DisplayDefinition GetDisplayDefinitionStation()
        {
            REX.Common.REXDFM.DisplayDefinition ddStation = base.GetDisplayDefinitionStation();
            ddStation.UnitDefinition = this.civilUnits.GetInterfaceStationUnit();
            ddStation.UnitSymbol = this.civilUnits.GetInterfaceStationUnit();
            return ddStation;
        }

        /// <summary>
        /// Slope keeps the base definition unchanged, with no unit string from the provider.
        /// </summary>
        public override REX.Common.REXDFM.DisplayDefinition GetDisplayDefinitionSlope()
        {
            REX.Common.REXDFM.DisplayDefinition ddSlope = base.GetDisplayDefinitionSlope();            
            return ddSlope;
        }
    }
}
