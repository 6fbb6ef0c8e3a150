// Missing piece of REX.API, written from its uses in 002, 003, 016 and 024.
namespace REX.API.Steel
{
    /// <summary>
    /// Kind of catalogue content a steel connection converts or loads. The parts spell the same
    /// kind differently, so each spelling is kept with equal values: materials (Material,
    /// C_MATERIAL, MK_MATERIAL); bolt diameters, loaded from the hole families (Diameter, Holes,
    /// DB_BOLT, and C_FOUNDATION for anchor bolts); bolt classes (Class, Bolt, Bolts, MK_BOLT);
    /// sections (C_SECTION, and DB_WELD, whose catalogue load reads sections).
    /// </summary>
    public enum EContentType
    {
        Material = 0,
        C_MATERIAL = Material,
        MK_MATERIAL = Material,
        Diameter = 1,
        Holes = Diameter,
        DB_BOLT = Diameter,
        C_FOUNDATION = Diameter,
        Class = 2,
        Bolt = Class,
        Bolts = Class,
        MK_BOLT = Class,
        C_SECTION = 3,
        DB_WELD = C_SECTION,
        Connections = 4,
        Rods = 5,
    }
}
