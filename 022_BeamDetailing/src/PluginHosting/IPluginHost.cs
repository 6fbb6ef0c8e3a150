namespace PluginHosting
{
    /// <summary>
    /// Marks an extension handler that runs inside the plug-in host (API context). It has no
    /// members: callers only test for it.
    /// </summary>
    internal interface IPluginHost
    {
    }
}
