using REX.Bridges.Common.Bridge;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
    /// <summary>Provides a user control base class containing
    /// properties of one bridge abutment.</summary>
    public class BAbutmentControl : BElementControl<BAbutment>
    {
    }
}
