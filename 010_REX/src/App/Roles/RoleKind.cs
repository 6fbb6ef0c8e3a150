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
       Language = 4
    }
}
