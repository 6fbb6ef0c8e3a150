using REX.Common;
using Autodesk.REX.Common;

namespace ExtensionWidgets
{
    /// <summary>
    /// Placeholder класс для модели REX
    /// </summary>
    internal class ExtensionComboWidget : BaseControls.ColumnReinforcementExtension, ExtensionWidgets.IExtensionHost
    {
        /// <summary>
        /// All behaviour comes from the base class; this type only joins it to the host interface.
        /// </summary>
        public ExtensionComboWidget(REXExtension Extension) : base(Extension)
        {}
    }

}
