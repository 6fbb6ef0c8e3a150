namespace App.Modes
{
    /// <summary>
    /// The values are single bits, so permissions can be combined with bitwise OR.
    /// </summary>
    enum ModeFlags
    {
        None = 0,
        Read = 1,
        Write = 2,
        Edit = 4,
        Create = 8,
        Delete = 0x10,
        Admin = 0x20,
        // The names below are those the callers use; each has a value of its own.
        Execute = 0x40,
        Modify = 0x80
    }
}
