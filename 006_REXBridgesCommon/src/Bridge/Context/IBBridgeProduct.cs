using System;
using System.Dynamic;
using System.Windows.Forms;
using REX.Common;
using Autodesk.REX.Common;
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

namespace REX.Bridges.Common.Bridge.Context
{
    /// <summary>
    /// Provides a common interface for IBBridgeContext.
    /// </summary>
    public interface IBBridgeProduct
    {
        /// <summary>
        /// Determines if IBBridgeContext.Refresh() can be called depending on BBridge.IsInitialized.
        /// </summary>
        /// <returns></returns>
        Boolean CanRefresh();
        /// <summary>
        /// Creates the CREATE product.
        /// </summary>
        /// <returns></returns>
        Boolean Create();
        /// <summary>
        /// Deletes all unused mass element definitions.
        /// </summary>
        void DeleteUnused();
        /// <summary>
        /// Refreshes all the the mass families of the installed bridges of the attached parent BRoad.
        /// </summary>
        void Refresh();
        /// <summary>
        /// Updates the CREATE product.
        /// </summary>
        /// <returns></returns>
        Boolean Update();
        /// <summary>
        /// Gets the BBridge.
        /// </summary>
        BBridge Bridge { get; }
        /// <summary>
        /// The name of the CREATE product.
        /// </summary>
        String Name { get; }
        /// <summary>
        /// The product type of the CREATE product.
        /// </summary>
        REXInterfaceType ProductType { get; }
    }
}
