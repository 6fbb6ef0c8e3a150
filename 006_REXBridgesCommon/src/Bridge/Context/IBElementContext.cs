using System;
using System.Dynamic;
using System.Windows.Forms;
using System.Runtime.Serialization;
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
    /// Provides a common interface for creatable context objects.
    /// </summary>
    public interface IBElementContext : IBExtensionChildObject
    {
        /// <summary>
        /// Checks for context mismatch.
        /// </summary>
        /// <returns></returns>
        Boolean CanInitialize();
        /// <summary>
        /// Checks for context mismatch.
        /// </summary>
        /// <returns></returns>
        Boolean CanInitialize(SerializationInfo info, StreamingContext context);
        /// <summary>
        /// Creates CREATE product.
        /// </summary>
        /// <returns></returns>
        Boolean Create();
        /// <summary>
        /// Refreshes CREATE product.
        /// </summary>
        void Refresh();
        /// <summary>
        /// Updates CREATE product.
        /// </summary>
        /// <returns></returns>
        Boolean Update();
        /// <summary>
        /// The CREATE product.
        /// </summary>
        REXInterfaceType Context { get; }
    }
}
