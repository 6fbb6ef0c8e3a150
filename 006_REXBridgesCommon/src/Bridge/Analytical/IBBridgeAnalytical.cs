using System;
using System.Dynamic;
using System.Windows.Forms;
using System.Collections.Generic;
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
using System.Collections;

namespace REX.Bridges.Common.Bridge.Analytical
{
    /// <summary>
    /// Represents the exporter of analytical properties of the Bridge.
    /// </summary>
    public interface IBBridgeAnalytical
    {
        /// <summary>
        /// Gets a list of known cross-sections.
        /// </summary>
        /// <returns></returns>
        IList<BCrossSection> GetAnalyticalCrossSections();
        /// <summary>
        /// Gets a list of Bridge Elements in given Cross-Section.
        /// </summary>
        /// <param name="crossSection">The cross-section.</param>
        /// <returns></returns>
        IList<BElement> GetElements(BCrossSection crossSection);
        /// <summary>
        /// Gets a list of Bridge Elements in given Location.
        /// </summary>
        /// <param name="station">The primary station.</param>
        /// <param name="skewAngle">The skew angle in decimal degrees (horizontal alignment between pivot-point and abutments).</param>
        /// <returns></returns>
        IList<BElement> GetElements(Double station, Double skewAngle);
    }
}
