namespace REX.Common.Revit.Concrete
{
    /// <summary>
    /// Invalid is the last value and is not zero, so a default-initialised field reads as Geometry
    /// instead of Invalid.
    /// </summary>
    public enum eParameterGroup
    {
        /// <summary>
        /// The parameter controls the geometry of the element
        /// </summary>
        Geometry = 0,

        /// <summary>
        /// The parameter is a physical property of a component
        /// </summary>
        Construction = 1,

        /// <summary>
        /// Invalid
        /// </summary>
        Invalid = 2
    }
}
