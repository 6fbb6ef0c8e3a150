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
            Automatic,
            // Bitness of the process: a 32-bit process creates COM objects in process (external
            // activation disabled), a 64-bit one through the external server (enabled).
            X86 = Disabled,
            X64 = Enabled,
            REXBit_x64 = Enabled,
            External = Enabled
        }
    }
}
