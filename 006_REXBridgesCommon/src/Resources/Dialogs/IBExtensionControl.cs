/*
 * Makes a control's BExtension settable, on top of the child-object contract.
 */
using REX.Bridges.Common.Extension;

namespace REX.Bridges.Common.Resources.Dialogs
{
    public interface IBExtensionControl : IBExtensionChildObject
    {
       BExtension Extension { get; set; }
    }
}
