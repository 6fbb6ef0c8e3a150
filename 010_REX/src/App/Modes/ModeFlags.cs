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
        Admin = 0x20
    }
}
