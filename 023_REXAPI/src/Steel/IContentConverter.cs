// Missing piece of REX.API, written from its callers in 002, 003 and 024 and its implementer in 016.
namespace REX.API.Steel
{
    /// <summary>
    /// Converts catalogue content (materials, bolt diameters and classes, sections) between the
    /// general form stored with a connection and the names of one program.
    /// </summary>
    public interface IContentConverter
    {
        /// <summary>
        /// Records a message about a conversion at the given level.
        /// </summary>
        void AddConversionInfo(int level, string message);

        /// <summary>
        /// Turns a name of the given program into general content.
        /// </summary>
        object ConvertContextToGeneral(ESteelConnectionContext contextOfContent, EContentType contentType, string contentDescription, string contentFileData);

        /// <summary>
        /// Turns general content into a name of the given program; dbName receives the catalogue
        /// that name comes from, for a following LoadDB.
        /// </summary>
        string ConvertGeneralToContext(ESteelConnectionContext context, EContentType contentType, object content, ref string dbName);
    }
}
