namespace BarDatabases
{
    /// <summary>
    /// Reads the bar database of the analysis program: the analysis-program handler opens it by
    /// path and asks it for bar and hook values by name and diameter.
    /// </summary>
    internal class BarDatabaseAccess
    {
    }
}
