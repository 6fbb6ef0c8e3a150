/*
 * Serves as the base for property-grid editors that show a list of mount parameters as rows of
 * text. The constructor sets the grid window title from the subclass's GetTitle. It also prepares
 * two unit-aware edit boxes. LoadParameters uses these boxes only as formatters: a double or
 * integer value is pushed into a box and read back as display text. Rows are grouped into
 * categories by parameter group. When the editor is a MountParamEditor, each row is added with the
 * editor as its manager; otherwise it is added as a plain object property.
 */
using System;
using System.Collections.Generic;
using App.MountParams;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using ColumnReinforcement.Calculation;
using PropertyGridExtensions;
using REX.Common.Revit.Concrete;
using REX.DReinfColumn.Resources.Strings;
using RebarExport;

namespace ParameterEditing
{
    internal abstract class ParameterEditor
    {
        private CustomPropertyGrid grid;
        private ColumnReinforcementExtension extension;
        protected REXEditBox LengthEditBox;
        protected REXEditBox IntegerEditBox;
        protected bool IsEditable;

        /// <summary>
        /// Implemented by each subclass to store an edited value under the row name that
        /// LoadParameters gave it.
        /// </summary>
        internal abstract void SetParameterValue(string name, string value);

        protected abstract string GetTitle();

        internal ParameterEditor(CustomPropertyGrid grid, REX.Common.REXExtension ext)
        {
            this.grid = grid;
            // GetTitle is called here, before the subclass constructor body runs, so it must not
            // depend on fields the subclass sets.
            this.grid.TopLevelControl.Text = GetTitle();
            extension = (ColumnReinforcementExtension)ext;
            IsEditable = true;

            LengthEditBox = new REXEditBox();
            // Both boxes are registered with the extension's DFM, which is read through
            // GetExtensionContext, so the extension must be assigned before this point.
            GetExtensionContext().DFM.AddUnitObject((IUnitObject)LengthEditBox, REX.Common.REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            // The base value is limited to the range 0 to int.MaxValue, and the integer box below
            // gets the same range.
            GetExtensionContext().DFM.SetBaseMinValue((IUnitObject)LengthEditBox, true, 0d);
            GetExtensionContext().DFM.SetBaseMaxValue((IUnitObject)LengthEditBox, true, int.MaxValue);
            LengthEditBox.RememberCorrect = true;

            IntegerEditBox = new REXEditBox();
            GetExtensionContext().DFM.AddUnitObject((IUnitObject)IntegerEditBox, REX.Common.REXUnits.EnumUnits.Other_Number, 1);
            GetExtensionContext().DFM.SetBaseMinValue((IUnitObject)IntegerEditBox, true, 0d);
            GetExtensionContext().DFM.SetBaseMaxValue((IUnitObject)IntegerEditBox, true, int.MaxValue);
            IntegerEditBox.RememberCorrect = true;

            // Both boxes start at zero, which is inside the range set above.
            LengthEditBox.SetValue(0d);
            IntegerEditBox.SetValue(0d);
        }

        protected ColumnReinforcementExtension GetExtensionContext()
        {
            return extension;
        }

        protected void LoadParameters(List<MountParam> parameters)
        {
            // Refresh stays off while the grid is cleared and refilled, then is turned back on at
            // the end so the grid redraws once.
            grid.DisableRefresh();
            grid.ClearProperties();
            string category, valueText;
            ColumnRebarExtension rebarExtension;
            MountParamEditor mountEditor;
            foreach (MountParam parameter in parameters)
            {
                // Category is reset for every parameter, so groups other than Construction and
                // Geometry are shown with an empty category.
                category = string.Empty;
                valueText = string.Empty;
                switch (parameter.ParamGroup)
                {
                    case eParameterGroup.Construction:
                        category = Texts.MountConstruction();
                        break;
                    case eParameterGroup.Geometry:
                        category = Texts.MountDimensions();
                        break;
                }
                switch (parameter.ValueType)
                {
                    case eStorageType.Double:
                        // A double is set as a base value and read back as text in the current
                        // structure-dimension unit.
                        GetExtensionContext().DFM.SetDataBase((IUnitObject)LengthEditBox, Convert.ToDouble(parameter.Value));
                        valueText = GetExtensionContext().DFM.GetDataText((IUnitObject)LengthEditBox);
                        break;
                    case eStorageType.Integer:
                        // An integer is passed as raw text rather than as a base value, and the
                        // box then formats it as a number.
                        GetExtensionContext().DFM.SetDataText((IUnitObject)IntegerEditBox, parameter.Value.ToString());
                        valueText = GetExtensionContext().DFM.GetDataText((IUnitObject)IntegerEditBox);
                        break;
                    case eStorageType.ElementId:
                        // An ElementId value is read as an index and turned into a name by the
                        // context handler; the as cast yields null if that handler is not a
                        // ColumnRebarExtension.
                        rebarExtension = GetExtensionContext().GetContextHandler() as ColumnRebarExtension;
                        valueText = rebarExtension.GetNameByIndex(Convert.ToInt32(parameter.Value));
                        break;
                    default:
                        valueText = parameter.Value.ToString();
                        break;
                }
                // The same base serves both kinds of editor; only a MountParamEditor is attached
                // to the rows as their manager.
                mountEditor = this as MountParamEditor;
                if (mountEditor != null)
                {
                    // The parameter name serves as both the row key and the label, and
                    // SetParameterValue later receives it as the key.
                    grid.AddPropertyWithManager(parameter.Name, parameter.Name, category, null, IsEditable, true, valueText, mountEditor);
                }
                else
                {
                    grid.AddObjectProperty(parameter.Name, parameter.Name, category, null, IsEditable, true, valueText);
                }
            }
            grid.EnableRefresh();
            grid.Refresh();
        }
    }
}
