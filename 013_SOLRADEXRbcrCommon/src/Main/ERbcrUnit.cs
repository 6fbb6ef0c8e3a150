using System;

namespace SOLRADEX.RbcrCommon.Main
{
    /// <summary>
    /// Jednostki
    /// </summary>
    public enum ERbcrUnit
    {
        /// <summary>
        /// Not set
        /// </summary>
        NotSet = 0,

        /// <summary>
        /// Millimeter
        /// </summary>
        MM = 1,

        /// <summary>
        /// Centimeter
        /// </summary>
        CM = 2,

        /// <summary>
        /// Decimeter
        /// </summary>
        DM = 3,

        /// <summary>
        /// Meter
        /// </summary>
        M = 4,

        /// <summary>
        /// Inch
        /// </summary>
        IN = 5,

        /// <summary>
        /// Foot
        /// </summary>
        FT = 6,

        /// <summary>
        /// M^2
        /// </summary>
        M2 = 7,

        /// <summary>
        /// dm^2
        /// </summary>
        DM2 = 8,

        /// <summary>
        /// cm^2
        /// </summary>
        CM2 = 9,

        /// <summary>
        /// mm^2
        /// </summary>
        MM2 = 10,

        /// <summary>
        /// inch^2
        /// </summary>
        IN2 = 11,

        /// <summary>
        /// feat^2
        /// </summary>
        FT2 = 12,

        /// <summary>
        /// kg
        /// </summary>
        KG = 13,

        /// <summary>
        /// tonne
        /// </summary>
        T = 14,

        /// <summary>
        /// pounds
        /// </summary>
        LB = 15,

        /// <summary>
        /// t (USA)
        /// </summary>
        USTONS = 16,

        /// <summary>
        /// Newtons
        /// </summary>
        N = 17,

        /// <summary>
        /// Pounds (Force)
        /// </summary>
        LBF = 18
    }

    /// <summary>
    /// Notacja jednostek
    /// </summary>
    public enum ERbcrUnitNotation
    {
        /// <summary>
        /// Not set
        /// </summary>
        NotSet = 0,

        /// <summary>
        /// Decimal
        /// </summary>
        Decimal = 2,

        /// <summary>
        /// Architectural
        /// </summary>
        Architectural = 3,

        /// <summary>
        /// Engeenering
        /// </summary>
        Engeenering = 4
    }
}
