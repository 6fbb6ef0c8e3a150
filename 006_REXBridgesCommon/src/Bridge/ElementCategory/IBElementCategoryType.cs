using System;
using System.Dynamic;
using System.Windows.Forms;
using REX.Common;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Bridges.Common.Geometry;
using System.Collections.ObjectModel;
using REX.Bridges.Common.Utilities;
using REX.Bridges.Common.Resources;

namespace REX.Bridges.Common.Bridge.ElementCategory
{
    /// <summary>
    /// Represents a category type.
    /// </summary>
    public interface IBElementCategoryType
    {
        /// <summary>
        /// Gets the category text.
        /// </summary>
        String Text { get; }
        /// <summary>
        /// Gets a collection which represent curently selected BElementCategory values.
        /// </summary>
        ReadOnlyCollection<BElementCategory> Values { get; }
    }
}
