namespace SOLRADEX.RbcrCommon.Structures
{
    /// <summary>
    /// Rozrónia typy prtów zbrojeniowych i ich wariantów
    /// </summary>
    public enum ERbcrBar: int
    {
        None = 0,   //Wszystko
        Bar = 1,    //Pręty
        /// <summary>
        /// Stirrup and Spring follow Bar as 2 and 3.
        /// </summary>
        Stirrup,    //Strzemiona
        Spring      //Sprężyny
    }
}
