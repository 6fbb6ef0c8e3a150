/*
 * Shows mount parameters in a property grid, read-only, and validates values typed into it.
 * TryValidateValue passes a typed value through a length or integer edit box and writes the
 * converted value into the matching parameter. SetParameterValue reloads the whole list into the
 * grid.
 */
using System;
using System.Collections.Generic;
using REX.Common;
using REX.Common.Revit.Concrete;
using Autodesk.REX.Controls.Common;
using REX.DReinfColumn;


namespace App.MountParams
{

    class MountParamEditor :
        ParameterEditing.ParameterEditor, PropertyGridExtensions.CustomPropertyGrid.IPropertyManager
    {
        internal List<MountParam> MountParams;


        /// <summary>
        /// Each incoming parameter is wrapped in a new MountParam, and edits go to these instances
        /// in MountParams.
        /// </summary>
        internal MountParamEditor(PropertyGridExtensions.CustomPropertyGrid grid, REXExtension ext,
            List<MountParam> parameters)
            : base(grid, ext)
        {
            this.MountParams = new List<MountParam>();
            foreach (MountParam p in parameters)
            {
                MountParams.Add(new MountParam(p));
            }

            this.IsEditable = false;
        }


        /// <summary>
        /// Ignores name and value and only refreshes the grid from MountParams.
        /// </summary>
        internal override void SetParameterValue(string name, string value)
        {
            LoadParameters(this.MountParams);
        }


        protected override string GetTitle()
        {
            return REX.DReinfColumn.Resources.Strings.Texts.MountInstanceDlg();
        }


        public bool TryValidateValue(string name, object value, out object actual_value)
        {
            MountParam param = this.MountParams.Find((MountParam p) => { return p.Name == name; });
            if (param != null)
            {
                // Конвертация в текстовый вид
                Autodesk.REX.Controls.REXEditBox ebox = null;
                // Double values use the length box and integer values use the integer box; any
                // other storage type leaves ebox null, and the value is stored as given.
                switch (param.ValueType)
                {
                    case eStorageType.Double: ebox = this.LengthEditBox; break;
                    case eStorageType.Integer: ebox = this.IntegerEditBox; break;
                }

                this.GetExtensionContext().DFM.SetDataText(ebox, value.ToString());

                // Проверим, что введенное значение корректно
                if (ebox != null)
                {
                    // Значение введено корректно
                    if (ebox.GetState() == EControlState.Correct)
                    {
                        // The parameter stores the box's base-unit value, while the caller gets
                        // back the box's formatted text.
                        param.Value = this.GetExtensionContext().DFM.GetDataBase(ebox);
                        actual_value = this.GetExtensionContext().DFM.GetDataText(ebox);
                    }
                    else // Значение введено с ошибкой
                    {
                        // The parameter is left unchanged and the rejected input is echoed back.
                        actual_value = value;
                    }
                }
                else
                {
                    param.Value = value;
                    actual_value = value;
                }

                // True only means a parameter with this name exists, not that its value was valid.
                return true;
            }

            actual_value = value;
            return false;
        }


        /// <summary>
        /// Passes the value through unchanged.
        /// </summary>
        public object GetValue2(string name, object value)
        {
            return value;
        }

        public void OnValueSet(string name, object value)
        {
        }
    }

}
