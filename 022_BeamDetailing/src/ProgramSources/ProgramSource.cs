namespace ProgramSources
{
    /// <summary>
    /// The side of the bar type lookup that names the host bar types the extension creates: the
    /// handlers cast the lookup to it to get the name prefix of those types.
    /// </summary>
    internal class ProgramSource
    {
    }
}
