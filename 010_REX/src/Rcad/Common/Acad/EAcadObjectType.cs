using System;

namespace Rcad.Common.Acad
{
    /// <summary>
    /// Typy standarních objektů identifikovaných pomocí Type
    /// v OBJECT_RECORD
    /// </summary>
    public enum EAcadObjectType
    {
        // Acad native objects

        /// <summary>
        /// polyline definována pomocí GetPolyline
        /// </summary>
        POLYLINE,

        /// <summary>
        /// kruh definován pomocí GetCircle
        /// </summary>
        CIRCLE,

        /// <summary>
        /// šrafa definována pomocí GetHatch
        /// </summary>
        HATCH,

        /// <summary>
        /// text definován pomocí GetText
        /// </summary>
        TEXT,

        // AcadComplex Acad II object


        /// <summary>
        /// kótovací kóta definována pomocí GetDimAligned
        /// </summary>
        DIMALIGNED,

        /// <summary>
        /// značka symetrických os definována pomocí GetSymmetricalAxis
        /// </summary>
        SYMMETRICALAXIS,

        /// <summary>
        /// značky úrovní definována pomocí GetLevel
        /// </summary>
        LEVEL,

        /// <summary>
        /// průřezová značka prutů definována pomocí GetSectionMark
        /// </summary>
        SECTIONMARK,

        /// <summary>
        /// legenda k průřezovým značkám prutů definována pomocí GetSectionDescription
        /// </summary>
        SECTIONDESCRIPTION,

        /// <summary>
        /// legenda průřezu ocelového profilu definována pomocí GetSteelProfileSection
        /// </summary>
        STEELPROFILESECTION,

        /// <summary>
        /// průřezová značka ocelového profilu definována pomocí GetSteelProfileSectionMark
        /// </summary>
        STEELPROFILESECTIONMARK,

        /// <summary>
        /// legenda k průřezovým značkám ocelového profilu definována pomocí GetSteelProfileSectionDescription
        /// </summary>
        STEELPROFILESECTIONDESCRIPTION,

        /// <summary>
        /// nákres ocelového profilu definovaný pomocí GetSteelProfileView
        /// </summary>
        STEELPROFILEVIEW,

        /// <summary>
        /// Legenda k nákresu ocelového profilu definovaný pomocí GetSteelProfileDescription
        /// </summary>
        STEELPROFILEDESCRIPTION,
    }
}
