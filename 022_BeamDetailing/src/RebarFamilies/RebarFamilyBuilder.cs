namespace RebarFamilies
{
    /// <summary>
    /// Builds the host bar and hook type families for the computed bars and stirrups through the
    /// content generator, and saves the family database.
    /// </summary>
    internal class RebarFamilyBuilder
    {
    }
}
