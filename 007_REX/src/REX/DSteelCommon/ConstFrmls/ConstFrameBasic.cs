namespace REX.DSteelCommon.ConstFrmls
{
    /// <summary>
    /// Base of the steel connection modules' constant holders (Const.Frame): the enumerations of
    /// bar geometry, bolt types and stiffeners live in the derived classes; it declares nothing of
    /// its own that the modules use.
    /// </summary>
    public class ConstFrameBasic
    {
    }
}
