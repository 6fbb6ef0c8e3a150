namespace ExtensionWidgets
{
    /// <summary>
    /// Marks the analysis program's handler that serves the extension's API context
    /// (ExtensionWidgets.ExtensionComboWidget); the handler's work is that of its base class, so
    /// the mark carries no members.
    /// </summary>
    internal interface IExtensionHost
    {
    }
}
