namespace RexExtensions
{
    /// <summary>
    /// Marks the class that is the module's main extension (ExtensionHost).
    /// </summary>
    internal interface IExtensionModule
    {
    }
}
