/*
 * Edits four diagonal bars of a gusset bracing connection in a WinForms user control: whether each
 * bar exists, whether it is welded or bolted, and which profile cut mode the gusset uses.
 * SetDialog copies the connection data into the controls. The event handlers write each user
 * change straight back into that data and then refresh the controls and the preview. SetData
 * copies the controls back into the data. SetProperFields rebuilds the checkboxes and radio
 * buttons from the data while the onSetProperControls flag keeps the handlers from reacting, and
 * DrawCutPanel layers bar bitmaps over a plate background.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;

using REX.Common;
using REX.Common.Robot;
using REX.Common.Robot.Components;

using REX.DSteelConnGuss;
using SteelConnBracing;

using GussCrossProfCutParams = REX.DSteelConnGuss.Data.GussCrossProfCutParams;
using FixTypeParams = REX.DSteelConnGuss.Data.FixTypeParams;


namespace REX.DSteelConnGussBracing.Resources.Dialogs
{
    /// <summary>
    /// Bar 1 maps to the upper left diagonal, bar 2 to upper right, bar 3 to lower right and bar 4
    /// to lower left, in every handler and in SetData.
    /// </summary>
    public class UsrCtrlGeom : REXExtensionControl
    {
        #region Private Variables

        /// <summary>
        /// Connection data that every handler reads and writes; it is null when the control is
        /// built with the parameterless constructor.
        /// </summary>
        Data m_data;
        REXDFM m_dfm;
        Bitmap diagUpLeftWelded;
        Bitmap diagUpRightWelded;
        Bitmap diagLowLeftWelded;
        Bitmap diagLowRightWelded;
        #endregion
        #region Public Variables

        /// <summary>
        /// Created only outside the VBA interface type, so it stays null there; every method that
        /// uses it checks the same product type first.
        /// </summary>
        public UserControlJointNoName m_UsrCtrlRobotJointNoName;
        /// <summary>
        /// Reentrancy guard: SetProperFields sets it while it assigns Checked and Enabled, so the
        /// CheckedChanged handlers return at once instead of writing back into m_data and redrawing
        /// again.
        /// </summary>
        public bool onSetProperControls = false;

        #endregion

        public UsrCtrlGeom(REXExtension Ext)
            : base(Ext)
        {
            InitializeComponent();

            ThisExtension = Ext;
            // The data must be fetched before any handler can fire, since each handler
            // dereferences m_data.
            m_data = ((BracingExtension)Ext).GetConnectionData();

            // Under VBA the joint panel is never created, which is why SetLayout, SetDialog and
            // SetData repeat this test.
            if (REXInterfaceType.REXInterfaceTypeVBA == ThisExtension.ThisApplication.Context2.Product.Type)
                return;

            m_UsrCtrlRobotJointNoName = new UserControlJointNoName(ThisExtension);
            jointNoNamePanel.Controls.Add(m_UsrCtrlRobotJointNoName);
        }

        /// <summary>
        /// Leaves the extension and m_data unset; only SetProperPicture guards against a null
        /// m_data, so the other methods need the extension constructor.
        /// </summary>
        public UsrCtrlGeom()
        {
            InitializeComponent();
        }

        public void SetLayout()
        {
            if (REXInterfaceType.REXInterfaceTypeVBA == ThisExtension.ThisApplication.Context2.Product.Type)
                return;

            m_UsrCtrlRobotJointNoName.SetLayout();
        }
        /// <summary>
        /// Pushes the data into the controls and must run before the user edits, because the
        /// handlers assume the controls already match m_data.
        /// </summary>
        public void SetDialog()
        {
            if (REXInterfaceType.REXInterfaceTypeVBA != ThisExtension.ThisApplication.Context2.Product.Type)
                m_UsrCtrlRobotJointNoName.SetDialog();

            // These assignments are not guarded by onSetProperControls, so if a radio button was
            // not already checked its handler runs too, setting the same cut mode and copying the
            // paired fix type before the refresh below.
            switch (m_data.gussetCross.profileCut)
            {
                case GussCrossProfCutParams.UperLeft_LowerRight:
                    UL_LR_RadioButton.Checked = true; break;
                case GussCrossProfCutParams.LowerLeft_UperRight:
                    LL_UR_RadioButton.Checked = true; break;
                case GussCrossProfCutParams.allCutted:
                    AllCuttedRadioButton.Checked = true; break;
            }
            // Layout first, then the picture, then SetProperFields, which may force bar checkboxes
            // on for the chosen cut mode.
            SetProperLayout();
            SetProperPicture();
            SetProperFields();
        }
        /// <summary>
        /// Reads the controls back into m_data; because SetProperFields can force checkboxes on
        /// without updating the data, this is what turns those forced bars into existing bars.
        /// </summary>
        public void SetData()
        {
            if (REXInterfaceType.REXInterfaceTypeVBA != ThisExtension.ThisApplication.Context2.Product.Type)   
                m_UsrCtrlRobotJointNoName.SetData();

            m_data.diagonalUpperLeft.exist = Bar1CheckBox.Checked;
            m_data.diagonalUpperRight.exist = Bar2CheckBox.Checked;
            m_data.diagonalLowerRight.exist = Bar3CheckBox.Checked;
            m_data.diagonalLowerLeft.exist = Bar4CheckBox.Checked;

            //welded
            m_data.diagonalUpperLeft.fixType = Bar1RadioButton1.Checked ? FixTypeParams.welded : FixTypeParams.bolted;
            m_data.diagonalUpperRight.fixType = Bar2RadioButton1.Checked ? FixTypeParams.welded : FixTypeParams.bolted;
            m_data.diagonalLowerRight.fixType = Bar3RadioButton1.Checked ? FixTypeParams.welded : FixTypeParams.bolted;
            m_data.diagonalLowerLeft.fixType = Bar4RadioButton1.Checked ? FixTypeParams.welded : FixTypeParams.bolted;

            //gusset
            if (UL_LR_RadioButton.Checked)
            {
                m_data.gussetCross.profileCut = GussCrossProfCutParams.UperLeft_LowerRight;
            }
            if (LL_UR_RadioButton.Checked)
            {
                m_data.gussetCross.profileCut = GussCrossProfCutParams.LowerLeft_UperRight;
            }
            if (AllCuttedRadioButton.Checked)
            {
                m_data.gussetCross.profileCut = GussCrossProfCutParams.allCutted;
            }
        }

        #region Event handlers

        /// <summary>
        /// Wired only to UL_LR_RadioButton. Choosing this mode ties bar 3 to bar 1, so bar 1's fix
        /// type is copied to bar 3 before the refresh.
        /// </summary>
        private void CutRadioButtonCheckChanged(object sender, EventArgs e)
        {
            if (onSetProperControls == true)
                return;

            RadioButton currentRB = (RadioButton)sender;
            // The handler also fires for the button being unchecked when another mode is chosen;
            // then only the refresh below runs.
            if (currentRB.Checked)
            {
                m_data.gussetCross.profileCut = GussCrossProfCutParams.UperLeft_LowerRight;
                m_data.diagonalLowerRight.fixType = m_data.diagonalUpperLeft.fixType;
            }

            SetProperFields();
            SetProperPicture();
        }

        /// <summary>
        /// Same as the UL_LR handler for the other diagonal pair: bar 4 takes bar 2's fix type.
        /// </summary>
        private void CutRadioButtonCheckChanged2(object sender, EventArgs e)
        {
            if (onSetProperControls == true)
                return;

            RadioButton currentRB = (RadioButton)sender;
            if (currentRB.Checked)
            {
                m_data.gussetCross.profileCut = GussCrossProfCutParams.LowerLeft_UperRight;
                m_data.diagonalLowerLeft.fixType = m_data.diagonalUpperRight.fixType;
            }

            SetProperFields();
            SetProperPicture();
        }

        /// <summary>
        /// Cutting all bars couples no pair, so no fix type is copied.
        /// </summary>
        private void AllCuttedRadioButtonCheckChanged(object sender, EventArgs e)
        {
            if (onSetProperControls == true)
                return;

            RadioButton currentRB = (RadioButton)sender;
            if (currentRB.Checked)
            {
                m_data.gussetCross.profileCut = GussCrossProfCutParams.allCutted;
            }

            SetProperFields();
            SetProperPicture();
        }

        /// <summary>
        /// Handles bar 1's checkbox. The three other flags are read from m_data, not from their
        /// checkboxes, to refuse removing the last bar. Example: bars 2, 3 and 4 absent and the
        /// user unchecks bar 1, so the box is set back to checked and exist stays true.
        /// </summary>
        private void barCheckBoxCheckChanged(object sender, EventArgs e)
        {
            if (onSetProperControls == true)
                return;

            CheckBox currentCB = (CheckBox)sender;

            if (!m_data.diagonalUpperRight.exist && !m_data.diagonalLowerRight.exist && !m_data.diagonalLowerLeft.exist && currentCB.Checked == false)
            {
                // Setting Checked here raises CheckedChanged again while the guard is off, so a
                // nested call of this handler runs with the box checked before this one continues.
                currentCB.Checked = true;
            }

            m_data.diagonalUpperLeft.exist = currentCB.Checked;
            SetProperFields();
            SetProperPicture();

            // With bars 1 and 3 both gone the UL_LR mode has no bars to pair, so the layout is
            // recomputed to hide L2 and L4 and the mode is disabled. This runs after
            // SetProperFields and overrides the Enabled value it set.
            if (m_data.diagonalLowerRight.exist == false && currentCB.Checked == false)
            {
                SetProperLayout();
                UL_LR_RadioButton.Enabled = false;
            }
            else
            {
                UL_LR_RadioButton.Enabled = true;
                // When bar 1 or 3 exists again and L2 is still hidden, the layout is recomputed so
                // L2 and L4 come back; otherwise the costly Setup call is skipped.
                if (ThisExtension.Layout.GetItem("L2").Visible == false)
                {
                    SetProperLayout();
                }
            }
        }
        /// <summary>
        /// Mirror of the bar 1 handler for bar 2, whose partner is bar 4; it controls
        /// LL_UR_RadioButton and layout items L3 and L5.
        /// </summary>
        private void barCheckBoxCheckChanged2(object sender, EventArgs e)
        {
            if (onSetProperControls == true)
                return;

            CheckBox currentCB = (CheckBox)sender;

            if (!m_data.diagonalUpperLeft.exist && !m_data.diagonalLowerRight.exist && !m_data.diagonalLowerLeft.exist && currentCB.Checked == false)
            {
                currentCB.Checked = true;
            }

            m_data.diagonalUpperRight.exist = currentCB.Checked;
            SetProperFields();
            SetProperPicture();

            if (m_data.diagonalLowerLeft.exist == false && currentCB.Checked == false)
            {
                SetProperLayout();
                LL_UR_RadioButton.Enabled = false;
            }
            else
            {
                LL_UR_RadioButton.Enabled = true;
                if (ThisExtension.Layout.GetItem("L3").Visible == false)
                {
                    SetProperLayout();
                }
            }
        }
        /// <summary>
        /// Mirror of the bar 1 handler for bar 3, whose partner is bar 1; it shares
        /// UL_LR_RadioButton and the L2 check with it.
        /// </summary>
        private void barCheckBoxCheckChanged3(object sender, EventArgs e)
        {
            if (onSetProperControls == true)
                return;

            CheckBox currentCB = (CheckBox)sender;

            if (!m_data.diagonalUpperLeft.exist && !m_data.diagonalUpperRight.exist && !m_data.diagonalLowerLeft.exist && currentCB.Checked == false)
            {
                currentCB.Checked = true;
            }

            m_data.diagonalLowerRight.exist = currentCB.Checked;
            SetProperFields();
            SetProperPicture();

            if (m_data.diagonalUpperLeft.exist == false && currentCB.Checked == false)
            {
                SetProperLayout();
                UL_LR_RadioButton.Enabled = false;
            }
            else
            {
                UL_LR_RadioButton.Enabled = true;
                if (ThisExtension.Layout.GetItem("L2").Visible == false)
                {
                    SetProperLayout();
                }
            }
        }
        /// <summary>
        /// Mirror of the bar 2 handler for bar 4, whose partner is bar 2; it shares
        /// LL_UR_RadioButton and the L3 check with it.
        /// </summary>
        private void barCheckBoxCheckChanged4(object sender, EventArgs e)
        {
            if (onSetProperControls == true)
                return;

            CheckBox currentCB = (CheckBox)sender;

            if (!m_data.diagonalUpperLeft.exist && !m_data.diagonalUpperRight.exist && !m_data.diagonalLowerRight.exist && currentCB.Checked == false)
            {
                currentCB.Checked = true;
            }

            m_data.diagonalLowerLeft.exist = currentCB.Checked;
            SetProperFields();
            SetProperPicture();

            if (m_data.diagonalUpperRight.exist == false && currentCB.Checked == false)
            {
                SetProperLayout();
                LL_UR_RadioButton.Enabled = false;
            }
            else
            {
                LL_UR_RadioButton.Enabled = true;
                if (ThisExtension.Layout.GetItem("L3").Visible == false)
                {
                    SetProperLayout();
                }
            }
        }

        /// <summary>
        /// Wired only to Bar1RadioButton1. Choosing the second button unchecks the first, which
        /// raises this handler with Checked false, so one handler covers both welded and bolted.
        /// </summary>
        private void fixTypeRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (onSetProperControls == true)
                return;

            RadioButton currentRB = (RadioButton)sender;
            m_data.diagonalUpperLeft.fixType = currentRB.Checked ? FixTypeParams.welded : FixTypeParams.bolted;

            // In UL_LR mode bars 1 and 3 share one fix type, so the change is mirrored to bar 3;
            // the bar 3 handler mirrors back the same way.
            if (m_data.gussetCross.profileCut == GussCrossProfCutParams.UperLeft_LowerRight)             
                m_data.diagonalLowerRight.fixType = currentRB.Checked ? FixTypeParams.welded : FixTypeParams.bolted;

            SetProperFields();
            SetProperPicture();
        }
        /// <summary>
        /// Same as the bar 1 handler for bar 2; in LL_UR mode bar 4 follows bar 2.
        /// </summary>
        private void fixTypeRadioButton_CheckedChanged2(object sender, EventArgs e)
        {
            if (onSetProperControls == true)
                return;

            RadioButton currentRB = (RadioButton)sender;
            m_data.diagonalUpperRight.fixType = currentRB.Checked ? FixTypeParams.welded : FixTypeParams.bolted;

            if (m_data.gussetCross.profileCut == GussCrossProfCutParams.LowerLeft_UperRight)             
                m_data.diagonalLowerLeft.fixType = currentRB.Checked ? FixTypeParams.welded : FixTypeParams.bolted;

            SetProperFields();
            SetProperPicture();
        }
        
        /// <summary>
        /// Same for bar 3; in UL_LR mode bar 1 follows bar 3, keeping the pair equal whichever side
        /// the user edits.
        /// </summary>
        private void fixTypeRadioButton_CheckedChanged3(object sender, EventArgs e)
        {
            if (onSetProperControls == true)
                return;

            RadioButton currentRB = (RadioButton)sender;
            m_data.diagonalLowerRight.fixType = currentRB.Checked ? FixTypeParams.welded : FixTypeParams.bolted;

            if (m_data.gussetCross.profileCut == GussCrossProfCutParams.UperLeft_LowerRight)             
                m_data.diagonalUpperLeft.fixType = currentRB.Checked ? FixTypeParams.welded : FixTypeParams.bolted;

            SetProperFields();
            SetProperPicture();
        }

        /// <summary>
        /// Same for bar 4; in LL_UR mode bar 2 follows bar 4.
        /// </summary>
        private void fixTypeRadioButton_CheckedChanged4(object sender, EventArgs e)
        {
            if (onSetProperControls == true)
                return;

            RadioButton currentRB = (RadioButton)sender;
            m_data.diagonalLowerLeft.fixType = currentRB.Checked ? FixTypeParams.welded : FixTypeParams.bolted;

            if (m_data.gussetCross.profileCut == GussCrossProfCutParams.LowerLeft_UperRight)                
                m_data.diagonalUpperRight.fixType = currentRB.Checked ? FixTypeParams.welded : FixTypeParams.bolted;

            SetProperFields();
            SetProperPicture();
        }
        #endregion
        #region Private Functions
        /// <summary>
        /// Public, so callers outside the handlers can redraw; the null test lets it run on a
        /// control built without data.
        /// </summary>
        public void SetProperPicture()
        {
            if (m_data != null)
            {
                pictureBox.Image = DrawCutPanel();
            }
        }

        /// <summary>
        /// Rebuilds every bar and cut control from m_data. The guard must stay set until the end,
        /// or each assignment would re-enter a handler and write partial state back.
        /// </summary>
        private void SetProperFields()
        {
            onSetProperControls = true;

            Bar1CheckBox.Checked = m_data.diagonalUpperLeft.exist;
            Bar2CheckBox.Checked = m_data.diagonalUpperRight.exist;
            Bar3CheckBox.Checked = m_data.diagonalLowerRight.exist;
            Bar4CheckBox.Checked = m_data.diagonalLowerLeft.exist;

            Bar1RadioButton1.Checked = m_data.diagonalUpperLeft.fixType == FixTypeParams.welded;
            Bar1RadioButton2.Checked = m_data.diagonalUpperLeft.fixType != FixTypeParams.welded;
            Bar2RadioButton1.Checked = m_data.diagonalUpperRight.fixType == FixTypeParams.welded;
            Bar2RadioButton2.Checked = m_data.diagonalUpperRight.fixType != FixTypeParams.welded;
            Bar3RadioButton1.Checked = m_data.diagonalLowerRight.fixType == FixTypeParams.welded;
            Bar3RadioButton2.Checked = m_data.diagonalLowerRight.fixType != FixTypeParams.welded;
            Bar4RadioButton1.Checked = m_data.diagonalLowerLeft.fixType == FixTypeParams.welded;
            Bar4RadioButton2.Checked = m_data.diagonalLowerLeft.fixType != FixTypeParams.welded;


            // Fix type buttons are usable only for a bar that exists.
            Bar1RadioButton1.Enabled = m_data.diagonalUpperLeft.exist;
            Bar1RadioButton2.Enabled = m_data.diagonalUpperLeft.exist;
            Bar2RadioButton1.Enabled = m_data.diagonalUpperRight.exist;
            Bar2RadioButton2.Enabled = m_data.diagonalUpperRight.exist;
            Bar3RadioButton1.Enabled = m_data.diagonalLowerRight.exist;
            Bar3RadioButton2.Enabled = m_data.diagonalLowerRight.exist;
            Bar4RadioButton1.Enabled = m_data.diagonalLowerLeft.exist;
            Bar4RadioButton2.Enabled = m_data.diagonalLowerLeft.exist;

            // When isFromStructure is true no bar checkbox can be toggled; otherwise the cut mode
            // decides which ones can.
            if (m_data.globalParams.isFromStructure == true)
            {
                Bar1CheckBox.Enabled = false;
                Bar2CheckBox.Enabled = false;
                Bar3CheckBox.Enabled = false;
                Bar4CheckBox.Enabled = false;
            }
            else
            {

                switch (m_data.gussetCross.profileCut)
                {
                    // UL_LR needs bars 1 and 3, so they are forced checked and locked while bars 2
                    // and 4 stay free. Only the checkboxes change here; m_data picks this up in
                    // SetData.
                    case GussCrossProfCutParams.UperLeft_LowerRight:
                        Bar1CheckBox.Checked = true;
                        Bar3CheckBox.Checked = true;

                        Bar1CheckBox.Enabled = false;
                        Bar2CheckBox.Enabled = true;
                        Bar3CheckBox.Enabled = false;
                        Bar4CheckBox.Enabled = true;
                        break;
                    case GussCrossProfCutParams.LowerLeft_UperRight:
                        Bar2CheckBox.Checked = true;
                        Bar4CheckBox.Checked = true;

                        Bar1CheckBox.Enabled = true;
                        Bar2CheckBox.Enabled = false;
                        Bar3CheckBox.Enabled = true;
                        Bar4CheckBox.Enabled = false;
                        break;
                    case GussCrossProfCutParams.allCutted:
                        Bar1CheckBox.Enabled = true;
                        Bar2CheckBox.Enabled = true;
                        Bar3CheckBox.Enabled = true;
                        Bar4CheckBox.Enabled = true;
                        break;
                }
            }

            // Not from structure means always enabled. From structure, UL_LR needs both bar 1 and
            // bar 3; for example bar 1 present and bar 3 absent gives false and the option is
            // greyed out.
            UL_LR_RadioButton.Enabled = !m_data.globalParams.isFromStructure || ((m_data.diagonalUpperLeft.exist && m_data.diagonalLowerRight.exist));
            LL_UR_RadioButton.Enabled = !m_data.globalParams.isFromStructure || ((m_data.diagonalLowerLeft.exist && m_data.diagonalUpperRight.exist));
            onSetProperControls = false;
        }

        /// <summary>
        /// L2 and L4 follow bars 1 and 3, L3 and L5 follow bars 2 and 4; a missing item is skipped,
        /// and Setup is called afterwards to apply the new visibility.
        /// </summary>
        private void SetProperLayout()
        {
            if (ThisExtension.Layout.GetItem("L2") != null)
                ThisExtension.Layout.GetItem("L2").Visible = m_data.diagonalUpperLeft.exist || m_data.diagonalLowerRight.exist;
            if (ThisExtension.Layout.GetItem("L4") != null)
                ThisExtension.Layout.GetItem("L4").Visible = m_data.diagonalUpperLeft.exist || m_data.diagonalLowerRight.exist;
            if (ThisExtension.Layout.GetItem("L3") != null)
                ThisExtension.Layout.GetItem("L3").Visible = m_data.diagonalUpperRight.exist || m_data.diagonalLowerLeft.exist;
            if (ThisExtension.Layout.GetItem("L5") != null)
                ThisExtension.Layout.GetItem("L5").Visible = m_data.diagonalUpperRight.exist || m_data.diagonalLowerLeft.exist;

            ThisExtension.Layout.Setup();
        }

        /// <summary>
        /// Builds the preview from the plate background plus one overlay and one number bitmap per
        /// drawn bar, all painted at the origin in the order 1, 2, 3, 4, so later bars cover
        /// earlier ones where they overlap.
        /// </summary>
        Image DrawCutPanel()
        {
            Bitmap d1 = null;
            Bitmap d2 = null;
            Bitmap d3 = null;
            Bitmap d4 = null;

            Bitmap bmp = new Bitmap(pictureBox.Width, pictureBox.Height);


            bmp = Properties.Resources.BmpPlateBackround();
            switch (m_data.gussetCross.profileCut)
            {
                // In UL_LR mode bars 1 and 3 are drawn as one combined image held in d1 without an
                // existence check, d3 stays null, and bars 2 and 4 are added only if they exist;
                // so only the number of bar 1 is painted for the pair.
                case GussCrossProfCutParams.UperLeft_LowerRight:
                    d1 = m_data.diagonalUpperLeft.fixType == FixTypeParams.welded ? Properties.Resources.BmpGeomBar13Bolted() : Properties.Resources.BmpGeomBar13Welded();
                    if (m_data.diagonalUpperRight.exist)
                        d2 = m_data.diagonalUpperRight.fixType == FixTypeParams.welded ? Properties.Resources.BmpGeomBar2Bolted() : Properties.Resources.BmpGeomBar2Welded();
                    if (m_data.diagonalLowerLeft.exist)
                        d4 = m_data.diagonalLowerLeft.fixType == FixTypeParams.welded ? Properties.Resources.BmpGeomBar4Bolted() : Properties.Resources.BmpGeomBar4Welded();
                    break;
                // LL_UR mode is the mirror: one combined image for bars 2 and 4 goes into d4, d2
                // stays null, and bars 1 and 3 are optional.
                case GussCrossProfCutParams.LowerLeft_UperRight:
                    d4 = m_data.diagonalLowerLeft.fixType == FixTypeParams.welded ? Properties.Resources.BmpGeomBar24Bolted() : Properties.Resources.BmpGeomBar24Welded();
                    if (m_data.diagonalUpperLeft.exist)
                        d1 = m_data.diagonalUpperLeft.fixType == FixTypeParams.welded ? Properties.Resources.BmpGeomBar1Bolted() : Properties.Resources.BmpGeomBar1Welded();
                    if (m_data.diagonalLowerRight.exist)
                        d3 = m_data.diagonalLowerRight.fixType == FixTypeParams.welded ? Properties.Resources.BmpGeomBar3Bolted() : Properties.Resources.BmpGeomBar3Welded();
                    break;
                // With all bars cut each existing bar gets its own image, and a missing bar leaves
                // its slot null and is not drawn.
                case GussCrossProfCutParams.allCutted:
                    if (m_data.diagonalUpperLeft.exist)
                        d1 = m_data.diagonalUpperLeft.fixType == FixTypeParams.welded ? Properties.Resources.BmpGeomBar1Bolted() : Properties.Resources.BmpGeomBar1Welded();
                    if (m_data.diagonalUpperRight.exist)
                        d2 = m_data.diagonalUpperRight.fixType == FixTypeParams.welded ? Properties.Resources.BmpGeomBar2Bolted() : Properties.Resources.BmpGeomBar2Welded();
                    if (m_data.diagonalLowerRight.exist)
                        d3 = m_data.diagonalLowerRight.fixType == FixTypeParams.welded ? Properties.Resources.BmpGeomBar3Bolted() : Properties.Resources.BmpGeomBar3Welded();
                    if (m_data.diagonalLowerLeft.exist)
                        d4 = m_data.diagonalLowerLeft.fixType == FixTypeParams.welded ? Properties.Resources.BmpGeomBar4Bolted() : Properties.Resources.BmpGeomBar4Welded();
                    break;

            }
            // A null slot skips both its bar image and its number, so the result is always the
            // background plus zero to four layers.
            Graphics g = Graphics.FromImage(bmp);
            if (d1 != null)
            {
                g.DrawImage(d1, 0, 0);
                g.DrawImage(Properties.Resources.BmpBar1Number(), 0, 0);
            }
            if (d2 != null)
            {
                g.DrawImage(d2, 0, 0);
                g.DrawImage(Properties.Resources.BmpBar2Number(), 0, 0);
            }
            if (d3 != null)
            {
                g.DrawImage(d3, 0, 0);
                g.DrawImage(Properties.Resources.BmpBar3Number(), 0, 0);
            }
            if (d4 != null)
            {
                g.DrawImage(d4, 0, 0);
                g.DrawImage(Properties.Resources.BmpBar4Number(), 0, 0);
            }

            return bmp;
        }

        #endregion

        #region Component Designer generated code

        /// <summary>
        /// Designer container disposed in Dispose below; it may be null when no components need
        /// disposal.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private Autodesk.REX.Controls.REXPictureBox pictureBox;
        private System.Windows.Forms.GroupBox Bar1GroupBox;
        private System.Windows.Forms.RadioButton Bar1RadioButton2;
        private System.Windows.Forms.RadioButton Bar1RadioButton1;
        private System.Windows.Forms.CheckBox Bar1CheckBox;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.CheckBox Bar2CheckBox;
        private System.Windows.Forms.RadioButton Bar2RadioButton2;
        private System.Windows.Forms.RadioButton Bar2RadioButton1;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.CheckBox Bar3CheckBox;
        private System.Windows.Forms.RadioButton Bar3RadioButton2;
        private System.Windows.Forms.RadioButton Bar3RadioButton1;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.CheckBox Bar4CheckBox;
        private System.Windows.Forms.RadioButton Bar4RadioButton2;
        private System.Windows.Forms.RadioButton Bar4RadioButton1;
        private System.Windows.Forms.Panel jointNoNamePanel;
        private System.Windows.Forms.GroupBox BarsCutsGroupBox;
        private System.Windows.Forms.RadioButton AllCuttedRadioButton;
        private System.Windows.Forms.RadioButton LL_UR_RadioButton;
        private System.Windows.Forms.RadioButton UL_LR_RadioButton;

        /// <summary>
        /// Releases the designer components before the base control; the bitmaps made by
        /// DrawCutPanel are not released here.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer setup. Each bar checkbox gets its own handler, only the first radio button of
        /// each bar pair is wired, and each cut mode radio has its own handler.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlGeom));
            this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
            this.Bar1GroupBox = new System.Windows.Forms.GroupBox();
            this.Bar1CheckBox = new System.Windows.Forms.CheckBox();
            this.Bar1RadioButton2 = new System.Windows.Forms.RadioButton();
            this.Bar1RadioButton1 = new System.Windows.Forms.RadioButton();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.Bar2CheckBox = new System.Windows.Forms.CheckBox();
            this.Bar2RadioButton2 = new System.Windows.Forms.RadioButton();
            this.Bar2RadioButton1 = new System.Windows.Forms.RadioButton();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.Bar3CheckBox = new System.Windows.Forms.CheckBox();
            this.Bar3RadioButton2 = new System.Windows.Forms.RadioButton();
            this.Bar3RadioButton1 = new System.Windows.Forms.RadioButton();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.Bar4CheckBox = new System.Windows.Forms.CheckBox();
            this.Bar4RadioButton2 = new System.Windows.Forms.RadioButton();
            this.Bar4RadioButton1 = new System.Windows.Forms.RadioButton();
            this.jointNoNamePanel = new System.Windows.Forms.Panel();
            this.BarsCutsGroupBox = new System.Windows.Forms.GroupBox();
            this.AllCuttedRadioButton = new System.Windows.Forms.RadioButton();
            this.LL_UR_RadioButton = new System.Windows.Forms.RadioButton();
            this.UL_LR_RadioButton = new System.Windows.Forms.RadioButton();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.Bar1GroupBox.SuspendLayout();
            this.groupBox1.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.BarsCutsGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // pictureBox
            // 
            this.pictureBox.BackColor = System.Drawing.Color.White;
            this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBox.InitialImage = Properties.Resources.BmpGeomPlate();
            resources.ApplyResources(this.pictureBox, "pictureBox");
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.TabStop = false;
            // 
            // Bar1GroupBox
            // 
            this.Bar1GroupBox.Controls.Add(this.Bar1CheckBox);
            this.Bar1GroupBox.Controls.Add(this.Bar1RadioButton2);
            this.Bar1GroupBox.Controls.Add(this.Bar1RadioButton1);
            resources.ApplyResources(this.Bar1GroupBox, "Bar1GroupBox");
            this.Bar1GroupBox.Name = "Bar1GroupBox";
            this.Bar1GroupBox.TabStop = false;
            // 
            // Bar1CheckBox
            // 
            resources.ApplyResources(this.Bar1CheckBox, "Bar1CheckBox");
            this.Bar1CheckBox.Name = "Bar1CheckBox";
            this.Bar1CheckBox.UseVisualStyleBackColor = true;
            this.Bar1CheckBox.CheckedChanged += new System.EventHandler(this.barCheckBoxCheckChanged);
            // 
            // Bar1RadioButton2
            // 
            resources.ApplyResources(this.Bar1RadioButton2, "Bar1RadioButton2");
            this.Bar1RadioButton2.Name = "Bar1RadioButton2";
            this.Bar1RadioButton2.TabStop = true;
            this.Bar1RadioButton2.UseVisualStyleBackColor = true;
            // 
            // Bar1RadioButton1
            // 
            resources.ApplyResources(this.Bar1RadioButton1, "Bar1RadioButton1");
            this.Bar1RadioButton1.Name = "Bar1RadioButton1";
            this.Bar1RadioButton1.TabStop = true;
            this.Bar1RadioButton1.UseVisualStyleBackColor = true;
            this.Bar1RadioButton1.CheckedChanged += new System.EventHandler(this.fixTypeRadioButton_CheckedChanged);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.Bar2CheckBox);
            this.groupBox1.Controls.Add(this.Bar2RadioButton2);
            this.groupBox1.Controls.Add(this.Bar2RadioButton1);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // Bar2CheckBox
            // 
            resources.ApplyResources(this.Bar2CheckBox, "Bar2CheckBox");
            this.Bar2CheckBox.Name = "Bar2CheckBox";
            this.Bar2CheckBox.UseVisualStyleBackColor = true;
            this.Bar2CheckBox.CheckedChanged += new System.EventHandler(this.barCheckBoxCheckChanged2);
            // 
            // Bar2RadioButton2
            // 
            resources.ApplyResources(this.Bar2RadioButton2, "Bar2RadioButton2");
            this.Bar2RadioButton2.Name = "Bar2RadioButton2";
            this.Bar2RadioButton2.TabStop = true;
            this.Bar2RadioButton2.UseVisualStyleBackColor = true;
            // 
            // Bar2RadioButton1
            // 
            resources.ApplyResources(this.Bar2RadioButton1, "Bar2RadioButton1");
            this.Bar2RadioButton1.Name = "Bar2RadioButton1";
            this.Bar2RadioButton1.TabStop = true;
            this.Bar2RadioButton1.UseVisualStyleBackColor = true;
            this.Bar2RadioButton1.CheckedChanged += new System.EventHandler(this.fixTypeRadioButton_CheckedChanged2);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.Bar3CheckBox);
            this.groupBox2.Controls.Add(this.Bar3RadioButton2);
            this.groupBox2.Controls.Add(this.Bar3RadioButton1);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // Bar3CheckBox
            // 
            resources.ApplyResources(this.Bar3CheckBox, "Bar3CheckBox");
            this.Bar3CheckBox.Name = "Bar3CheckBox";
            this.Bar3CheckBox.UseVisualStyleBackColor = true;
            this.Bar3CheckBox.CheckedChanged += new System.EventHandler(this.barCheckBoxCheckChanged3);
            // 
            // Bar3RadioButton2
            // 
            resources.ApplyResources(this.Bar3RadioButton2, "Bar3RadioButton2");
            this.Bar3RadioButton2.Name = "Bar3RadioButton2";
            this.Bar3RadioButton2.TabStop = true;
            this.Bar3RadioButton2.UseVisualStyleBackColor = true;
            // 
            // Bar3RadioButton1
            // 
            resources.ApplyResources(this.Bar3RadioButton1, "Bar3RadioButton1");
            this.Bar3RadioButton1.Name = "Bar3RadioButton1";
            this.Bar3RadioButton1.TabStop = true;
            this.Bar3RadioButton1.UseVisualStyleBackColor = true;
            this.Bar3RadioButton1.CheckedChanged += new System.EventHandler(this.fixTypeRadioButton_CheckedChanged3);
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.Bar4CheckBox);
            this.groupBox3.Controls.Add(this.Bar4RadioButton2);
            this.groupBox3.Controls.Add(this.Bar4RadioButton1);
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            // 
            // Bar4CheckBox
            // 
            resources.ApplyResources(this.Bar4CheckBox, "Bar4CheckBox");
            this.Bar4CheckBox.Name = "Bar4CheckBox";
            this.Bar4CheckBox.UseVisualStyleBackColor = true;
            this.Bar4CheckBox.CheckedChanged += new System.EventHandler(this.barCheckBoxCheckChanged4);
            // 
            // Bar4RadioButton2
            // 
            resources.ApplyResources(this.Bar4RadioButton2, "Bar4RadioButton2");
            this.Bar4RadioButton2.Name = "Bar4RadioButton2";
            this.Bar4RadioButton2.TabStop = true;
            this.Bar4RadioButton2.UseVisualStyleBackColor = true;
            // 
            // Bar4RadioButton1
            // 
            resources.ApplyResources(this.Bar4RadioButton1, "Bar4RadioButton1");
            this.Bar4RadioButton1.Name = "Bar4RadioButton1";
            this.Bar4RadioButton1.TabStop = true;
            this.Bar4RadioButton1.UseVisualStyleBackColor = true;
            this.Bar4RadioButton1.CheckedChanged += new System.EventHandler(this.fixTypeRadioButton_CheckedChanged4);
            // 
            // jointNoNamePanel
            // 
            resources.ApplyResources(this.jointNoNamePanel, "jointNoNamePanel");
            this.jointNoNamePanel.Name = "jointNoNamePanel";
            // 
            // BarsCutsGroupBox
            // 
            this.BarsCutsGroupBox.Controls.Add(this.AllCuttedRadioButton);
            this.BarsCutsGroupBox.Controls.Add(this.LL_UR_RadioButton);
            this.BarsCutsGroupBox.Controls.Add(this.UL_LR_RadioButton);
            resources.ApplyResources(this.BarsCutsGroupBox, "BarsCutsGroupBox");
            this.BarsCutsGroupBox.Name = "BarsCutsGroupBox";
            this.BarsCutsGroupBox.TabStop = false;
            // 
            // AllCuttedRadioButton
            // 
            resources.ApplyResources(this.AllCuttedRadioButton, "AllCuttedRadioButton");
            this.AllCuttedRadioButton.Name = "AllCuttedRadioButton";
            this.AllCuttedRadioButton.TabStop = true;
            this.AllCuttedRadioButton.UseVisualStyleBackColor = true;
            this.AllCuttedRadioButton.CheckedChanged += new System.EventHandler(this.AllCuttedRadioButtonCheckChanged);
            // 
            // LL_UR_RadioButton
            // 
            resources.ApplyResources(this.LL_UR_RadioButton, "LL_UR_RadioButton");
            this.LL_UR_RadioButton.Name = "LL_UR_RadioButton";
            this.LL_UR_RadioButton.TabStop = true;
            this.LL_UR_RadioButton.UseVisualStyleBackColor = true;
            this.LL_UR_RadioButton.CheckedChanged += new System.EventHandler(this.CutRadioButtonCheckChanged2);
            // 
            // UL_LR_RadioButton
            // 
            resources.ApplyResources(this.UL_LR_RadioButton, "UL_LR_RadioButton");
            this.UL_LR_RadioButton.Name = "UL_LR_RadioButton";
            this.UL_LR_RadioButton.TabStop = true;
            this.UL_LR_RadioButton.UseVisualStyleBackColor = true;
            this.UL_LR_RadioButton.CheckedChanged += new System.EventHandler(this.CutRadioButtonCheckChanged);
            // 
            // UsrCtrlGeom
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.BarsCutsGroupBox);
            this.Controls.Add(this.jointNoNamePanel);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.Bar1GroupBox);
            this.Controls.Add(this.pictureBox);
            this.Name = "UsrCtrlGeom";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.Bar1GroupBox.ResumeLayout(false);
            this.Bar1GroupBox.PerformLayout();
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            this.BarsCutsGroupBox.ResumeLayout(false);
            this.BarsCutsGroupBox.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion

    }
}
