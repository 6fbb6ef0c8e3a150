/*
 * Two load modes, a default and one keyed by LCID, with values 1 and 2.
 */
namespace CultureSources
{
    using Autodesk.Common.AResourcesControl;

    internal enum CultureLoadMode
    {
        Default = 1,
        ByLcid = 2
    }
}
