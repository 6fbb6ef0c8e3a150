/*
 * Extends an extension-bound object with a link to its parent extension object.
 */
namespace REX.Bridges.Common.Extension
{
    public interface IBExtensionChildObject : IBExtensionObject
    {
        IBExtensionObject ExtensionParentObject { get; }
    }
}
