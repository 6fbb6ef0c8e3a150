/*
 * Connects the bearing and bearing-plate editor to ThisData.Bearing. The seven length boxes are
 * registered with DFM as length-unit fields. When the dialog is filled, the boxes get their values
 * and the two material combos get the global material list. When data is collected, the values are
 * written back. There are two fill paths: the code-independent one leaves the material combos
 * editable, and the Robot one disables both. Each path ends with SetMaterialComboBoxes, which
 * selects the stored material names.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using static REX.Common.REXUnits;
using REX.Common.Engine.Controls;

namespace BearingUi
{
	internal partial class BearingControl : ConnectionEditing.ConnectionEditorControl
	{
        public BearingControl(REX.Common.REXExtension Ext): base(Ext)
		{
			//
			// The InitializeComponent() call is required for Windows Forms designer support.
			//
			this.ThisExtension = Ext;
			// The designer code creates every edit box and combo box, so it has to run before any
			// setup that touches those controls.
			InitializeComponent();
            InitializeControl();
		}

        /// <summary>
        /// All seven boxes get the same length unit type and factor 1, so each value is shown and
        /// read in the current length unit.
        /// </summary>
        protected override void InitializeControl_Common()
        {
            //Init Unit objects
            EnumUnits longType = EnumUnits.Length;

            DFM.AddUnitObject(lbEditBox, longType, 1);
            DFM.AddUnitObject(bbEditBox, longType, 1);
            DFM.AddUnitObject(tbEditBox, longType, 1);
            
            DFM.AddUnitObject(lbpEditBox, longType, 1);
            DFM.AddUnitObject(bbpEditBox, longType, 1);
            DFM.AddUnitObject(tbpEditBox, longType, 1);
            
            DFM.AddUnitObject(tblEditBox, longType, 1);
        }

        protected override void SetLayout_Common()
        {
        }

        protected override void SetDialog_CodeIndependent()
        {
            // Clearing before AddRange stops the item list from filling up with duplicates each
            // time the dialog is filled again.
            bMaterialComboBox.Items.Clear();
            bMaterialComboBox.Items.AddRange(ThisData.Global.availableMaterials);

            DFM.SetDataBase(lbEditBox, ThisData.Bearing.length);
            DFM.SetDataBase(bbEditBox, ThisData.Bearing.width);
            DFM.SetDataBase(tbEditBox, ThisData.Bearing.thick);
            
            bpMaterialComboBox.Items.Clear();
            bpMaterialComboBox.Items.AddRange(ThisData.Global.availableMaterials);

            DFM.SetDataBase(lbpEditBox, ThisData.Bearing.Plate.length);
            DFM.SetDataBase(bbpEditBox, ThisData.Bearing.Plate.width);
            DFM.SetDataBase(tbpEditBox, ThisData.Bearing.Plate.thick);
            // This call comes after both combos are refilled. If it ran earlier, any name it
            // appended would be erased by the next Clear.
            SetMaterialComboBoxes();

            DFM.SetDataBase(tblEditBox, ThisData.Bearing.limitBearingThick);
        }

        protected override void SetDialog_Robot()
        {
            bMaterialComboBox.Items.Clear();
            bMaterialComboBox.Items.AddRange(ThisData.Global.availableMaterials);

            DFM.SetDataBase(lbEditBox, ThisData.Bearing.length);
            DFM.SetDataBase(bbEditBox, ThisData.Bearing.width);
            DFM.SetDataBase(tbEditBox, ThisData.Bearing.thick);
            // The Robot path loads the same values as the code-independent path but locks the
            // material choice.
            bMaterialComboBox.Enabled = false;

            bpMaterialComboBox.Items.Clear();
            bpMaterialComboBox.Items.AddRange(ThisData.Global.availableMaterials);

            DFM.SetDataBase(lbpEditBox, ThisData.Bearing.Plate.length);
            DFM.SetDataBase(bbpEditBox, ThisData.Bearing.Plate.width);
            DFM.SetDataBase(tbpEditBox, ThisData.Bearing.Plate.thick);
            bpMaterialComboBox.Enabled = false;
            SetMaterialComboBoxes();

            DFM.SetDataBase(tblEditBox, ThisData.Bearing.limitBearingThick);
        }

        /// <summary>
        /// For the bearing and then for the plate, a stored non-empty name is selected first. If
        /// that leaves SelectedIndex at -1 because the name is not in the list, the name is
        /// appended and selected again. So a name missing from availableMaterials still shows as
        /// selected. An empty name leaves the combo's selection as it was.
        /// </summary>
        public void SetMaterialComboBoxes()
        {
            if (ThisData.Bearing.materialName.Length > 0)
            {
                bMaterialComboBox.SelectedItem = ThisData.Bearing.materialName;
                if (bMaterialComboBox.SelectedIndex < 0)
                {
                    bMaterialComboBox.Items.Add(ThisData.Bearing.materialName);
                }
                bMaterialComboBox.SelectedItem = ThisData.Bearing.materialName;
            }
            if (ThisData.Bearing.Plate.materialName.Length > 0)
            {
                bpMaterialComboBox.SelectedItem = ThisData.Bearing.Plate.materialName;
                if (bpMaterialComboBox.SelectedIndex < 0)
                {
                    bpMaterialComboBox.Items.Add(ThisData.Bearing.Plate.materialName);
                }
                bpMaterialComboBox.SelectedItem = ThisData.Bearing.Plate.materialName;
            }
        }

        /// <summary>
        /// A material name is overwritten only when its combo has an item selected. With
        /// SelectedIndex at -1, the stored name keeps its earlier value.
        /// </summary>
        protected override void SetData_Common()
        {
            ThisData.Bearing.length = DFM.GetDataBase(lbEditBox);
            ThisData.Bearing.width = DFM.GetDataBase(bbEditBox);
            ThisData.Bearing.thick = DFM.GetDataBase(tbEditBox);
            if (bMaterialComboBox.SelectedIndex > -1)
            {
                ThisData.Bearing.materialName =bMaterialComboBox.SelectedItem.ToString();
            }

            ThisData.Bearing.Plate.length = DFM.GetDataBase(lbpEditBox);
            ThisData.Bearing.Plate.width = DFM.GetDataBase(bbpEditBox);
            ThisData.Bearing.Plate.thick = DFM.GetDataBase(tbpEditBox);
            if (bpMaterialComboBox.SelectedIndex > -1)
            {
                ThisData.Bearing.Plate.materialName = bpMaterialComboBox.SelectedItem.ToString();
            }

            ThisData.Bearing.limitBearingThick = DFM.GetDataBase(tblEditBox);
        }
    }
}
