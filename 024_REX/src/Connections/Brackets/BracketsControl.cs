/*
 * Edits the upper and lower bracket and the optional upper and lower tension plates of a steel
 * connection, keeping the shared ThisData record and this panel's edit boxes in step.
 * SetDialog_Common pushes ThisData into the controls while FBatch is raised. SetData_Common copies
 * the controls back, skipping any bracket whose type is none and any plate that does not exist.
 * The type combos and plate checkboxes fire handlers that store the new state, fill still-zero
 * sizes with defaults, recompute the derived bracket angle and cap the plate length. Each change
 * then rebuilds the preview from two stacked bitmaps and asks sibling panels, reached through
 * SteelConnectionExtension, to redraw.
 */
using System;
using System.Collections.Generic;
using REX.Common;
using REX.Common.Engine;
using Autodesk.REX.Controls.Common;
using static REX.DSteelConnB2CEP.Data;
using System.Drawing;
using REX.Common.Engine.Controls;
using System.Windows.Forms;
using ExtensionAccessor;
using FormControls;
using LayoutSupport;
using ExtensionControls;
using ImageComboControls;
using Properties = REX.DSteelConnB2CEP.Properties;


namespace Connections.Brackets
{
    internal partial class BracketsControl : ExtensionControlBase
    {
        /// <summary>
        /// True only while SetDialog_Common runs. The type and checkbox handlers fire during that
        /// load, and this flag lets them skip the plates preview and bolt layout refreshes;
        /// SetDialog_Common itself leaves them out.
        /// </summary>
        private bool FBatch = false;

        /// <summary>
        /// The base constructor receives the extension, so ThisData, ThisExtension and DFM come
        /// from the base class.
        /// </summary>
        public BracketsControl(REXExtension Ext)
            : base(Ext)
        {
            InitializeComponent();
            // Runs after InitializeComponent, so the designer controls and their event wiring
            // already exist when it runs.
            InitializeControl();
        }

        /// <summary>
        /// Puts the same material index into all four material combos: both bracket combos and both
        /// plate combos. The Tag of each combo also records that index.
        /// </summary>
        public void SetComboIndex(int index)
        {
            // Each combo is checked on its own, so a short list keeps its old selection while
            // longer lists take the index. An index of -1 always passes this test and clears the
            // selection.
            if (this.upBracketMaterial.Items.Count > index)
            {
                this.upBracketMaterial.SelectedIndex = index;
                this.upBracketMaterial.Tag = index;
            }
            if (this.downBracketMaterial.Items.Count > index)
            {
                this.downBracketMaterial.SelectedIndex = index;
                this.downBracketMaterial.Tag = index;
            }
            if (this.upStiffPlateMaterial.Items.Count > index)
            {
                this.upStiffPlateMaterial.SelectedIndex = index;
                this.upStiffPlateMaterial.Tag = index;
            }
            if (this.downStiffPlateMaterial.Items.Count > index)
            {
                this.downStiffPlateMaterial.SelectedIndex = index;
                this.downStiffPlateMaterial.Tag = index;
            }
        }

        /// <summary>
        /// Derives the bracket's inclination from its height and length, tilted by the beam angle
        /// theta. The result goes into bracket.angle through the ref parameter. The length is
        /// projected onto the horizontal (x) and vertical (z) axes. For an upper bracket, z is
        /// subtracted from the height; for a lower bracket, it is added.
        /// </summary>
        internal void ComputeBracketAngle(ref BracketParams bracket, double theta, bool upper)
        {
            double x = Math.Cos(theta) * bracket.length;
            double z = Math.Sin(theta) * bracket.length;
            int coeff = upper ? -1 : 1;
            // Worked example: length 0.3, height 0.14 and theta 0 give x 0.3 and z 0, so the angle
            // is atan(0.4667), about 0.437 rad. For a lower bracket with theta 0.1, x is about
            // 0.2985 and z about 0.0300, giving atan(0.5693), about 0.518 rad. An upper bracket
            // with the same inputs would use 0.14 minus 0.0300 instead.
            bracket.angle = Math.Atan((bracket.height + coeff * z) / x);
        }

        /// <summary>
        /// Sets both bracket widths to the narrower of the beam section width and the column width,
        /// and shows them in the width edits. For example, a beam b of 0.2 and a column b of 0.18
        /// give 0.18 for both brackets.
        /// </summary>
        public void SyncBracketWidths()
        {
            ThisData.BracketUpper.width = Math.Min(ThisData.Beam.Section.Dimens.b, ThisData.Column.Dimens.b);
            ThisData.BracketLower.width = Math.Min(ThisData.Beam.Section.Dimens.b, ThisData.Column.Dimens.b);
            DFM.SetDataBase(this.upWidthEdit, ThisData.BracketUpper.width);
            DFM.SetDataBase(this.downWidthEdit, ThisData.BracketLower.width);
        }


        /// <summary>
        /// Swaps in a freshly composed preview picture. Only the two knee types handled below
        /// produce an image. For any other type, or when ThisData is null, the current picture
        /// stays.
        /// </summary>
        public void UpdateBracketImage()
        {
            if (ThisData != null)
            {
                switch (ThisData.Global.kneeType)
                {
                    case GlobalParams.Type.beam2column:
                        pictureBox.Image = UpdateImage_with_Column();
                        break;
                    case GlobalParams.Type.beam2column_continue:
                        pictureBox.Image = UpdateImage_without_Column();
                        break;
                }
            }
        }

