using System;
using System.Dynamic;
using System.Windows.Forms;
using REX.Common;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Bridges.Common.Geometry;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Resources;
using REX.Bridges.Common.Bridge.Revit;
using REX.Bridges.Common.Bridge.Interfaces;
using REX.Bridges.Common.Bridge.Context;
using REX.Bridges.Common.Bridge.ElementCategory;
using REX.Bridges.Common.Extension;
using System.Reflection.Emit;
using Autodesk.AutoCAD.DatabaseServices;

namespace REX.Bridges.Common.Bridge.Analytical
{
    /// <summary>
    /// Represents a BElement exporter.
    /// </summary>
    public interface IBElementAnalytical
    {
        /// <summary>
        /// Gets the analytical properties of the given cross-section.
        /// </summary>
        /// <param name="crossSection">The optional cross-sction.</param>
        /// <returns></returns>
        BAnalyticalModel GetAnalyticalModel(BCrossSection crossSection);
        /// <summary>
        /// Gets the analytical properties of the given location.
        /// </summary>
        /// <param name="station">The primary station.</param>
        /// <param name="skewAngle">The skew angle in decimal degrees (horizontal alignment between pivot-point and abutments).</param>
        /// <returns></returns>
        BAnalyticalModel GetAnalyticalModel(Double station, Double skewAngle);
        /// <summary>
        /// Gets the bridge analytical properties at the center of the bridge.
        /// </summary>
        /// <returns></returns>
        BAnalyticalModel GetAnalyticalModel();//no section
    }
}
