namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Podtyp strzemienia
    /// </summary>
    public enum ERbcrStirrup
    {
        Other = 0,       //Strzemiona inne
        /// <summary>
        /// Round, FreeShape and Spring follow as 2, 3 and 4.
        /// </summary>
        Rectangular = 1, //Strzemiona prostok¹tne
        Round,           //Strzemiona okr¹g³e
        FreeShape,        //Strzemiona swobodne
        Spring          //Sprê¿yny
    }
}
