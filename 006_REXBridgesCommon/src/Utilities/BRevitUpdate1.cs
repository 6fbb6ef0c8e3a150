using Autodesk.Revit.DB;

namespace REX.Bridges.Common.Utilities
{
    /// <summary>
    /// Helper class for updating the Revit version dependent mass family elements.
    /// </summary>
    public static class BRevitUpdate1
    {
        /// <summary>
        /// The current Revit version graphics translation deviations are ignored and no longer give a warning.
        /// </summary>
        /// <param name="massFamilyDocument">The mass family document.</param>
        public static void SuppressLineTolaranceWarnings(Document massFamilyDocument)
        {            
        }
    }
}
