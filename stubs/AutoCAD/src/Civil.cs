// Stand-in for the civil-design host's root and application namespaces (Autodesk.Civil,
// Autodesk.Civil.ApplicationServices), as far as 006_REXBridgesCommon calls them: unit enums, the active
// civil document with its corridor list and drawing settings. Plain in-memory data.
using System;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Civil.Settings;

namespace Autodesk.Civil
{
    public enum LinearUnitType
    {
        LinearUnitMillimeter,
        LinearUnitCentimeter,
        LinearUnitDecimeter,
        LinearUnitMeter,
        LinearUnitKilometer,
        LinearUnitInch,
        LinearUnitFoot,
        LinearUnitYard,
        LinearUnitMile
    }

    public enum AngleUnitType
    {
        AngleUnitDegrees,
        AngleUnitRadians,
        AngleUnitGrads
    }

    public enum StationFormatType
    {
        StationFormatPlain,
        StationFormatWithPlus
    }

    public enum AngleFormatType
    {
        AngleFormatDecimal,
        AngleFormatDegreesMinutesSeconds
    }

    public enum RoundingType
    {
        RoundingUds,
        RoundingUp,
        RoundingDown,
        RoundingTruncate
    }

    public enum SignType
    {
        SignNegative,
        SignPositive
    }

    /// <summary>Thrown when an alignment entity id names no entity.</summary>
    public class EntityNotFoundException : Exception
    {
        public EntityNotFoundException(string message)
            : base(message)
        {
        }
    }
}

namespace Autodesk.Civil.ApplicationServices
{
    /// <summary>The running civil program: a model reader sets ActiveDocument.</summary>
    public static class CivilApplication
    {
        public static CivilDocument ActiveDocument { get; set; }
    }

    /// <summary>The civil side of a drawing: its corridors (ids in the drawing's Database) and its settings.</summary>
    public class CivilDocument
    {
        private readonly ObjectIdCollection m_Corridors = new ObjectIdCollection();
        private readonly SettingsRoot m_Settings = new SettingsRoot();

        /// <summary>Ids of the drawing's corridors; a model reader adds the id of each Corridor it puts in the Database.</summary>
        public ObjectIdCollection CorridorCollection
        {
            get { return m_Corridors; }
        }

        public SettingsRoot Settings
        {
            get { return m_Settings; }
        }
    }
}
