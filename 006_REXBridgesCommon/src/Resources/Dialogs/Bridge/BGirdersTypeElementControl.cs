/*
 * Declares an internal element control for BGirdersTypeView that adds no members.
 */
using REX.Bridges.Common.Bridge;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
    internal class BGirdersTypeElementControl : BElementControl<BGirdersTypeView>
    {
    }
}
