using REX.Common;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.Revit.DB;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// A station count for a cross-section.
    /// </summary>
    public enum BStationCount
    {
        /// <summary>
        /// A one station tall element.
        /// </summary>
        One,
        /// <summary>
        /// A two station tall element, start and stop.
        /// </summary>
        Two
    }
}
