// Stand-in for the civil-design host's drawing settings (Autodesk.Civil.Settings), as far as 006's units provider reads
// them: drawing units and the ambient number settings (unit, sign, rounding). Every value is settable.
using Autodesk.Civil;

namespace Autodesk.Civil.Settings
{
    public enum DrawingUnitType
    {
        DrawingUnitEnglish,
        DrawingUnitMetric
    }

    /// <summary>One setting value.</summary>
    public class SettingsProperty<T>
    {
        public SettingsProperty(T value)
        {
            Value = value;
        }

        public T Value { get; set; }
    }

    public class SettingsRoot
    {
        private readonly SettingsDrawing m_DrawingSettings = new SettingsDrawing();

        public SettingsDrawing DrawingSettings
        {
            get { return m_DrawingSettings; }
        }
    }

    public class SettingsDrawing
    {
        private readonly SettingsUnitZone m_UnitZoneSettings = new SettingsUnitZone();
        private readonly SettingsAmbient m_AmbientSettings = new SettingsAmbient();

        public SettingsUnitZone UnitZoneSettings
        {
            get { return m_UnitZoneSettings; }
        }

        public SettingsAmbient AmbientSettings
        {
            get { return m_AmbientSettings; }
        }
    }

    /// <summary>Units of the drawing (metric drawing in degrees by default).</summary>
    public class SettingsUnitZone
    {
        /// <summary>
        /// In this stub every drawing starts as metric in degrees, unlike the civil program, where
        /// these values come from the drawing's own settings.
        /// </summary>
        public SettingsUnitZone()
        {
            DrawingUnits = DrawingUnitType.DrawingUnitMetric;
            AngularUnits = AngleUnitType.AngleUnitDegrees;
        }

        public DrawingUnitType DrawingUnits { get; set; }

        public AngleUnitType AngularUnits { get; set; }
    }

    /// <summary>Number formats of the drawing (metres and degrees by default).</summary>
    public class SettingsAmbient
    {
        public class SettingsUnitlessNumber
        {
            private readonly SettingsProperty<SignType> m_Sign = new SettingsProperty<SignType>(SignType.SignNegative);
            private readonly SettingsProperty<RoundingType> m_Rounding = new SettingsProperty<RoundingType>(RoundingType.RoundingUds);

            public SettingsProperty<SignType> Sign
            {
                get { return m_Sign; }
            }

            public SettingsProperty<RoundingType> Rounding
            {
                get { return m_Rounding; }
            }
        }

        public class SettingsUnitNumber<TUnit> : SettingsUnitlessNumber
        {
            private readonly SettingsProperty<TUnit> m_Unit;

            public SettingsUnitNumber(TUnit unit)
            {
                m_Unit = new SettingsProperty<TUnit>(unit);
            }

            public SettingsProperty<TUnit> Unit
            {
                get { return m_Unit; }
            }
        }

        public class SettingsUnitFormatNumber<TUnit, TFormat> : SettingsUnitNumber<TUnit>
        {
            private readonly SettingsProperty<TFormat> m_Format;

            public SettingsUnitFormatNumber(TUnit unit, TFormat format)
                : base(unit)
            {
                m_Format = new SettingsProperty<TFormat>(format);
            }

            public SettingsProperty<TFormat> Format
            {
                get { return m_Format; }
            }
        }

        /// <summary>
        /// In this stub each number setting starts at the fixed defaults here (metres, degrees,
        /// plus-sign stations, negative sign, default rounding), unlike the civil program, which
        /// reads them from the drawing.
        /// </summary>
        private readonly SettingsUnitNumber<LinearUnitType> m_Dimension = new SettingsUnitNumber<LinearUnitType>(LinearUnitType.LinearUnitMeter);
        private readonly SettingsUnitNumber<LinearUnitType> m_Distance = new SettingsUnitNumber<LinearUnitType>(LinearUnitType.LinearUnitMeter);
        private readonly SettingsUnitNumber<LinearUnitType> m_Elevation = new SettingsUnitNumber<LinearUnitType>(LinearUnitType.LinearUnitMeter);
        private readonly SettingsUnitNumber<LinearUnitType> m_Coordinate = new SettingsUnitNumber<LinearUnitType>(LinearUnitType.LinearUnitMeter);
        private readonly SettingsUnitFormatNumber<LinearUnitType, StationFormatType> m_Station =
            new SettingsUnitFormatNumber<LinearUnitType, StationFormatType>(LinearUnitType.LinearUnitMeter, StationFormatType.StationFormatWithPlus);
        private readonly SettingsUnitFormatNumber<AngleUnitType, AngleFormatType> m_Angle =
            new SettingsUnitFormatNumber<AngleUnitType, AngleFormatType>(AngleUnitType.AngleUnitDegrees, AngleFormatType.AngleFormatDecimal);

        public SettingsUnitNumber<LinearUnitType> Dimension { get { return m_Dimension; } }

        public SettingsUnitNumber<LinearUnitType> Distance { get { return m_Distance; } }

        public SettingsUnitFormatNumber<LinearUnitType, StationFormatType> Station { get { return m_Station; } }

        public SettingsUnitNumber<LinearUnitType> Elevation { get { return m_Elevation; } }

        public SettingsUnitNumber<LinearUnitType> Coordinate { get { return m_Coordinate; } }

        public SettingsUnitFormatNumber<AngleUnitType, AngleFormatType> Angle { get { return m_Angle; } }
    }
}
