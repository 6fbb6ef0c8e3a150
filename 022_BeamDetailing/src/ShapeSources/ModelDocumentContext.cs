namespace ShapeSources
{
    /// <summary>
    /// The geometry of the selected beams in the BIM host document: mounting parts, hosted elements
    /// and faces, read for the beam source the handler attaches.
    /// </summary>
    internal class ModelDocumentContext
    {
    }
}
