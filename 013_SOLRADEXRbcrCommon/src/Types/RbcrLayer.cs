namespace SOLRADEX.RbcrCommon.Types
{
    /// <summary>
    /// A drawing layer. Main.RbcrBin and Main.RbcrConvert name it (as SOLRADEX_QLAY) and use no
    /// member of it.
    /// </summary>
    public class RbcrLayer
    {
    }
}