        /// <summary>
        /// Rebuilds both type combos from scratch. Each image list is refilled with three pictures
        /// chosen by knee type and by bolted or welded, and three items index them in a fixed
        /// order. Then the stored bracket type is selected.
        /// </summary>
        private void UpdateDialog()
        {
            // Cleared first so that the three images added below sit at indexes 0, 1 and 2. If the
            // knee type matches neither case, the list stays empty.
            upTypeImageList.Images.Clear();
            GlobalParams.Type type = ThisData.Global.kneeType;

            switch (type)
            {
                case GlobalParams.Type.beam2column:
                    if (ThisData.Global.isBolted)
                    {
                        upTypeImageList.Images.Add(Properties.Resources.ComboBcNoBrackets());
                        upTypeImageList.Images.Add(Properties.Resources.ComboBcBracketUp());
                        upTypeImageList.Images.Add(Properties.Resources.ComboBcStiffUp());
                    }
                    else
                    {
                        upTypeImageList.Images.Add(Properties.Resources.ComboBcWeldedNoBrackets());
                        upTypeImageList.Images.Add(Properties.Resources.ComboBcWeldedBracketUp());
                        upTypeImageList.Images.Add(Properties.Resources.ComboBcWeldedStiffUp());
                    }
                    break;
                case GlobalParams.Type.beam2column_continue:
                    if (ThisData.Global.isBolted)
                    {
                        upTypeImageList.Images.Add(Properties.Resources.NoBrackets());
                        upTypeImageList.Images.Add(Properties.Resources.BracketUp());
                        upTypeImageList.Images.Add(Properties.Resources.VstiffUp());
                    }
                    else
                    {
                        upTypeImageList.Images.Add(Properties.Resources.ComboWeldedNoBrackets());
                        upTypeImageList.Images.Add(Properties.Resources.ComboWeldedBracketUp());
                        upTypeImageList.Images.Add(Properties.Resources.ComboWeldedStiffUp());
                    }
                    break;
            }
            // Clearing the items also clears the selection. The SelectedIndex assignment below
            // therefore counts as a change, and it fires UpTypeChanged through the designer
            // wiring.
            upTypeCombo.Items.Clear();
            upTypeCombo.SetImageList(upTypeImageList);
            // The item order 0 = none, 1 = bracket, 2 = vertical stiffener must match the index
            // mapping in UpTypeChanged, SetData_Common and SetDialog_Common.
            upTypeCombo.Items.Add(new ImageComboItem(0));
            upTypeCombo.Items.Add(new ImageComboItem(1));
            upTypeCombo.Items.Add(new ImageComboItem(2));

            // Selecting the index runs UpTypeChanged. That handler writes the type back, fills
            // zero dimensions with defaults and refreshes the views.
            switch (ThisData.BracketUpper.type)
            {
                case BracketParams.Type.none:
                    upTypeCombo.SelectedIndex = 0;
                    break;
                case BracketParams.Type.bracket:
                    upTypeCombo.SelectedIndex = 1;
                    break;
                case BracketParams.Type.vstiff:
                    upTypeCombo.SelectedIndex = 2;
                    break;
                default:
                    break;
            }

            // The same rebuild for the lower combo, using the downward-facing pictures for the
            // chosen knee type.
            downTypeImageList.Images.Clear();
            switch (ThisData.Global.kneeType)
            {
                case GlobalParams.Type.beam2column:
                    if (ThisData.Global.isBolted)
                    {
                        downTypeImageList.Images.Add(Properties.Resources.ComboBcNoBrackets());
                        downTypeImageList.Images.Add(Properties.Resources.ComboBcBracketDown());
                        downTypeImageList.Images.Add(Properties.Resources.ComboBcStiffDown());
                    }
                    else
                    {
                        downTypeImageList.Images.Add(Properties.Resources.ComboBcWeldedNoBrackets());
                        downTypeImageList.Images.Add(Properties.Resources.ComboBcWeldedBracketDown());
                        downTypeImageList.Images.Add(Properties.Resources.ComboBcWeldedStiffDown());
                    }
                    break;
                case GlobalParams.Type.beam2column_continue:
                    if (ThisData.Global.isBolted)
                    {
                        downTypeImageList.Images.Add(Properties.Resources.NoBrackets());
                        downTypeImageList.Images.Add(Properties.Resources.BracketDown());
                        downTypeImageList.Images.Add(Properties.Resources.VstiffDown());
                    }
                    else
                    {
                        downTypeImageList.Images.Add(Properties.Resources.ComboWeldedNoBrackets());
                        downTypeImageList.Images.Add(Properties.Resources.ComboWeldedBracketDown());
                        downTypeImageList.Images.Add(Properties.Resources.ComboWeldedStiffDown());
                    }
                    break;
            }
            downTypeCombo.Items.Clear();
            downTypeCombo.SetImageList(downTypeImageList);
            downTypeCombo.Items.Add(new ImageComboItem(0));
            downTypeCombo.Items.Add(new ImageComboItem(1));
            downTypeCombo.Items.Add(new ImageComboItem(2));

            // As above, this assignment runs DownTypeChanged, which also recomputes the lower
            // bracket angle.
            switch (ThisData.BracketLower.type)
            {
                case BracketParams.Type.none:
                    downTypeCombo.SelectedIndex = 0;
                    break;
                case BracketParams.Type.bracket:
                    downTypeCombo.SelectedIndex = 1;
                    break;
                case BracketParams.Type.vstiff:
                    downTypeCombo.SelectedIndex = 2;
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Shows the full field set of a side when its bracket type is bracket or vertical
        /// stiffener, and hides it when the type is none. Both group boxes stay visible in every
        /// case. UpdateVisible must run afterwards to hide the fields that do not apply to a
        /// stiffener.
        /// </summary>
        private void UpdateEnable()
        {
            BracketParams.Type type;

            type = ThisData.BracketUpper.type;
            switch (type)
            {
                case BracketParams.Type.none:
                    Un_UpBracket(false);
                    upGroup.Show();
                    break;
                case BracketParams.Type.bracket:
                    Un_UpBracket(true);
                    upGroup.Show();
                    break;
                case BracketParams.Type.vstiff:
                    Un_UpBracket(true);
                    upGroup.Show();
                    break;
            }

            type = ThisData.BracketLower.type;
            switch (type)
            {
                case BracketParams.Type.none:
                    Un_DownBracket(false);
                    downGroup.Show();
                    break;
                case BracketParams.Type.bracket:
                    Un_DownBracket(true);
                    downGroup.Show();
                    break;
                case BracketParams.Type.vstiff:
                    Un_DownBracket(true);
                    downGroup.Show();
                    break;
                default:
                    break;
            }
        }

        /// <summary>
        /// Refines what UpdateEnable showed. A vertical stiffener loses its angle, flange and width
        /// fields. A bracket shows them, with the angle edit disabled because ComputeBracketAngle
        /// fills it. Called after UpdateEnable, since Un_UpBracket(true) and Un_DownBracket(true)
        /// show every field first.
        /// </summary>
        private void UpdateVisible()
        {
            BracketParams.Type type;

            //上フランジブラケット
            type = ThisData.BracketUpper.type;
            switch (type)
            {
                case BracketParams.Type.none:
                    upBracketMaterial.Hide();
                    upBracketMaterialLabel.Hide();
                    break;
                // Only hides fields here; the height, length, web and material fields stay as
                // UpdateEnable left them.
                case BracketParams.Type.vstiff:
                    //ブラケット角度
                    upAngleLabel.Hide();
                    auIndexLabel.Hide();
                    upAngleEdit.Hide();
                    //ブラケットフランジ
                    upFlangeLabel.Hide();
                    tfuIndexLabel.Hide();
                    upFlangeEdit.Hide();
                    //ブラケット幅
                    upWidthLabel.Hide();
                    wuIndexLabel.Hide();
                    upWidthEdit.Hide();
                    break;
                case BracketParams.Type.bracket:
                    //ブラケット角度
                    upAngleLabel.Show();
                    auIndexLabel.Show();
                    upAngleEdit.Show();
                    // Shown but read-only: the angle is derived from height, length and beam
                    // angle, not typed in.
                    upAngleEdit.Enabled = false;
                    //ブラケットフランジ
                    upFlangeLabel.Show();
                    tfuIndexLabel.Show();
                    upFlangeEdit.Show();
                    //ブラケット幅
                    upWidthEdit.Show();
                    wuIndexLabel.Show();
                    upBracketMaterial.Show();
                    upBracketMaterialLabel.Show();
                    break;
            }

            //下フランジブラケット
            type = ThisData.BracketLower.type;
            switch (type)
            {
                // Hides the lower labels, index labels and the angle, flange and width edits. The
                // height, length and web edit boxes themselves are left as UpdateEnable set them.
                case BracketParams.Type.none:
                    //ブラケット高さ
                    downHeightLabel.Hide();
                    hdIndexLabel.Hide();
                    //ブラケット長さ
                    downLengthLabel.Hide();
                    ldIndexLabel.Hide();
                    //ブラケットウェブ
                    downWebLabel.Hide();
                    twdIndexLabel.Hide();
                    //ブラケット幅
                    downWidthEdit.Hide();
                    downWidthLabel.Hide();
                    wdIndexLabel.Hide();

                    downBracketMaterial.Hide();
                    downBracketMaterialLabel.Hide();

                    //ブラケット角度
                    downAngleLabel.Hide();
                    adIndexLabel.Hide();
                    downAngleEdit.Hide();
                    //ブラケットフランジ
                    downFlangeLabel.Hide();
                    tfdIndexLabel.Hide();
                    downFlangeEdit.Hide();
                    //ブラケット幅
                    downWidthLabel.Hide();
                    wdIndexLabel.Hide();
                    downWidthEdit.Hide();
                    break;
                case BracketParams.Type.vstiff:
                    //ブラケット角度
                    downAngleLabel.Hide();
                    adIndexLabel.Hide();
                    downAngleEdit.Hide();
                    //ブラケットフランジ
                    downFlangeLabel.Hide();
                    tfdIndexLabel.Hide();
                    downFlangeEdit.Hide();
                    //ブラケット幅
                    downWidthLabel.Hide();
                    wdIndexLabel.Hide();
                    downWidthEdit.Hide();
                    break;
                case BracketParams.Type.bracket:
                    //ブラケット角度
                    downAngleLabel.Show();
                    adIndexLabel.Show();
                    downAngleEdit.Show();
                    // Read-only for the same reason as the upper angle edit: the angle is computed
                    // by ComputeBracketAngle.
                    downAngleEdit.Enabled = false;
                    //ブラケットフランジ
                    downFlangeLabel.Show();
                    tfdIndexLabel.Show();
                    downFlangeEdit.Show();
                    //ブラケット幅
                    downWidthEdit.Show();
                    downWidthLabel.Show();
                    wdIndexLabel.Show();

                    downBracketMaterial.Show();
                    downBracketMaterialLabel.Show();
                    break;
            }
            ((SteelConnectionExtension)ThisExtension).GetStiffenerDetailsControl().LoadPictureBackground();
        }

        /// <summary>
        /// Shows or hides all twenty upper-bracket controls in one step: every label, index label,
        /// edit and the material combo.
        /// </summary>
        private void Un_UpBracket(bool show)
        {
            if (show == true)
            {
                upHeightLabel.Show();
                huIndexLabel.Show();
                upHeightEdit.Show();
                upLengthLabel.Show();
                luIndexLabel.Show();
                upLengthEdit.Show();
                upWebLabel.Show();
                twuIndexLabel.Show();
                upWebEdit.Show();
                upFlangeLabel.Show();
                tfuIndexLabel.Show();
                upFlangeEdit.Show();
                upAngleLabel.Show();
                auIndexLabel.Show();
                upAngleEdit.Show();
                upWidthEdit.Show();
                upWidthLabel.Show();
                wuIndexLabel.Show();
                upBracketMaterial.Show();
                upBracketMaterialLabel.Show();
            }
            else
            {
                upHeightLabel.Hide();
                huIndexLabel.Hide();
                upHeightEdit.Hide();
                upLengthLabel.Hide();
                luIndexLabel.Hide();
                upLengthEdit.Hide();
                upWebLabel.Hide();
                twuIndexLabel.Hide();
                upWebEdit.Hide();
                upFlangeLabel.Hide();
                tfuIndexLabel.Hide();
                upFlangeEdit.Hide();
                upAngleLabel.Hide();
                auIndexLabel.Hide();
                upAngleEdit.Hide();
                upWidthEdit.Hide();
                upWidthLabel.Hide();
                wuIndexLabel.Hide();
                upBracketMaterial.Hide();
                upBracketMaterialLabel.Hide();
            }
        }

        /// <summary>
        /// Lower-side twin of Un_UpBracket, covering the same twenty controls on the lower side.
        /// </summary>
        private void Un_DownBracket(bool show)
        {
            if (show == true)
            {
                downHeightLabel.Show();
                hdIndexLabel.Show();
                downHeightEdit.Show();
                downLengthLabel.Show();
                ldIndexLabel.Show();
                downLengthEdit.Show();
                downWebLabel.Show();
                twdIndexLabel.Show();
                downWebEdit.Show();
                downFlangeLabel.Show();
                tfdIndexLabel.Show();
                downFlangeEdit.Show();
                downAngleLabel.Show();
                adIndexLabel.Show();
                downAngleEdit.Show();
                downWidthEdit.Show();
                downWidthLabel.Show();
                wdIndexLabel.Show();
                downBracketMaterial.Show();
                downBracketMaterialLabel.Show();
            }
            else
            {
                downHeightLabel.Hide();
                hdIndexLabel.Hide();
                downHeightEdit.Hide();
                downLengthLabel.Hide();
                ldIndexLabel.Hide();
                downLengthEdit.Hide();
                downWebLabel.Hide();
                twdIndexLabel.Hide();
                downWebEdit.Hide();
                downFlangeLabel.Hide();
                tfdIndexLabel.Hide();
                downFlangeEdit.Hide();
                downAngleLabel.Hide();
                adIndexLabel.Hide();
                downAngleEdit.Hide();
                downWidthEdit.Hide();
                downWidthLabel.Hide();
                wdIndexLabel.Hide();
                downBracketMaterial.Hide();
                downBracketMaterialLabel.Hide();
            }
        }

        /// <summary>
        /// Sets the enabled state of the four material combos. A bracket combo is tied to its
        /// bracket type not being none, and a plate combo to the plate's exist flag. The helper
        /// also receives the global isDefComponentMaterialSet flag.
        /// </summary>
        private void UpdateMessages()
        {
            ControlStateHelper.SetComboBoxEnabled(upBracketMaterial,
                (ThisData.BracketUpper.type != BracketParams.Type.none), ThisData.Global.isDefComponentMaterialSet);
            ControlStateHelper.SetComboBoxEnabled(downBracketMaterial,
                (ThisData.BracketLower.type != BracketParams.Type.none), ThisData.Global.isDefComponentMaterialSet);
            ControlStateHelper.SetComboBoxEnabled(upStiffPlateMaterial,
                ThisData.TensionPlateUpper.exist, ThisData.Global.isDefComponentMaterialSet);
            ControlStateHelper.SetComboBoxEnabled(downStiffPlateMaterial,
                ThisData.TensionPlateLower.exist, ThisData.Global.isDefComponentMaterialSet);
        }

        /// <summary>
        /// Gives the cap used for the lower tension plate length, and half of it gives the plate's
        /// default length when a bracket is present.
        /// </summary>
        private double Abst_Btm()
        {
            // The threshold here is 0.01 on the lower bracket angle; Abst_Btm_2 uses 1e-12 on the
            // upper angle.
            if (Math.Abs(ThisData.BracketLower.angle) > 0.01)
            {
                // The hypotenuse of the bracket's length and height. For example, length 0.3 and
                // height 0.14 give sqrt(0.1096), about 0.331.
                return Math.Sqrt(ThisData.BracketLower.length * ThisData.BracketLower.length +
                        ThisData.BracketLower.height * ThisData.BracketLower.height);
            }
            else
            {
                // Below the threshold, the length's vertical share from the beam angle is added to
                // the height and divided by the sine of the bracket angle.
                return (ThisData.BracketLower.length * Math.Sin(ThisData.Beam.angle) + ThisData.BracketLower.height) / Math.Sin(ThisData.BracketLower.angle);
            }
        }

        /// <summary>
        /// Upper counterpart of Abst_Btm. It caps the upper plate length and supplies its default,
        /// and it negates the beam angle in the fallback branch.
        /// </summary>
        private double Abst_Btm_2()
        {
            if (Math.Abs(ThisData.BracketUpper.angle) > 1e-12)
            {
                return Math.Sqrt(ThisData.BracketUpper.length * ThisData.BracketUpper.length + ThisData.BracketUpper.height * ThisData.BracketUpper.height);
            }
            else
            {
                return (ThisData.BracketUpper.length * Math.Sin(-ThisData.Beam.angle) + ThisData.BracketUpper.height) / Math.Sin(ThisData.BracketUpper.angle);
            }
        }

        /// <summary>
        /// Refreshes the plates panel's preview picture through the extension.
        /// </summary>
        private void UpdateBoltsPanel()
        {
            SteelConnectionExtension ext = (SteelConnectionExtension)ThisExtension;
            ext.GetPlatesControl().UpdatePreviewImage();
        }

        /// <summary>
        /// Asks the bolts panel to refresh its bolt layout.
        /// </summary>
        private void UpdateDetailsPanel()
        {
            SteelConnectionExtension ext = (SteelConnectionExtension)ThisExtension;
            ext.GetBoltsControl().RefreshBoltLayout();
        }

        /// <summary>
        /// Composes the preview for the beam2column knee type. An upper picture is drawn at the top
        /// and a lower picture directly beneath it. Each picture is chosen by bracket type, by
        /// whether the tension plate exists (for none and bracket only) and by bolted or welded.
        /// </summary>
        private Image UpdateImage_with_Column()
        {
            Bitmap _imageBracketUpper = null;
            Bitmap _imageBracketLower = null;
            // The canvas takes the picture box size, so any part of the two pictures beyond it is
            // cut off.
            Bitmap img = new Bitmap(pictureBox.Width, pictureBox.Height);
            Graphics g;

            switch (ThisData.BracketUpper.type)
            {
                case BracketParams.Type.none:
                    if (ThisData.TensionPlateUpper.exist)
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketUpper = Properties.Resources.BracketBcUpPlate();
                        }
                        else
                        {
                            _imageBracketUpper = Properties.Resources.BracketBcWeldedUpPlate();
                        }
                    }
                    else
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketUpper = Properties.Resources.BracketBcUpNone();
                        }
                        else
                        {
                            _imageBracketUpper = Properties.Resources.BracketBcWeldedUpNone();
                        }
                    }
                    break;
                case BracketParams.Type.bracket:
                    if (ThisData.TensionPlateUpper.exist)
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketUpper = Properties.Resources.BracketBcUpBracketPlate();
                        }
                        else
                        {
                            _imageBracketUpper = Properties.Resources.BracketBcWeldedUpBracketPlate();
                        }
                    }
                    else
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketUpper = Properties.Resources.BracketBcUpBracket();
                        }
                        else
                        {
                            _imageBracketUpper = Properties.Resources.BracketBcWeldedUpBracket();
                        }
                    }
                    break;
                // A vertical stiffener has one picture per joint kind, whatever the tension plate
                // flag says.
                case BracketParams.Type.vstiff:
                    if (ThisData.Global.isBolted)
                    {
                        _imageBracketUpper = Properties.Resources.BracketBcUpStiff();
                    }
                    else
                    {
                        _imageBracketUpper = Properties.Resources.BracketBcWeldedUpStiff();
                    }
                    break;
            }

            // The lower pictures here are the same resources that UpdateImage_without_Column uses;
            // only the upper half differs between the two knee types.
            switch (ThisData.BracketLower.type)
            {
                case BracketParams.Type.none:
                    if (ThisData.TensionPlateLower.exist)
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketLower = Properties.Resources.BracketLowPlate();
                        }
                        else
                        {
                            _imageBracketLower = Properties.Resources.BracketWeldedLowPlate();
                        }
                    }
                    else
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketLower = Properties.Resources.BracketLowNone();
                        }
                        else
                        {
                            _imageBracketLower = Properties.Resources.BracketWeldedLowNone();
                        }
                    }
                    break;
                case BracketParams.Type.bracket:
                    if (ThisData.TensionPlateLower.exist)
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketLower = Properties.Resources.BracketLowBracketPlate();
                        }
                        else
                        {
                            _imageBracketLower = Properties.Resources.BracketWeldedLowBracketPlate();
                        }
                    }
                    else
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketLower = Properties.Resources.BracketLowBracket();
                        }
                        else
                        {
                            _imageBracketLower = Properties.Resources.BracketWeldedLowBracket();
                        }
                    }
                    break;
                case BracketParams.Type.vstiff:
                    if (ThisData.Global.isBolted)
                    {
                        _imageBracketLower = Properties.Resources.BracketLowStiff();
                    }
                    else
                    {
                        _imageBracketLower = Properties.Resources.BracketWeldedLowStiff();
                    }
                    break;
            }
            g = Graphics.FromImage((Image)img);
            g.DrawImage((Image)_imageBracketUpper, 0, 0);
            // The lower picture starts at the upper picture's height, so the two stack without a
            // gap or overlap.
            g.DrawImage((Image)_imageBracketLower, 0, _imageBracketUpper.Height);
            return (Image)img;
        }
        /// <summary>
        /// Builds the beam2column_continue preview the same way as UpdateImage_with_Column, taking
        /// the upper pictures from the non-Bc resource set.
        /// </summary>
        private Image UpdateImage_without_Column()
        {
            Bitmap _imageBracketUpper = null;
            Bitmap _imageBracketLower = null;
            Bitmap img = new Bitmap(pictureBox.Width, pictureBox.Height);

            switch (ThisData.BracketUpper.type)
            {
                case BracketParams.Type.none:
                    if (ThisData.TensionPlateUpper.exist)
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketUpper = Properties.Resources.BracketUpPlate();
                        }
                        else
                        {
                            _imageBracketUpper = Properties.Resources.BracketWeldedUpPlate();
                        }
                    }
                    else
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketUpper = Properties.Resources.BracketUpNone();
                        }
                        else
                        {
                            _imageBracketUpper = Properties.Resources.BracketWeldedUpNone();
                        }
                    }
                    break;
                case BracketParams.Type.bracket:
                    if (ThisData.TensionPlateUpper.exist)
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketUpper = Properties.Resources.BracketUpBracketPlate();
                        }
                        else
                        {
                            _imageBracketUpper = Properties.Resources.BracketWeldedUpBracketPlate();
                        }
                    }
                    else
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketUpper = Properties.Resources.BracketUpBracket();
                        }
                        else
                        {
                            _imageBracketUpper = Properties.Resources.BracketWeldedUpBracket();
                        }
                    }
                    break;
                case BracketParams.Type.vstiff:
                    if (ThisData.Global.isBolted)
                    {
                        _imageBracketUpper = Properties.Resources.BracketUpStiff();
                    }
                    else
                    {
                        _imageBracketUpper = Properties.Resources.BracketWeldedUpStiff();
                    }
                    break;
            }

            switch (ThisData.BracketLower.type)
            {
                case BracketParams.Type.none:
                    if (ThisData.TensionPlateLower.exist)
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketLower = Properties.Resources.BracketLowPlate();
                        }
                        else
                        {
                            _imageBracketLower = Properties.Resources.BracketWeldedLowPlate();
                        }
                    }
                    else
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketLower = Properties.Resources.BracketLowNone();
                        }
                        else
                        {
                            _imageBracketLower = Properties.Resources.BracketWeldedLowNone();
                        }
                    }
                    break;
                case BracketParams.Type.bracket:
                    if (ThisData.TensionPlateLower.exist)
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketLower = Properties.Resources.BracketLowBracketPlate();
                        }
                        else
                        {
                            _imageBracketLower = Properties.Resources.BracketWeldedLowBracketPlate();
                        }
                    }
                    else
                    {
                        if (ThisData.Global.isBolted)
                        {
                            _imageBracketLower = Properties.Resources.BracketLowBracket();
                        }
                        else
                        {
                            _imageBracketLower = Properties.Resources.BracketWeldedLowBracket();
                        }
                    }
                    break;
                case BracketParams.Type.vstiff:
                    if (ThisData.Global.isBolted)
                    {
                        _imageBracketLower = Properties.Resources.BracketLowStiff();
                    }
                    else
                    {
                        _imageBracketLower = Properties.Resources.BracketWeldedLowStiff();
                    }
                    break;
            }
            Graphics g = Graphics.FromImage((Image)img);
            g.DrawImage((Image)_imageBracketUpper, 0, 0);
            g.DrawImage((Image)_imageBracketLower, 0, _imageBracketUpper.Height);
            return (Image)img;
        }

        #region " イベント処理 "

        /// <summary>
        /// Handles a change of the upper type combo. It stores the new type and adjusts the upper
        /// plate checkbox and defaults. It then limits the plate length and refreshes this panel
        /// and the welds, plates and stiffeners panels.
        /// </summary>
        private void UpTypeChanged(object sender, System.EventArgs e)
        {
            ImageComboBox comboBox = sender as ImageComboBox;

            // The index follows the item order set in UpdateDialog. Any other index leaves the
            // stored type unchanged.
            switch (comboBox.SelectedIndex)
            {
                case 0:
                    ThisData.BracketUpper.type = BracketParams.Type.none;
                    this.upStiffPlateCheckBox.Enabled = true;
                    break;
                case 1:
                    ThisData.BracketUpper.type = BracketParams.Type.bracket;
                    this.upStiffPlateCheckBox.Enabled = true;
                    // Fills only the upper bracket dimensions that are still zero, then recomputes
                    // the angle.
                    DefaultUpperBracketParameters();
                    break;
                case 2:
                    // A vertical stiffener cannot carry an upper tension plate. The plate fields
                    // are disabled and the checkbox is locked off.
                    ThisData.BracketUpper.type = BracketParams.Type.vstiff;
                    EnableUpperPlateParams(false);
                    this.upStiffPlateCheckBox.Enabled = false;
                    // When this changes the checkbox, UpStiffExistChanged runs and sets
                    // TensionPlateUpper.exist to false.
                    this.upStiffPlateCheckBox.Checked = false;
                    DefaultUpperBracketParameters();
                    break;

            }

            // When the plate is shorter than the cap, the cap is moved to Abst_Btm_2. The limit is
            // switched on only for bracket and stiffener types (index not 0).
            if (ThisData.TensionPlateUpper.dimY < Abst_Btm_2())
            {
                DFM.SetBaseMaxValue(this.upStiffPlateLengthEdit, comboBox.SelectedIndex != 0, Abst_Btm_2());
            }

            // When a bracket or stiffener is chosen and the plate is longer than the cap, the
            // plate length is cut to the cap and shown. For example, a dimY of 0.4 against a cap
            // of 0.331 becomes 0.331.
            if ((comboBox.SelectedIndex != 0) && (ThisData.TensionPlateUpper.dimY > Abst_Btm_2()))
            {
                ThisData.TensionPlateUpper.dimY = Abst_Btm_2();
                DFM.SetDataBase(this.upStiffPlateLengthEdit, ThisData.TensionPlateUpper.dimY);
            }

            // The image, then UpdateEnable, then UpdateVisible: visibility must follow enabling
            // because UpdateVisible hides part of what UpdateEnable shows.
            UpdateBracketImage();
            UpdateEnable();
            UpdateVisible();
            UpdateMessages();
            // Skipped during SetDialog_Common so that loading the dialog does not refresh the
            // plates preview and bolt layout on every combo change.
            if (!FBatch)
            {
                UpdateBoltsPanel();
                UpdateDetailsPanel();
            }
            ((SteelConnectionExtension)ThisExtension).GetWeldsControl().DrawConnectionImage();
            ((SteelConnectionExtension)ThisExtension).GetPlatesControl().UpdateFrontHeight();
            ((SteelConnectionExtension)ThisExtension).GetStiffenersControl().UpdatePreviewImage();
        }

        /// <summary>
        /// Lower twin of UpTypeChanged. It also recomputes the lower angle for every index,
        /// including none.
        /// </summary>
        private void DownTypeChanged(object sender, System.EventArgs e)
        {
            ImageComboBox comboBox = sender as ImageComboBox;

            switch (comboBox.SelectedIndex)
            {
                case 0:
                    ThisData.BracketLower.type = BracketParams.Type.none;
                    this.downStiffPlateCheckBox.Enabled = true;
                    break;
                case 1:
                    ThisData.BracketLower.type = BracketParams.Type.bracket;
                    this.downStiffPlateCheckBox.Enabled = true;
                    DefaultLowerBracketParameters();
                    break;
                case 2:
                    ThisData.BracketLower.type = BracketParams.Type.vstiff;
                    // A vertical stiffener cannot carry a lower tension plate either; the plate
                    // fields are disabled and the checkbox is cleared.
                    EnableDownerPlateParams(false);
                    this.downStiffPlateCheckBox.Enabled = false;
                    this.downStiffPlateCheckBox.Checked = false;
                    DefaultLowerBracketParameters();
                    break;
                default:
                    break;
            }

            // Moves the lower plate's length cap to Abst_Btm when the cap exceeds the current
            // plate length. The limit applies only for non-zero indexes.
            if (Abst_Btm() > ThisData.TensionPlateLower.dimY)
            {
                DFM.SetBaseMaxValue(this.downStiffPlateLengthEdit, comboBox.SelectedIndex != 0, Abst_Btm());
            }

            // Only a bracket cuts an over-long lower plate to the cap; a stiffener does not.
            if ((ThisData.BracketLower.type == BracketParams.Type.bracket) && (ThisData.TensionPlateLower.dimY > Abst_Btm()))
            {
                ThisData.TensionPlateLower.dimY = Abst_Btm();
                DFM.SetDataBase(this.downStiffPlateLengthEdit, ThisData.TensionPlateLower.dimY);
            }

            // Keeps the lower angle in step with the beam angle even when no default was filled
            // in.
            ComputeBracketAngle(ref ThisData.BracketLower, ThisData.Beam.angle, false);
            UpdateBracketImage();
            UpdateEnable();
            UpdateVisible();
            UpdateMessages();
            if (!FBatch)
            {
                UpdateBoltsPanel();
                UpdateDetailsPanel();
            }
            ((SteelConnectionExtension)ThisExtension).GetWeldsControl().DrawConnectionImage();
            ((SteelConnectionExtension)ThisExtension).GetPlatesControl().UpdateFrontHeight();
            ((SteelConnectionExtension)ThisExtension).GetStiffenersControl().UpdatePreviewImage();
        }

        /// <summary>
        /// Stores the upper plate checkbox state, enables its fields and defaults any zero plate
        /// size when the plate is turned on. SetDialog_Common calls this with null EventArgs, which
        /// skips the image update.
        /// </summary>
        private void UpStiffExistChanged(object sender, System.EventArgs e)
        {
            CheckBox checkBox = sender as CheckBox;
            ThisData.TensionPlateUpper.exist = checkBox.Checked;
            UpdateMessages();
            // Enables or disables the width, length and thickness fields to match the exist flag.
            // UpdateMessages above has already handled the material combo.
            EnableUpperPlateParams(ThisData.TensionPlateUpper.exist);
            if (ThisData.TensionPlateUpper.exist)
            {
                DefaultUpperPlateParameters();
            }
            // The plates preview is refreshed only outside a dialog load.
            if (!FBatch)
            {
                UpdateBoltsPanel();
            }
            // Null EventArgs marks a direct call from SetDialog_Common, which has already drawn
            // the image.
            if (e != null)
            {
                UpdateBracketImage();
            }
        }

        /// <summary>
        /// Lower counterpart of UpStiffExistChanged. It runs the same steps but enables the fields
        /// before updating the material combo.
        /// </summary>
        private void DownStiffExistChanged(object sender, System.EventArgs e)
        {
            CheckBox checkBox = sender as CheckBox;
            ThisData.TensionPlateLower.exist = checkBox.Checked;
            EnableDownerPlateParams(ThisData.TensionPlateLower.exist);
            UpdateMessages();
            if (ThisData.TensionPlateLower.exist)
            {
                DefaultLowerPlateParameters();
            }
            if (!FBatch)
            {
                UpdateBoltsPanel();
            }
            if (e != null)
            {
                UpdateBracketImage();
            }
        }

        /// <summary>
        /// Fills the upper plate sizes that are still zero (below 1e-12). Values already set,
        /// including those carried over from earlier edits, are kept.
        /// </summary>
        private void DefaultUpperPlateParameters()
        {

            // With a bracket, the default length is half of Abst_Btm_2: a cap of 0.331 gives
            // 0.166. With any other type, it is 0.15.
            if (ThisData.TensionPlateUpper.dimY < 1e-12)
            {
                ThisData.TensionPlateUpper.dimY =
                    (ThisData.BracketUpper.type == BracketParams.Type.bracket) ? Abst_Btm_2() / 2.0 : 0.15;
                DFM.SetDataBase(this.upStiffPlateLengthEdit, ThisData.TensionPlateUpper.dimY);
            }
            if (ThisData.TensionPlateUpper.dimX < 1e-12)
            {
                // For example, a beam width of 0.2 gives a plate width of 0.16.
                ThisData.TensionPlateUpper.dimX = 0.8 * ThisData.Beam.Section.Dimens.b;
                DFM.SetDataBase(this.upStiffPlateWidthEdit, ThisData.TensionPlateUpper.dimX);
            }
            if (ThisData.TensionPlateUpper.thick < 1e-12)
            {
                ThisData.TensionPlateUpper.thick = 0.01;
                DFM.SetDataBase(this.upStiffPlateThickEdit, ThisData.TensionPlateUpper.thick);
            }
        }

        /// <summary>
        /// Lower twin of DefaultUpperPlateParameters. Its length default is based on Abst_Btm.
        /// </summary>
        private void DefaultLowerPlateParameters()
        {
            if (ThisData.TensionPlateLower.dimY < 1e-12)
            {
                ThisData.TensionPlateLower.dimY =
                    (ThisData.BracketLower.type == BracketParams.Type.bracket) ? Abst_Btm() / 2.0 : 0.15;
                DFM.SetDataBase(this.downStiffPlateLengthEdit, ThisData.TensionPlateLower.dimY);
            }
            if (ThisData.TensionPlateLower.dimX < 1e-12)
            {
                ThisData.TensionPlateLower.dimX = 0.8 * ThisData.Beam.Section.Dimens.b;
                DFM.SetDataBase(this.downStiffPlateWidthEdit, ThisData.TensionPlateLower.dimX);
            }
            if (ThisData.TensionPlateLower.thick < 1e-12)
            {
                ThisData.TensionPlateLower.thick = 0.01;
                DFM.SetDataBase(this.downStiffPlateThickEdit, ThisData.TensionPlateLower.thick);
            }
        }

        /// <summary>
        /// Fills the upper bracket sizes that are still zero, writes each new value to its edit,
        /// and then always recomputes and shows the angle. A later type change therefore keeps
        /// sizes already typed in.
        /// </summary>
        private void DefaultUpperBracketParameters()
        {
            // A stiffener defaults to a height of 0.08, and a bracket to 0.14.
            if (ThisData.BracketUpper.height < 1e-12)
            {
                ThisData.BracketUpper.height =
                    (ThisData.BracketUpper.type == BracketParams.Type.vstiff) ? 0.08 : 0.14;
                DFM.SetDataBase(this.upHeightEdit, ThisData.BracketUpper.height);
            }

            if (ThisData.BracketUpper.length < 1e-12)
            {
                if (ThisData.BracketUpper.type == BracketParams.Type.vstiff)
                {
                    // For a stiffener, the length is twice the height: 0.08 gives 0.16.
                    ThisData.BracketUpper.length = 2.0 * ThisData.BracketUpper.height;
                }
                else
                {
                    // For a bracket, the length is 2.3 times the height, rounded to the nearest
                    // 0.05. A height of 0.14 gives 0.322, times 20 is 6.44, plus 0.5 floors to 6,
                    // divided by 20 is 0.30.
                    ThisData.BracketUpper.length = Math.Floor(2.3 * ThisData.BracketUpper.height * 20.0 + 0.5) / 20.0;
                }
                DFM.SetDataBase(this.upLengthEdit, ThisData.BracketUpper.length);
            }

            // Web and flange thicknesses start from the beam's web and flange thicknesses, rounded
            // by MakeSectionBravket.
            if (ThisData.BracketUpper.web < 1e-12)
            {
                ThisData.BracketUpper.web = MakeSectionBravket(ThisData.Beam.Section.Dimens.tw);
                DFM.SetDataBase(this.upWebEdit, ThisData.BracketUpper.web);
            }
            if (ThisData.BracketUpper.flange < 1e-12)
            {
                ThisData.BracketUpper.flange = MakeSectionBravket(ThisData.Beam.Section.Dimens.tf);
                DFM.SetDataBase(this.upFlangeEdit, ThisData.BracketUpper.flange);
            }
            // The default width is the beam width, not the narrower value set by
            // SyncBracketWidths.
            if (ThisData.BracketUpper.width < 1e-12)
            {
                ThisData.BracketUpper.width = ThisData.Beam.Section.Dimens.b;
                DFM.SetDataBase(this.upWidthEdit, ThisData.BracketUpper.width);
            }
            // Runs on every call, so the angle follows the current height, length and beam angle
            // even when nothing was defaulted.
            ComputeBracketAngle(ref ThisData.BracketUpper, ThisData.Beam.angle, true);
            DFM.SetDataBase(this.upAngleEdit, ThisData.BracketUpper.angle);
        }

        /// <summary>
        /// Lower twin of DefaultUpperBracketParameters, with the same defaults. The lower angle is
        /// computed with the plus sign for the vertical offset.
        /// </summary>
        private void DefaultLowerBracketParameters()
        {

            if (ThisData.BracketLower.height < 1e-12)
            {
                ThisData.BracketLower.height =
                    (ThisData.BracketLower.type == BracketParams.Type.vstiff) ? 0.08 : 0.14;
                DFM.SetDataBase(this.downHeightEdit, ThisData.BracketLower.height);
            }

            if (ThisData.BracketLower.length < 1e-12)
            {
                if (ThisData.BracketLower.type == BracketParams.Type.vstiff)
                {
                    ThisData.BracketLower.length = 2.0 * ThisData.BracketLower.height;
                }
                else
                {
                    ThisData.BracketLower.length = Math.Floor(2.3 * ThisData.BracketLower.height * 20.0 + 0.5) / 20.0;
                }
                DFM.SetDataBase(this.downLengthEdit, ThisData.BracketLower.length);
            }

            if (ThisData.BracketLower.web < 1e-12)
            {
                ThisData.BracketLower.web = MakeSectionBravket(ThisData.Beam.Section.Dimens.tw);
                DFM.SetDataBase(this.downWebEdit, ThisData.BracketLower.web);
            }
            if (ThisData.BracketLower.flange < 1e-12)
            {
                ThisData.BracketLower.flange = MakeSectionBravket(ThisData.Beam.Section.Dimens.tf);
            }
            // The flange edit is written on every call, whether or not the flange was just
            // defaulted.
            DFM.SetDataBase(this.downFlangeEdit, ThisData.BracketLower.flange);
            if (ThisData.BracketLower.width < 1e-12)
            {
                ThisData.BracketLower.width = ThisData.Beam.Section.Dimens.b;
                DFM.SetDataBase(this.downWidthEdit, ThisData.BracketLower.width);
            }
            ComputeBracketAngle(ref ThisData.BracketLower, ThisData.Beam.angle, false);
            DFM.SetDataBase(this.downAngleEdit, ThisData.BracketLower.angle);
        }


        /// <summary>
        /// Rounds a thickness to the nearest multiple of 0.002.
        /// </summary>
        private double MakeSectionBravket(double tuu)
        {
            // For example, 0.0071 times 500 is 3.55, plus 0.5 floors to 4, and divided by 500
            // gives 0.008.
            return (Math.Floor(tuu * 500.0 + 0.5) / 500.0);
        }

        /// <summary>
        /// Enables or disables the lower plate's width, length and thickness fields together with
        /// their labels. It also switches what the three edits do when disabled: OnDisable_Hide
        /// when turned off and OnDisable_ShowInitial when turned on.
        /// </summary>
        private void EnableDownerPlateParams(bool enable)
        {
            downStiffPlateWidthLabel.Enabled = enable;
            wpdIndexLabel.Enabled = enable;
            downStiffPlateWidthEdit.Enabled = enable;
            downStiffPlateLengthLabel.Enabled = enable;
            lpdIndexLabel.Enabled = enable;
            downStiffPlateLengthEdit.Enabled = enable;
            downStiffPlateThickLabel.Enabled = enable;
            tpdIndexLabel.Enabled = enable;
            downStiffPlateThickEdit.Enabled = enable;
            downStiffPlateMaterialLabel.Enabled = enable;

            // This is set after Enabled changes; EnableUpperPlateParams sets it before.
            downStiffPlateWidthEdit.OnDisableAction = (enable) ? EOnDisable.OnDisable_ShowInitial : EOnDisable.OnDisable_Hide;
            downStiffPlateLengthEdit.OnDisableAction = (enable) ? EOnDisable.OnDisable_ShowInitial : EOnDisable.OnDisable_Hide;
            downStiffPlateThickEdit.OnDisableAction = (enable) ? EOnDisable.OnDisable_ShowInitial : EOnDisable.OnDisable_Hide;
        }

        /// <summary>
        /// Upper twin of EnableDownerPlateParams. It sets the on-disable action before the enabled
        /// flags.
        /// </summary>
        private void EnableUpperPlateParams(bool enable)
        {
            upStiffPlateWidthEdit.OnDisableAction = (enable) ? EOnDisable.OnDisable_ShowInitial : EOnDisable.OnDisable_Hide;
            upStiffPlateLengthEdit.OnDisableAction = (enable) ? EOnDisable.OnDisable_ShowInitial : EOnDisable.OnDisable_Hide;
            upStiffPlateThickEdit.OnDisableAction = (enable) ? EOnDisable.OnDisable_ShowInitial : EOnDisable.OnDisable_Hide;
            upStiffPlateWidthLabel.Enabled = enable;
            wpuIndexLabel.Enabled = enable;
            upStiffPlateWidthEdit.Enabled = enable;
            upStiffPlateLengthLabel.Enabled = enable;
            lpuIndexLabel.Enabled = enable;
            upStiffPlateLengthEdit.Enabled = enable;
            upStiffPlateThickLabel.Enabled = enable;
            tpuIndexLabel.Enabled = enable;
            upStiffPlateThickEdit.Enabled = enable;
            upStiffPlateMaterialLabel.Enabled = enable;
        }

        /// <summary>
        /// Each time the panel becomes visible, the material combos' enabled state is refreshed
        /// from current data.
        /// </summary>
        private void BracketsControl_VisibleChanged(object sender, System.EventArgs e)
        {
            if (Visible)
            {
                UpdateMessages();
            }
        }

        /// <summary>
        /// Reads the upper length when focus leaves its edit. It resets the upper plate length cap
        /// to Abst_Btm_2, recomputes and shows the angle, and refreshes the plates preview.
        /// </summary>
        private void UpperBracketLengthLeave(object sender, System.EventArgs e)
        {
            ThisData.BracketUpper.length = DFM.GetDataBase(this.upLengthEdit);
            // The cap is switched on here whatever the bracket type is.
            DFM.SetBaseMaxValue(this.upStiffPlateLengthEdit, true, Abst_Btm_2());
            ComputeBracketAngle(ref ThisData.BracketUpper, ThisData.Beam.angle, true);
            DFM.SetDataBase(this.upAngleEdit, ThisData.BracketUpper.angle);
            UpdateBoltsPanel();
        }

        /// <summary>
        /// Lower twin of UpperBracketLengthLeave, using Abst_Btm for the lower plate cap.
        /// </summary>
        private void DownBracketLengthLeave(object sender, System.EventArgs e)
        {
            ThisData.BracketLower.length = DFM.GetDataBase(this.downLengthEdit);
            DFM.SetBaseMaxValue(this.downStiffPlateLengthEdit, true, Abst_Btm());
            ComputeBracketAngle(ref ThisData.BracketLower, ThisData.Beam.angle, false);
            DFM.SetDataBase(this.downAngleEdit, ThisData.BracketLower.angle);
            UpdateBoltsPanel();
        }

        /// <summary>
        /// Reads the lower height, recomputes and shows the lower angle, and refreshes the plates
        /// preview and the bolt layout.
        /// </summary>
        private void DownBracketHeightLeave(object sender, System.EventArgs e)
        {
            ThisData.BracketLower.height = DFM.GetDataBase(this.downHeightEdit);
            ComputeBracketAngle(ref ThisData.BracketLower, ThisData.Beam.angle, false);
            DFM.SetDataBase(this.downAngleEdit, ThisData.BracketLower.angle);
            UpdateBoltsPanel();
            UpdateDetailsPanel();
        }

        /// <summary>
        /// Upper twin of DownBracketHeightLeave. The length cap is not reset here, although
        /// Abst_Btm_2 also depends on the height.
        /// </summary>
        private void UpperBracketHeightLeave(object sender, System.EventArgs e)
        {
            ThisData.BracketUpper.height = DFM.GetDataBase(this.upHeightEdit);
            ComputeBracketAngle(ref ThisData.BracketUpper, ThisData.Beam.angle, true);
            DFM.SetDataBase(this.upAngleEdit, ThisData.BracketUpper.angle);
            UpdateBoltsPanel();
            UpdateDetailsPanel();
        }

        /// <summary>
        /// Stores the lower plate thickness when focus leaves its edit and refreshes the plates
        /// preview.
        /// </summary>
        private void DownBracketStifPlateThickLeave(object sender, System.EventArgs e)
        {
            ThisData.TensionPlateLower.thick = DFM.GetDataBase(this.downStiffPlateThickEdit);
            UpdateBoltsPanel();
        }

        private void UpperBracketStifPlateThickLeave(object sender, System.EventArgs e)
        {
            ThisData.TensionPlateUpper.thick = DFM.GetDataBase(this.upStiffPlateThickEdit);
            UpdateBoltsPanel();
        }
        #endregion

        /// <summary>
        /// Registers the unit handling and lower limits for every numeric edit, so DFM can convert
        /// between displayed and stored values.
        /// </summary>
        protected override void InitializeControl_Common()
        {
            REXUnits.EnumUnits Length = REXUnits.EnumUnits.LengthMill;

            // The length edits use the millimetre length unit.
            this.DFM.AddUnitObject(this.upHeightEdit, Length, 1);
            this.DFM.AddUnitObject(this.upLengthEdit, Length, 1);
            // The angle edits use the Default unit and, unlike the other edits, get no lower limit
            // below.
            this.DFM.AddUnitObject(this.upAngleEdit, REXUnits.EnumUnits.Default, 1);
            this.DFM.AddUnitObject(this.upWebEdit, Length, 1);
            this.DFM.AddUnitObject(this.upFlangeEdit, Length, 1);
            this.DFM.AddUnitObject(this.upWidthEdit, Length, 1);
            this.DFM.AddUnitObject(this.upStiffPlateWidthEdit, Length, 1);
            this.DFM.AddUnitObject(this.upStiffPlateLengthEdit, Length, 1);
            this.DFM.AddUnitObject(this.upStiffPlateThickEdit, Length, 1);
            this.DFM.AddUnitObject(this.downHeightEdit, Length, 1);
            this.DFM.AddUnitObject(this.downLengthEdit, Length, 1);
            this.DFM.AddUnitObject(this.downAngleEdit, REXUnits.EnumUnits.Default, 1);
            this.DFM.AddUnitObject(this.downWebEdit, Length, 1);
            this.DFM.AddUnitObject(this.downFlangeEdit, Length, 1);
            this.DFM.AddUnitObject(this.downWidthEdit, Length, 1);
            this.DFM.AddUnitObject(this.downStiffPlateWidthEdit, Length, 1);
            this.DFM.AddUnitObject(this.downStiffPlateLengthEdit, Length, 1);
            this.DFM.AddUnitObject(this.downStiffPlateThickEdit, Length, 1);

            // Every length must be at least 1e-12. A typed zero is therefore rejected, and the
            // zero tests in the Default methods see zero only for values never entered.
            this.DFM.SetBaseMinValue(this.upHeightEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.upLengthEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.upWebEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.upFlangeEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.upWidthEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.upStiffPlateWidthEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.upStiffPlateLengthEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.upStiffPlateThickEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.downHeightEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.downLengthEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.downWebEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.downFlangeEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.downWidthEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.downStiffPlateWidthEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.downStiffPlateLengthEdit, true, 1.0E-12);
            this.DFM.SetBaseMinValue(this.downStiffPlateThickEdit, true, 1.0E-12);

            FBatch = false;
        }
        /// <summary>
        /// This panel answers no queries; every request returns null.
        /// </summary>
        protected override object Query_Common(string q, params object[] p)
        {
            return null;
        }

        /// <summary>
        /// Copies the controls back into ThisData. Sizes are copied only for brackets whose type is
        /// not none and for plates that exist. Absent parts keep their old values, which the
        /// Default methods later keep because they are non-zero.
        /// </summary>
        protected override void SetData_Common()
        {
            if (ThisData.BracketUpper.type != BracketParams.Type.none)
            {
                ThisData.BracketUpper.height = DFM.GetDataBase(this.upHeightEdit);
                ThisData.BracketUpper.length = DFM.GetDataBase(this.upLengthEdit);
                ThisData.BracketUpper.angle = DFM.GetDataBase(this.upAngleEdit);
                ThisData.BracketUpper.web = DFM.GetDataBase(this.upWebEdit);
                ThisData.BracketUpper.flange = DFM.GetDataBase(this.upFlangeEdit);
                ThisData.BracketUpper.width = DFM.GetDataBase(this.upWidthEdit);
                // The material comes from the combo's text, so an empty selection stores whatever
                // text the combo shows.
                ThisData.BracketUpper.materialName = upBracketMaterial.Text;
            }
            if (ThisData.TensionPlateUpper.exist)
            {
                ThisData.TensionPlateUpper.dimX = DFM.GetDataBase(this.upStiffPlateWidthEdit);
                ThisData.TensionPlateUpper.dimY = DFM.GetDataBase(this.upStiffPlateLengthEdit);
                ThisData.TensionPlateUpper.thick = DFM.GetDataBase(this.upStiffPlateThickEdit);
                ThisData.TensionPlateUpper.materialName = upStiffPlateMaterial.Text;
            }
            if (ThisData.BracketLower.type != BracketParams.Type.none)
            {
                ThisData.BracketLower.height = DFM.GetDataBase(this.downHeightEdit);
                ThisData.BracketLower.length = DFM.GetDataBase(this.downLengthEdit);
                ThisData.BracketLower.angle = DFM.GetDataBase(this.downAngleEdit);
                ThisData.BracketLower.web = DFM.GetDataBase(this.downWebEdit);
                ThisData.BracketLower.flange = DFM.GetDataBase(this.downFlangeEdit);
                ThisData.BracketLower.width = DFM.GetDataBase(this.downWidthEdit);
                ThisData.BracketLower.materialName = downBracketMaterial.Text;
            }
            if (ThisData.TensionPlateLower.exist)
            {
                ThisData.TensionPlateLower.dimX = DFM.GetDataBase(this.downStiffPlateWidthEdit);
                ThisData.TensionPlateLower.dimY = DFM.GetDataBase(this.downStiffPlateLengthEdit);
                ThisData.TensionPlateLower.thick = DFM.GetDataBase(this.downStiffPlateThickEdit);
                ThisData.TensionPlateLower.materialName = downStiffPlateMaterial.Text;
            }

            // The type is taken from the combo index. Any index other than 1 or 2, including -1
            // for no selection, stores none.
            switch (downTypeCombo.SelectedIndex)
            {
                case 1:
                    ThisData.BracketLower.type = BracketParams.Type.bracket;
                    break;
                case 2:
                    ThisData.BracketLower.type = BracketParams.Type.vstiff;
                    break;
                default:
                    ThisData.BracketLower.type = BracketParams.Type.none;
                    break;
            }
            switch (upTypeCombo.SelectedIndex)
            {
                case 1:
                    ThisData.BracketUpper.type = BracketParams.Type.bracket;
                    break;
                case 2:
                    ThisData.BracketUpper.type = BracketParams.Type.vstiff;
                    break;
                default:
                    ThisData.BracketUpper.type = BracketParams.Type.none;
                    break;
            }

            // The exist flags are written last, after the plate sizes were copied using the
            // earlier flags.
            ThisData.TensionPlateLower.exist = downStiffPlateCheckBox.Checked;
            ThisData.TensionPlateUpper.exist = upStiffPlateCheckBox.Checked;
        }
        /// <summary>
        /// Loads ThisData into the controls. FBatch is raised so the handlers fired along the way
        /// skip the cross-panel refreshes. The combos are rebuilt first, then the edit values, then
        /// the material lists, then the checkboxes and type selections, and finally the plate field
        /// states are enforced directly.
        /// </summary>
        protected override void SetDialog_Common()
        {
            FBatch = true;

            // UpdateDialog's combo selections already run the type handlers, which may default
            // zero sizes in ThisData before the values below are written to the edits.
            UpdateDialog();
            UpdateBracketImage();
            UpdateEnable();
            UpdateVisible();

            //上部ブラケット
            DFM.SetDataBase(this.upHeightEdit, ThisData.BracketUpper.height);
            // Every edit is written, including those for absent parts, so switching a type on
            // later shows the last stored values.
            DFM.SetDataBase(this.upLengthEdit, ThisData.BracketUpper.length);
            DFM.SetDataBase(this.upAngleEdit, ThisData.BracketUpper.angle);
            DFM.SetDataBase(this.upWebEdit, ThisData.BracketUpper.web);
            DFM.SetDataBase(this.upFlangeEdit, ThisData.BracketUpper.flange);
            DFM.SetDataBase(this.upWidthEdit, ThisData.BracketUpper.width);
            DFM.SetDataBase(this.upStiffPlateWidthEdit, ThisData.TensionPlateUpper.dimX);
            DFM.SetDataBase(this.upStiffPlateLengthEdit, ThisData.TensionPlateUpper.dimY);
            DFM.SetDataBase(this.upStiffPlateThickEdit, ThisData.TensionPlateUpper.thick);
            //下部ブラケット
            DFM.SetDataBase(this.downHeightEdit, ThisData.BracketLower.height);
            DFM.SetDataBase(this.downLengthEdit, ThisData.BracketLower.length);
            DFM.SetDataBase(this.downAngleEdit, ThisData.BracketLower.angle);
            DFM.SetDataBase(this.downWebEdit, ThisData.BracketLower.web);
            DFM.SetDataBase(this.downFlangeEdit, ThisData.BracketLower.flange);
            DFM.SetDataBase(this.downWidthEdit, ThisData.BracketLower.width);
            DFM.SetDataBase(this.downStiffPlateWidthEdit, ThisData.TensionPlateLower.dimX);
            DFM.SetDataBase(this.downStiffPlateLengthEdit, ThisData.TensionPlateLower.dimY);
            DFM.SetDataBase(this.downStiffPlateThickEdit, ThisData.TensionPlateLower.thick);

            // The material lists are rebuilt from availableMaterials for every load, replacing any
            // earlier items.
            this.upStiffPlateMaterial.Items.Clear();
            this.downStiffPlateMaterial.Items.Clear();
            this.upBracketMaterial.Items.Clear();
            this.downBracketMaterial.Items.Clear();
            this.upStiffPlateMaterial.Items.AddRange(ThisData.Global.availableMaterials);
            this.downStiffPlateMaterial.Items.AddRange(ThisData.Global.availableMaterials);
            this.upBracketMaterial.Items.AddRange(ThisData.Global.availableMaterials);
            this.downBracketMaterial.Items.AddRange(ThisData.Global.availableMaterials);
            // Index 0 gives each combo an initial selection before the stored or default material
            // name is tried.
            this.upStiffPlateMaterial.SelectedIndex = 0;
            this.downStiffPlateMaterial.SelectedIndex = 0;
            this.upBracketMaterial.SelectedIndex = 0;
            this.downBracketMaterial.SelectedIndex = 0;
            // When a default component material is set, it overrides the names stored for each
            // part.
            if (ThisData.Global.isDefComponentMaterialSet)
            {
                this.upStiffPlateMaterial.SelectedItem = ThisData.Global.defComponentMaterialName;
                this.downStiffPlateMaterial.SelectedItem = ThisData.Global.defComponentMaterialName;
                this.upBracketMaterial.SelectedItem = ThisData.Global.defComponentMaterialName;
                this.downBracketMaterial.SelectedItem = ThisData.Global.defComponentMaterialName;
            }
            else
            {
                this.upStiffPlateMaterial.SelectedItem = ThisData.TensionPlateUpper.materialName;
                this.downStiffPlateMaterial.SelectedItem = ThisData.TensionPlateLower.materialName;
                this.upBracketMaterial.SelectedItem = ThisData.BracketUpper.materialName;
                this.downBracketMaterial.SelectedItem = ThisData.BracketLower.materialName;
            }
            // Changing a checkbox here fires its CheckedChanged handler with real EventArgs, which
            // also redraws the image.
            this.downStiffPlateCheckBox.Checked = ThisData.TensionPlateLower.exist;
            this.upStiffPlateCheckBox.Checked = ThisData.TensionPlateUpper.exist;
            // Selecting again only fires the type handlers if the index differs from the one
            // UpdateDialog set.
            switch (ThisData.BracketLower.type)
            {
                case BracketParams.Type.none:
                    this.downTypeCombo.SelectedIndex = 0;
                    break;
                case BracketParams.Type.vstiff:
                    this.downTypeCombo.SelectedIndex = 2;
                    break;
                // Any type other than none or vstiff is shown as a bracket.
                default:
                    this.downTypeCombo.SelectedIndex = 1;
                    break;
            }

            switch (ThisData.BracketUpper.type)
            {
                case BracketParams.Type.none:
                    this.upTypeCombo.SelectedIndex = 0;
                    break;
                case BracketParams.Type.vstiff:
                    this.upTypeCombo.SelectedIndex = 2;
                    break;
                default:
                    this.upTypeCombo.SelectedIndex = 1;
                    break;
            }

            // Called directly with null EventArgs so the exist flags, field states and plate
            // defaults are applied even when the checkboxes did not change, without redrawing the
            // image.
            this.UpStiffExistChanged(this.upStiffPlateCheckBox, null);
            this.DownStiffExistChanged(this.downStiffPlateCheckBox, null);
            // Applied again after the handler calls so the final enabled state matches the exist
            // flags. This undoes any disabling done earlier in the load by the type handlers.
            this.EnableDownerPlateParams(ThisData.TensionPlateLower.exist);
            this.EnableUpperPlateParams(ThisData.TensionPlateUpper.exist);

            // Last step before lowering FBatch: the material combos follow the final types and
            // exist flags.
            UpdateMessages();

            // Lowered only at the end, so every handler fired during the load skipped the
            // cross-panel refreshes.
            FBatch = false;
        }
        /// <summary>
        /// Fills the panel's control texts through the shared helper, using the extension.
        /// </summary>
        protected override void SetLayout_Common()
        {
            ControlStateUpdater.SetUserControlTexts((SteelConnectionExtension)ThisExtension, this);
        }
    }
}
