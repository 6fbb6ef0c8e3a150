namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// A curve in the drawing plane. Main.RbcrBin and Main.RbcrConvert name it (as
    /// SOLRADEX_2DCURVE) and use no member of it.
    /// </summary>
    public class Rbcr2DCurve
    {
    }
}
