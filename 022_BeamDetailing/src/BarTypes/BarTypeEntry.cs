namespace BarTypes
{
    /// <summary>
    /// A bar type entry of the bar norm (its name); the material items of the bar lists point at
    /// one. The handlers cast the named items they read to this type.
    /// </summary>
    internal class BarTypeEntry : NamedItems.NamedItem
    {
    }
}
