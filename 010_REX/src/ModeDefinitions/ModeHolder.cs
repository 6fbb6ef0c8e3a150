namespace ModeDefinitions
{
    /// <summary>
    /// Holds the three-state mode switch.
    /// </summary>
    internal static class ModeHolder
    {
        public enum ModeKind
        {
            Disabled,
            Enabled,
            Automatic
        }
    }
}
