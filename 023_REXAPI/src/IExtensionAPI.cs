/*
 * Exposes the reinforcement and automation services as two read-only entry points.
 */
namespace REX.API
{
    public interface IExtensionAPI
    {
        IReinforcement Reinforcement { get; }
        IAutomation Automation { get; }
    }
}
