/*
 * Edits the bolt group parameters of a steel connection: column and row counts, edge distances e1
 * and e2, pitches p and p2, bolt class, diameter and a centring option. The host calls
 * SetParameters to hand over the shared data, the extension's DFM and the preview picture, then
 * SetLayout to register the edit boxes with DFM, SetDialog to push ThisBolts into the controls,
 * and SetData to read them back. In between, the Leave and CheckedChanged handlers write single
 * values into ThisBolts. Under the four codes that allow a symmetric layout, they also recompute
 * e1 or e2 so the bolt group stays centred on component_width. VisibleChanged picks the preview
 * image from img by side, beam type and bolt direction.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using REX.Common;
using REX.DSteelConnComponents;
using Autodesk.REX.Controls.Common;
using Autodesk.REX.Controls;
using REX.Common.Engine.Controls;

namespace REX.DSteelConnComponents
{
    public partial class UsrCtrlBolts : REXExtensionControl, Common.Robot.Tools.RassExtensionDialInterface
    {
        //parameters
        private DSteelConnBeamData.Data ThisData;
        /// <summary>
        /// Bolt values that SetDialog displays and that SetData and the event handlers write back.
        /// </summary>
        private DSteelConnBeamData.Data.BoltsParams ThisBolts;
        private REXDFM DFM;
        /// <summary>
        /// Preview supplied by the host; this control only ever sets its BackgroundImage.
        /// </summary>
        private PictureBox pictureBox;
        /// <summary>
        /// Resource names looked up by index in VisibleChanged: 0 to 4 for symmetric or stiffened
        /// layouts and 5 to 12 otherwise, so the non-symmetric path needs at least 13 entries.
        /// </summary>
        private string[] img;
        /// <summary>
        /// Together with dialogType and the code, decides which edge distance is derived: e2 for
        /// seat bolts on the main side, e1 in every other case.
        /// </summary>
        private DSteelConnBeamData.Data.Side side;
        private DSteelConnBeamData.Data.DialogType dialogType;
        /// <summary>
        /// Length the bolt group is centred on in SetDist_e1 and SetDist_e2, and from which SetData
        /// derives p for non-symmetric layouts.
        /// </summary>
        private DSteelConnBeamData.Data.RexDouble component_width;
        private bool setDialogActive = false;// не действуют события EditBox_Leave и VisibleChanged при выполнении SetDialog
        /// <summary>
        /// Assigned only in SetDialog, so it is false until SetDialog has run; read by
        /// SetDistanceLabel, SetData and VisibleChanged.
        /// </summary>
        private bool isSymmetrical;
        private System.Resources.ResourceManager ThisResourceManager;// ресурсы для изображения (внутри dll)

        public UsrCtrlBolts()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Must be called before any other method here; it only stores references and touches no
        /// control.
        /// </summary>
        public void SetParameters(REXExtension Ext, PictureBox pictureBox, string[] img, 
            DSteelConnBeamData.Data.BoltsParams bolts, 
            DSteelConnBeamData.Data data,
            DSteelConnBeamData.Data.RexDouble component_width,
            DSteelConnBeamData.Data.DialogType dialogType,
            DSteelConnBeamData.Data.Side side,
            System.Resources.ResourceManager ResourceManager)
        {
            // ThisExtension comes from the base class; DFM is taken from it here, and every later
            // method relies on DFM being set.
            ThisExtension = Ext;
            DFM = ThisExtension.DFM;
            ThisData = data;
            ThisBolts = bolts;
            this.pictureBox = pictureBox;
            this.img = img;
            this.side = side;
            this.dialogType = dialogType;
            this.component_width = new DSteelConnBeamData.Data.RexDouble();
            this.component_width = component_width;
            this.ThisResourceManager = ResourceManager;
        }

        public void SetLayout()
        {
            // Counts are registered as plain numbers and the four distances as connection
            // dimensions; SetDialog and SetData then convert through DFM for these six boxes only.
            DFM.AddUnitObject(kEditBox, REXUnits.EnumUnits.Other_Number, 1);
            DFM.AddUnitObject(wEditBox, REXUnits.EnumUnits.Other_Number, 1);
            DFM.AddUnitObject(e1EditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            DFM.AddUnitObject(e2EditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            DFM.AddUnitObject(pEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            DFM.AddUnitObject(p2EditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);

            // Lower values passed are 1 for the two counts and 1e-12 for the four distances.
            DFM.SetBaseMinValue(kEditBox, true, 1.0);
            DFM.SetBaseMinValue(wEditBox, true, 1.0);
            DFM.SetBaseMinValue(e1EditBox, true, 1e-12);
            DFM.SetBaseMinValue(e2EditBox, true, 1e-12);
            DFM.SetBaseMinValue(pEditBox, true, 1e-12);
            DFM.SetBaseMinValue(p2EditBox, true, 1e-12);

        }

        public void SetDialog()
        {
            // Raised first because assigning CenterCheckBox.Checked and DFM values below would
            // otherwise run CheckedChanged and the Leave handlers, which write back into
            // ThisBolts.
            setDialogActive = true;

            // checking the symmetrical connection
            isSymmetrical = ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004 ||
                            ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004_POL ||
                            ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004_FRA ||
                            ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.PN03200;

            // Must come after isSymmetrical is computed, because every visibility rule in
            // SetDistanceLabel reads it.
            SetDistanceLabel();

            // Stored values are loaded before SetDist_e1 and SetDist_e2 run below, so a recomputed
            // edge distance overwrites the stored one in its box.
            DFM.SetDataBase(kEditBox, ThisBolts.cols);
            DFM.SetDataBase(wEditBox, ThisBolts.rows);
            DFM.SetDataBase(e1EditBox, ThisBolts.dist_e1);
            DFM.SetDataBase(e2EditBox, ThisBolts.dist_e2);
            DFM.SetDataBase(pEditBox, ThisBolts.dist_p);
            DFM.SetDataBase(p2EditBox, ThisBolts.dist_p2);

            // Cleared so that repeated SetDialog calls do not duplicate entries.
            ClassComboBox.Items.Clear();
            DiameterComboBox.Items.Clear();

            // bolt class combo box
            if (ThisData.Global.BoltsClassVector != null)
            {
                ClassComboBox.Items.AddRange(ThisData.Global.BoltsClassVector.ToArray());
                // If className matches no item, nothing ends up selected and the check below falls
                // back to the first class.
                ClassComboBox.SelectedItem = ThisBolts.className;
            }
            if (ClassComboBox.Items.Count > 0 && ClassComboBox.SelectedIndex < 0)
            {
                ClassComboBox.SelectedIndex = 0;
            }

            // bolt diameter combo box
            if (ThisData.Global.BoltsDimensionNamesVector != null)
            {
                DiameterComboBox.Items.AddRange(ThisData.Global.BoltsDimensionNamesVector.ToArray());
                // The diameter is set through Text, not SelectedItem; when no item ends up
                // selected, the first diameter is taken the same way.
                DiameterComboBox.Text = ThisBolts.diameterName;
            }
            if (DiameterComboBox.Items.Count > 0 && DiameterComboBox.SelectedIndex < 0)
            {
                DiameterComboBox.SelectedIndex = 0;
            }

            // switching on and off of the dist_p and dist_p2 editboxes
            SetDistEnable();

            if (isSymmetrical)
            {
                // Fires CheckedChanged, which returns at once because setDialogActive is set.
                CenterCheckBox.Checked = ThisBolts.symmetry;
                CenterCheckBox.Enabled = true;

                // Seat bolts on the main side are centred across columns, so e2 is derived from
                // cols and p2. Every other case derives e1 from rows and p. The derived box is
                // disabled while symmetry is on.
                if (dialogType == DSteelConnBeamData.Data.DialogType.seat_bolts && side == DSteelConnBeamData.Data.Side.main)
                {
                    e2EditBox.Enabled = !ThisBolts.symmetry;
                    e1EditBox.Enabled = true;
                    SetDist_e2();
                }
                else
                {
                    e1EditBox.Enabled = !ThisBolts.symmetry;
                    e2EditBox.Enabled = true;
                    SetDist_e1();
                }
            }
            else
            {
                // Other codes force the checkbox off and leave both edges editable. SetDist_e1
                // changes e1 only when ThisBolts.symmetry is set and the code is neither CM66 nor
                // EURO.
                CenterCheckBox.Checked = false;
                CenterCheckBox.Enabled = false;

                e1EditBox.Enabled = true;
                e2EditBox.Enabled = true;
                SetDist_e1();
            }

            setDialogActive = false;
        }

        /// <summary>
        /// Vertical bolts show e1 and unlock the row count; horizontal bolts show p2 and unlock the
        /// column count; symmetric codes show and unlock everything. For example, non-symmetric
        /// vertical shows e1, hides p and p2, and disables k. pEditBox and the spacing labels
        /// appear only in symmetric mode.
        /// </summary>
        void SetDistanceLabel()
        {
            SpacingVLabel.Visible = isSymmetrical;
            SpacingHLabel.Visible = isSymmetrical;
            e1DistanceLabel.Visible = ThisData.Global.boltsType == DSteelConnBeamData.Data.GlobalParams.BoltsType.vertical || isSymmetrical;
            e1IndexLabel.Visible = ThisData.Global.boltsType == DSteelConnBeamData.Data.GlobalParams.BoltsType.vertical || isSymmetrical;
            e1EditBox.Visible = (ThisData.Global.boltsType == DSteelConnBeamData.Data.GlobalParams.BoltsType.vertical || isSymmetrical);
            CenterCheckBox.Visible = isSymmetrical;
            pIndexLabel.Visible = isSymmetrical;
            p2IndexLabel.Visible = ThisData.Global.boltsType == DSteelConnBeamData.Data.GlobalParams.BoltsType.horizontal || isSymmetrical;
            pEditBox.Visible = isSymmetrical;
            p2EditBox.Visible = ThisData.Global.boltsType == DSteelConnBeamData.Data.GlobalParams.BoltsType.horizontal || isSymmetrical;

            kEditBox.Enabled = (ThisData.Global.boltsType == DSteelConnBeamData.Data.GlobalParams.BoltsType.horizontal || isSymmetrical);
            wEditBox.Enabled = (ThisData.Global.boltsType == DSteelConnBeamData.Data.GlobalParams.BoltsType.vertical || isSymmetrical);
        }

        public void SetData()
        {
            // The cast to int drops any fraction, so 2.7 is stored as 2.
            ThisBolts.cols = (int)DFM.GetDataBase(kEditBox);
            ThisBolts.rows = (int)DFM.GetDataBase(wEditBox);
            ThisBolts.dist_e1 = DFM.GetDataBase(e1EditBox);
            ThisBolts.dist_e2 = DFM.GetDataBase(e2EditBox);
            ThisBolts.dist_p = DFM.GetDataBase(pEditBox);
            ThisBolts.dist_p2 = DFM.GetDataBase(p2EditBox);
            ThisBolts.symmetry = CenterCheckBox.Checked;
            // Text is read, so the stored name is whatever the combo displays, including typed
            // text.
            ThisBolts.className = ClassComboBox.Text;
            ThisBolts.diameterName = DiameterComboBox.Text;

            //если соединение несимметричное, то шаг должен быть зависимым и рассчитан из геометрии соединения
            if (!isSymmetrical && ThisBolts.rows != 1)
            {
                // Non-symmetric pitch is spread over the width left after both edges. For example,
                // width 200, e1 40 and rows 3 give (200 − 80) / 2 = 60. A single row skips this,
                // which avoids dividing by zero.
                ThisBolts.dist_p = (component_width.val - 2 * ThisBolts.dist_e1) / (ThisBolts.rows - 1);
            }
        }

        /// <summary>
        /// Disabling the group box disables every child control with it.
        /// </summary>
        public void EnableControls(bool enable)
        {
            TittleGroupBox.Enabled = enable;
        }

        /// <summary>
        /// Moves the count between rows and columns and fixes the other at 1. For example, cols 4
        /// and rows 1 with columns2rows true give rows 4, cols 1 and vertical bolts.
        /// </summary>
        public void SwitchRowsWithColumns(bool columns2rows)
        {
            if (columns2rows)
            {
                ThisBolts.rows = ThisBolts.cols;
                ThisBolts.cols = 1;
                ThisData.Global.boltsType = DSteelConnBeamData.Data.GlobalParams.BoltsType.vertical;
            }
            if (!columns2rows)
            {
                ThisBolts.cols = ThisBolts.rows;
                ThisBolts.rows = 1;
                ThisData.Global.boltsType = DSteelConnBeamData.Data.GlobalParams.BoltsType.horizontal;
            }
            // Only visibility and enabled state are refreshed here; the edit boxes show the new
            // counts after SetDialog next runs.
            SetDistanceLabel();
        }

        /// <summary>
        /// A pitch only has meaning between at least two bolts, so p follows rows and p2 follows
        /// cols.
        /// </summary>
        private void SetDistEnable()
        {
            bool enabled;
            enabled = ThisBolts.rows != 1;
            pEditBox.Enabled = enabled;
            // OnDisableAction is switched together with Enabled, StaleData while editable and
            // StaleBehavior while locked.
            pEditBox.OnDisableAction = enabled ? EOnDisable.StaleData : EOnDisable.StaleBehavior;

            enabled = ThisBolts.cols != 1;
            p2EditBox.Enabled = enabled;
            p2EditBox.OnDisableAction = enabled ? EOnDisable.StaleData : EOnDisable.StaleBehavior;
        }

        /// <summary>
        /// Ignored during SetDialog; otherwise stores the new symmetry flag and locks or unlocks
        /// the derived edge distance, recomputing it.
        /// </summary>
        private void CenterCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            if (setDialogActive)
                return;

            CheckBox cb = sender as CheckBox;
            ThisBolts.symmetry = cb.Checked;

            // Same four codes that SetDialog uses for isSymmetrical, tested here directly from
            // ThisData.
            if (ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004 ||
                ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004_POL ||
                ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004_FRA ||
                ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.PN03200)
            {
                if (dialogType == DSteelConnBeamData.Data.DialogType.seat_bolts &&
                    DSteelConnBeamData.Data.Side.main == side)
                {
                    e2EditBox.Enabled = !ThisBolts.symmetry;
                    SetDist_e2();
                }
                else
                {
                    e1EditBox.Enabled = !ThisBolts.symmetry;
                    SetDist_e1();
                }
            }
            else
            {
                // For CM66 or EURO, SetDist_e1 leaves e1 as it is, so only the enabled state
                // changes.
                e1EditBox.Enabled = !ThisBolts.symmetry;
                SetDist_e1();
            }
        }

        /// <summary>
        /// Centres the rows: e1 = (width − (rows − 1) × p) / 2. For example, width 200, rows 3 and
        /// p 60 give (200 − 120) / 2 = 40. The result goes to both ThisBolts and the box; nothing
        /// happens for CM66, EURO or with symmetry off.
        /// </summary>
        public void SetDist_e1()
        {
            if (ThisData.Global.code != DSteelConnBeamData.Data.JointCodeNumber.CM66 &&
                ThisData.Global.code != DSteelConnBeamData.Data.JointCodeNumber.EURO &&
                ThisBolts.symmetry)
            {
                ThisBolts.dist_e1 = (component_width.val - (ThisBolts.rows - 1) * ThisBolts.dist_p) / 2;
                DFM.SetDataBase(e1EditBox, ThisBolts.dist_e1);
            }
        }

        /// <summary>
        /// Column counterpart of SetDist_e1 using cols and p2. For example, width 150, cols 2 and
        /// p2 70 give (150 − 70) / 2 = 40.
        /// </summary>
        public void SetDist_e2()
        {
            if (ThisData.Global.code != DSteelConnBeamData.Data.JointCodeNumber.CM66 &&
                ThisData.Global.code != DSteelConnBeamData.Data.JointCodeNumber.EURO &&
                ThisBolts.symmetry)
            {
                ThisBolts.dist_e2 = (component_width.val - (ThisBolts.cols - 1) * ThisBolts.dist_p2) / 2;
                DFM.SetDataBase(e2EditBox, ThisBolts.dist_e2);
            }
        }

        private void kEditBox_Leave(object sender, EventArgs e)
        {
            if (setDialogActive)
                return;

            // The column count decides whether the column pitch is enabled, and it changes e2 when
            // e2 is centred on columns.
            ThisBolts.cols = (int)DFM.GetDataBase(kEditBox);

            // Only seat bolts on the main side under the four codes recompute e2 here, because
            // only e2 depends on the column count; e1 uses rows.
            if ((ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004 ||
                ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004_POL ||
                ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004_FRA ||
                ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.PN03200) &&
                dialogType == DSteelConnBeamData.Data.DialogType.seat_bolts &&
                DSteelConnBeamData.Data.Side.main == side)
            {
                SetDist_e2();
            }
            // Re-evaluated because the column count may have become 1 or stopped being 1.
            SetDistEnable();
        }

        /// <summary>
        /// Stores the new row count, recomputes the derived edge with the same branching as
        /// CenterCheckBox_CheckedChanged, then refreshes which pitch boxes are editable.
        /// </summary>
        private void wEditBox_Leave(object sender, EventArgs e)
        {
            if (setDialogActive)
                return;

            ThisBolts.rows = (int)DFM.GetDataBase(wEditBox);

            if (ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004 ||
                ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004_POL ||
                ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004_FRA ||
                ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.PN03200)
            {
                if (dialogType == DSteelConnBeamData.Data.DialogType.seat_bolts &&
                    DSteelConnBeamData.Data.Side.main == side)
                {
                    SetDist_e2();
                }
                else
                {
                    SetDist_e1();
                }
            }
            else
            {
                SetDist_e1();
            }
            SetDistEnable();
        }

        private void UsrCtrlBolts_VisibleChanged(object sender, EventArgs e)//событие при открытии диалога на странице болтов
        {
            if (setDialogActive)
                return;
            // ThisData is null until SetParameters runs; hiding the control also raises this event
            // and needs no image.
            if (ThisData == null || !this.Visible)
                return;

            // Stiffened beam-to-girder joints choose the image by side and stiffener length only
            // (indexes 0 to 3) and return, so the rules below never override them.
            if (ThisData.Selection.stiff && ThisData.Global.connectionType == DSteelConnBeamData.Data.GlobalParams.ConnectionType.b2g)
            {
                if (side == DSteelConnBeamData.Data.Side.main)
                {
                    if (ThisData.Selection.stiffLeft == DSteelConnBeamData.Data.SelectionParams.StiffType.short_s)
                    {
                        pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[0]);
                    }
                    else
                    {
                        pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[1]);
                    }
                }
                else
                {
                    if (ThisData.Selection.stiffRight == DSteelConnBeamData.Data.SelectionParams.StiffType.short_s)
                    {
                        pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[2]);
                    }
                    else //long
                    {
                        pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[3]);
                    }
                }

                return;
            }

            // Symmetric layouts choose from indexes 0 to 4 by side and beam type alone.
            if (isSymmetrical)
            {
                if (side == DSteelConnBeamData.Data.Side.main && ThisData.Selection.beamType == DSteelConnBeamData.Data.SelectionParams.BeamType.web)
                {
                    pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[0]);
                }
                if (side == DSteelConnBeamData.Data.Side.main && ThisData.Selection.beamType == DSteelConnBeamData.Data.SelectionParams.BeamType.web)
                {
                    pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[1]);
                }
                if (side == DSteelConnBeamData.Data.Side.right && ThisData.Selection.beamType == DSteelConnBeamData.Data.SelectionParams.BeamType.web)
                {
                    pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[2]);
                }
                if (side == DSteelConnBeamData.Data.Side.main && ThisData.Selection.beamType == DSteelConnBeamData.Data.SelectionParams.BeamType.flange)
                {
                    pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[3]);
                }
                if (side == DSteelConnBeamData.Data.Side.right && ThisData.Selection.beamType == DSteelConnBeamData.Data.SelectionParams.BeamType.flange)
                {
                    pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[4]);
                }
            }
            else
            {
                // Non-symmetric layouts have two images per side and beam type, the vertical one
                // first. For example, right side, flange and horizontal bolts give img[12]. Sides
                // other than main and right leave the image unchanged.
                if (side == DSteelConnBeamData.Data.Side.main && ThisData.Selection.beamType == DSteelConnBeamData.Data.SelectionParams.BeamType.web)
                {
                    if (ThisData.Global.boltsType == DSteelConnBeamData.Data.GlobalParams.BoltsType.vertical)
                    {
                        pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[5]);
                    }
                    else
                    {
                        pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[6]);
                    }
                }

                if (side == DSteelConnBeamData.Data.Side.right && ThisData.Selection.beamType == DSteelConnBeamData.Data.SelectionParams.BeamType.web)
                {
                    if (ThisData.Global.boltsType == DSteelConnBeamData.Data.GlobalParams.BoltsType.vertical)
                    {
                        pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[7]);
                    }
                    else
                    {
                        pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[8]);
                    }
                }

                if (side == DSteelConnBeamData.Data.Side.main && ThisData.Selection.beamType == DSteelConnBeamData.Data.SelectionParams.BeamType.flange)
                {
                    if (ThisData.Global.boltsType == DSteelConnBeamData.Data.GlobalParams.BoltsType.vertical)
                    {
                        pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[9]);
                    }
                    else
                    {
                        pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[10]);
                    }
                }

                if (side == DSteelConnBeamData.Data.Side.right && ThisData.Selection.beamType == DSteelConnBeamData.Data.SelectionParams.BeamType.flange)
                {
                    if (ThisData.Global.boltsType == DSteelConnBeamData.Data.GlobalParams.BoltsType.vertical)
                    {
                        pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[11]);
                    }
                    else
                    {
                        pictureBox.BackgroundImage = (Image)ThisResourceManager.GetObject(img[12]);
                    }
                }
            }
        }

        /// <summary>
        /// Ignored during SetDialog; otherwise stores the new pitch and recomputes the derived edge
        /// distance.
        /// </summary>
        private void pEditBox_Leave(object sender, EventArgs e)
        {
            if (setDialogActive)
                return;

            // p2EditBox has no Leave handler, so a changed p2 reaches ThisBolts only through
            // SetData.
            ThisBolts.dist_p = DFM.GetDataBase(pEditBox);

            if (ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004 ||
                ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004_POL ||
                ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.EURO2004_FRA ||
                ThisData.Global.code == DSteelConnBeamData.Data.JointCodeNumber.PN03200)
            {
                // For seat bolts on the main side this recomputes e2, which uses p2 and cols
                // rather than the pitch just stored.
                if (dialogType == DSteelConnBeamData.Data.DialogType.seat_bolts &&
                    DSteelConnBeamData.Data.Side.main == side)
                {
                    SetDist_e2();
                }
                else
                {
                    SetDist_e1();
                }
            }
            else
            {
                SetDist_e1();
            }
        }
    }
}
