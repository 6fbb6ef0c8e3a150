/*
 * Shows one plate's height, length, thickness and material in a tube truss connection dialog, and
 * reads them back. Initialize must run first: it stores the plate, its kind, the shared truss data
 * and the unit manager dfm, which every later method uses. SetLayout labels the fields by plate
 * kind, registers the edit boxes with dfm and loads the material list. SetDialog copies the plate
 * into the controls, SetData copies the controls back into the stored plate, and SetEnabled
 * switches all inputs at once.
 */
namespace REX.DSteelConnTubeTruss.Resources.Dialogs
{
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;
    using REX.Common.Engine.Controls;
    using Autodesk.REX.Controls;
    using Autodesk.REX.Controls.Common;
    using static REX.Common.REXUnits;
    using REX.DSteelConnTubeTruss.Resources.Strings;
    using REX.DSteelConnTubeTruss.Resources.Other;

    public partial class UsrCtrlPlate : REX.Common.REXExtensionControl
    {
         public void Initialize(Types type, REX.Common.REXExtension Ext, Data.Plate splate)
        {
            ThisExtension = Ext;
            plate = splate;
            plateType = type;
            // Both casts need Ext to be a TubeTrussExtension; any other extension throws
            // InvalidCastException here.
            sData = ((SteelConnExtension.TubeTrussExtension)Ext).GetTubeData();
            dfm = ((SteelConnExtension.TubeTrussExtension)ThisExtension).DFM;
        }

        public void SetLayout()
        {
            switch (plateType)
            {
                case Types.HPlate:
                    lpIndexLabel.Text = "l{ph} =";
                    bpIndexLabel.Text = "b{ph} =";
                    tpIndexLabel.Text = "t{ph} =";
                    break;
                case Types.VPlate:
                    lpIndexLabel.Text = "l{pv} =";
                    bpIndexLabel.Text = "b{pv} =";
                    tpIndexLabel.Text = "t{pv} =";
                    break;
            }

            //--- Register editboxes to REXDimensionsManager ---
            EnumUnits dimType = EnumUnits.Dimensions_ConnectionDim;

            // Registering as connection dimensions lets dfm convert between the displayed unit and
            // the base unit used by the plate fields.
            this.dfm.AddUnitObject(bpEditBox, dimType, 1);
            this.dfm.AddUnitObject(lpEditBox, dimType, 1);
            this.dfm.AddUnitObject(tpEditBox, dimType, 1);

            // A base-unit minimum of 1e-12, just above zero, applied to every plate dimension.
            this.dfm.SetBaseMinValue(bpEditBox, true, 0.000000000001);
            this.dfm.SetBaseMinValue(lpEditBox, true, 0.000000000001);
            this.dfm.SetBaseMinValue(tpEditBox, true, 0.000000000001);
            
            MaterialComboBox.Items.Clear();
            MaterialComboBox.Items.AddRange(sData.@global.availableMaterials);
        }

        public void SetDialog()
        {
            //--- Plate settings ---
            MaterialComboBox.Items.Clear();
            MaterialComboBox.Items.AddRange(sData.@global.availableMaterials);
            // Index 0 is the default, which is kept when the plate has an empty material name;
            // with an empty material list this assignment throws ArgumentOutOfRangeException.
            MaterialComboBox.SelectedIndex = 0;
            
            if (plate.materialName.Length > 0)
                MaterialComboBox.SelectedItem = plate.materialName;
                        
            // bp maps to height, lp to length and tp to thickness; SetData reads them back with
            // the same mapping.
            this.dfm.SetDataBase(this.bpEditBox, plate.height);
            this.dfm.SetDataBase(this.lpEditBox, plate.length);
            this.dfm.SetDataBase(this.tpEditBox, plate.thick);
        }

        public void SetData()
        {
            //--- Plate settings ---
            plate.height = dfm.GetDataBase(bpEditBox);
            plate.length = dfm.GetDataBase(lpEditBox);
            plate.thick = dfm.GetDataBase(tpEditBox);                    

            // Needs a selected material; if SelectedItem is null, ToString throws.
            plate.materialName = MaterialComboBox.SelectedItem.ToString();               
        }

        public void SetEnabled(bool Value)
        {
            HeightLabel.Enabled = Value;
            lpIndexLabel.Enabled = Value;
            lpEditBox.Enabled = Value;

            LengthLabel.Enabled = Value;
            bpIndexLabel.Enabled = Value;
            bpEditBox.Enabled = Value;
            
            ThickLabel.Enabled = Value;
            tpIndexLabel.Enabled = Value;
            tpEditBox.Enabled = Value;

            MaterialLabel.Enabled = Value;
            MaterialComboBox.Enabled = Value;

            // Enabled boxes keep the read-only disable mode; disabling switches all three to
            // clear-on-disable.
            if (Value)
            {
                this.lpEditBox.OnDisableAction = EOnDisable.ObReadOnly;
                this.bpEditBox.OnDisableAction = EOnDisable.ObReadOnly;
                this.tpEditBox.OnDisableAction = EOnDisable.ObReadOnly;
            }
            else
            {
                this.lpEditBox.OnDisableAction = EOnDisable.OnClearOnDisable;
                this.bpEditBox.OnDisableAction = EOnDisable.OnClearOnDisable;
                this.tpEditBox.OnDisableAction = EOnDisable.OnClearOnDisable;
            }            
        }
    }
}
