namespace REX.Common.Steel.Connections
{
    /// <summary>
    /// Numeric codes identify joint design codes. The values are fixed, and 516 and 525 are not
    /// used.
    /// </summary>
    public enum JointCodeNumber
    {
        NF_P22_250 = 501,
        NF_P22_255 = 502,
        NF_P22_258 = 503,
        NF_P22_430 = 504,
        NF_P22_460 = 505,
        GER = 506,
        USA = 507,
        PN03200 = 508,
        BEL = 509,
        ESP = 510,
        ITALY = 511,
        UK = 512,
        NORGE = 513,
        EURO = 514,
        CM66 = 515,
        SOLRADEX = 517,
        LRFD = 518,
        BS5950 = 519,
        PN03215 = 520,
        SNIP = 521,
        CAN = 522,
        EURO2004 = 523,
        EURO2004_POL = 524,
        EURO2004_FRA = 526,
        UNKNOWN = 527,
        EU3 = EURO, // 024's default code: Eurocode 3
        FRANCE = 528, // 024's knee: a case of its own beside CM66 and EURO2004_FRA
        // 024's bolted connection: four cases of one switch, so four values
        STEEL_JOINT_BASE_FLANGE_2T1 = 529,
        STEEL_JOINT_HALF_BASE_FLANGE_2T1 = 530,
        STEEL_JOINT_HALF_1T = 531,
        STEEL_JOINT_CROSS_2T = 532,
    }
}
