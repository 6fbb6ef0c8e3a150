namespace BarDatabases
{
    /// <summary>
    /// Reads the bar database of the analysis program: the analysis-program handler opens it by
    /// path (LoadSteel), reads grades and diameters through SteelDb, and asks it for bend and hook
    /// lengths by steel, surface, diameter and hook angle. The reading is the column module's
    /// bend diameter calculator.
    /// </summary>
    internal class BarDatabaseAccess : RebarBendCalc.BendDiameterCalculator
    {
    }
}
