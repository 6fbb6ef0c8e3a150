/*
 * Edits the column-base plates through three plate editors, attached by role as upper, lower and
 * base, plus check boxes for the base plate and the centre anchor. The base class hooks split the
 * work: `InitializeControl_Common` attaches the editors, the `SetLayout` variants enable or hide
 * controls, `SetDialog_Common` copies data into the controls, and `SetData_Common` copies it back.
 * The picture is chosen from the stiffener type combined with the upper-plate and base-plate
 * flags. The check box handlers write straight into `ThisData.Plates` and refresh the view.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Steel.PlateEditors;
using REX.Common;
using ConnectionEditing;

namespace PlatesDialog
{
    internal partial class PlatesControl : ConnectionEditorControl
    {
        #region 接口部分
        /// <summary>
        /// `InitializeComponent` must run first so that the editor controls and check boxes exist
        /// before `InitializeControl` runs.
        /// </summary>
        public PlatesControl(REXExtension Ext)
            : base(Ext)
        {
            InitializeComponent();

            InitializeControl();
        }
        protected override void InitializeControl_Common()
        {
            // Each editor receives its role here, and that role decides which plate's data it
            // shows and edits.
            UsrCtrlUpPlate.Attach(PlateEditorControl.PlateRole.Upper, ThisMainExtension);
            UsrCtrlDownPlate.Attach(PlateEditorControl.PlateRole.Lower, ThisMainExtension);
            UsrCtrlBasePlate.Attach(PlateEditorControl.PlateRole.Base, ThisMainExtension);
            
        }
        protected override void SetLayout_CodeIndependent()
        {
            UsrCtrlUpPlate.SetLayout();
            UsrCtrlDownPlate.SetLayout();
            // In the code-independent layout, the base plate editor and its check box are always
            // enabled, and the centre anchor box's visibility is left as it is.
            UsrCtrlBasePlate.Enabled = true;
            columnBasePlateCheckBox.Enabled = true;
            UsrCtrlBasePlate.SetLayout();
        }
        protected override void SetLayout_Robot()
        {
            UsrCtrlUpPlate.SetLayout();
            UsrCtrlDownPlate.SetLayout();
            REX.Common.Steel.Connections.JointCodeNumber code = ThisData.Global.code;
            // Only code values 514 or 515 enable the base plate controls. Within those, the centre
            // anchor box is shown only when the column base type is `PINNED`; every other code
            // disables the base plate controls and hides the box.
            if (514 == (int)code || 515 == (int)code) //铰接柱脚
            {
                UsrCtrlBasePlate.Enabled = true;
                columnBasePlateCheckBox.Enabled = true;
                CenterAnchorCheckBox.Visible = (ThisData.Global.columnBaseType == REX.DSteelConnColumnB.Data.ColumnBaseType.PINNED);
            }
            else
            {
                UsrCtrlBasePlate.Enabled = false;
                columnBasePlateCheckBox.Enabled = false;
                CenterAnchorCheckBox.Visible = false;
            }
            
            UsrCtrlBasePlate.SetLayout();
        }
        protected override void SetDialog_Common()
        {
            UsrCtrlUpPlate.SetDialog();
            UsrCtrlDownPlate.SetDialog();
            UsrCtrlBasePlate.SetDialog();
            // Setting `Checked` to a different value raises `CheckedChanged`, which writes the
            // same value back into `ThisData` and refreshes the picture.
            columnBasePlateCheckBox.Checked = ThisData.Plates.isBasePlate;
            CenterAnchorCheckBox.Checked = ThisData.Plates.isCenterAnchor;
        }
        protected override void SetData_Common()
        {
            UsrCtrlUpPlate.SetData();
            UsrCtrlDownPlate.SetData();
            UsrCtrlBasePlate.SetData();
            // The editors store their values first, then the two flags are copied from the check
            // boxes.
            ThisData.Plates.isBasePlate = columnBasePlateCheckBox.Checked;
            ThisData.Plates.isCenterAnchor = CenterAnchorCheckBox.Checked;
        }
        #endregion

        #region 界面控制
        /// <summary>
        /// The image depends on the stiffener type. Simple stiffeners with an upper plate use the
        /// simple-stiffener image, in its base variant when `isBasePlate` is set. Trapezoid
        /// stiffeners with an upper plate use the trapezoid image whatever `isBasePlate` is.
        /// Complex stiffeners always use the complex image. Every other case falls through to the
        /// down-only image, again in its base variant when `isBasePlate` is set.
        /// </summary>
        public void UpdatePicture()
        {
            switch(ThisData.BaseStiffTypes.stiffType)
            {
                case REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.simple:
                    {
                        if(ThisData.BaseStiffTypes.isUpperPlate)
                        {
                            if (ThisData.Plates.isBasePlate)
                            {
                                this.pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpPlatesWithSimpleStiffsBase;
                            }
                            else
                            {
                                this.pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpPlatesWithSimpleStiffs;
                            }
                            return;
                        }
                        // Using `break` instead of `return` sends simple stiffeners without an
                        // upper plate to the down-only choice below.
                        break;
                    }
                    
                case REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.trapezoid:
                    {
                        if (ThisData.BaseStiffTypes.isUpperPlate)
                        {
                            this.pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpPlatesWithTrapezoidStiffs;
                            return;
                        }
                        break;
                    }
                   
                case REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.complex:
                    {
                        this.pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpPlatesComplex;
                        return;
                    }
            }
            if (ThisData.Plates.isBasePlate)
            {
                this.pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpPlatesDownOnlyBase;
            }
            else
            {
                this.pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpPlatesDownOnly;
            }
        }
        public void UpdateUpPlateState()
        {
            // The upper plate editor is enabled only for simple or trapezoid stiffeners that have
            // an upper plate; every other type disables it. In each case a layout change is
            // requested and the picture is refreshed afterwards.
            switch(ThisData.BaseStiffTypes.stiffType)
            {
                case REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.simple:
                case REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.trapezoid:
                    {
                        this.UsrCtrlUpPlate.Enabled = ThisData.BaseStiffTypes.isUpperPlate;
                        UsrCtrlUpPlate.RequestLayoutChange();
                        break;
                    }
                    
                default:
                    {
                        this.UsrCtrlUpPlate.Enabled = false;
                        UsrCtrlUpPlate.RequestLayoutChange();
                        break;
                    }
            }
            UpdatePicture();
        }
       #endregion

       #region 消息
        private void columnBasePlateCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            // Events from senders that are not a `CheckBox` are ignored.
            CheckBox ThisBtn = sender as CheckBox;
            if (ThisBtn == null)
            {
                return;
            }
            // The flag is stored immediately instead of waiting for `SetData_Common`, so the base
            // plate editor's layout and the picture reflect it at once.
            ThisData.Plates.isBasePlate = ThisBtn.Checked;
            this.UsrCtrlBasePlate.RequestLayoutChange();
            UpdatePicture();
        }
        private void CenterAnchorCheckBox_CheckedChanged(object sender ,EventArgs e)
        {
            CheckBox ThisBtn = sender as CheckBox;
            if (ThisBtn == null)
            {
                return;
            }
            // Only the flag is stored here; the picture does not depend on the centre anchor.
            ThisData.Plates.isCenterAnchor = ThisBtn.Checked;
        }
        #endregion
    }
}
