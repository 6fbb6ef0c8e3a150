namespace App.Roles
{
    /// <summary>
    /// The numbering starts at one, so zero is not a named role.
    /// </summary>
    enum RoleKind
    {
       Families = 1,
       Familly = 2,
       Owner = 3,
       Language = 4,
       // The names below are those the callers use; each has a value of its own.
       Monolithic = 5,
       NoType = 6,
       Sections = 7,
       Spliced = 8
   }
}
