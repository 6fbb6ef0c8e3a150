/*
 * Builds and drives a WinForms panel for editing one diagonal bar of a connection: its section
 * dimensions, the angle and ec values, and an image combo that picks the bar's placement. The
 * caller constructs it, then calls SetProperties, then SetLayout, then SetDialog. SetLayout hands
 * the embedded profile control a callback to the SetDialog overload so it can refresh this panel.
 * SetDialog copies values from the shared DiagParams object into the boxes and makes its stored
 * position fit the section shape before refilling the combo. SetData and the combo handler write
 * back into that same object in place.
 */
using System;
using System.ComponentModel;
using System.Resources;
using System.Windows.Forms;
using System.Xml.Serialization;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Common;
using ImageComboControls;
using REX.Common.Engine.Controls;
using REX.Common.Robot.Components;
using REX.Common.Robot.Tools;
using static REX.Common.REXUnits;
using REX.DSteelConnGuss;
using System.Drawing;
using RobotOM;

namespace REX.DSteelConnGussComponents
{
    public class UsrCtrlBarNew : REXExtensionControl
    {
        /// <summary>
        /// Shared extension data; its globalParams.isFromStructure flag disables the angle box and
        /// the profile's section button and material combo.
        /// </summary>
        private Data m_ThisExtensionData;

        private REXDFM m_DFM;

        /// <summary>
        /// The bar edited in place: SetDialog and AdjustDiagPosition read it, while SetData and the
        /// combo handler write alfa, ec and diagPosition back into it.
        /// </summary>
        private Data.DiagParams thisBar;

        /// <summary>
        /// Resource names for the position images. FillPositionCombo reads indices 0–3 for the arm
        /// family, 4–5 for the isosceles family and 6–8 for the channel family, so it needs at
        /// least nine entries.
        /// </summary>
        private string[] m_bitmaps;

        private REXInterfaceType m_IntType;

        public REXEditBox r1EditBox;

        public REXEditBox tw1EditBox;

        public REXEditBox tf1EditBox;

        public REXEditBox bf1EditBox;

        public REXEditBox h1EditBox;

        public REXEditBox alfa1EditBox;

        public REXEditBox ec1EditBox;

        /// <summary>
        /// Set only by the SetDialog overload that takes a joint and a profile, and passed on to
        /// LoadProfile.
        /// </summary>
        private RJointConnectionInfo m_RRigidDiaphCompProfile;

        private RJointProfile m_RProfile;

        /// <summary>
        /// Called with the picture box and false after the combo is refilled and after each user
        /// change of position.
        /// </summary>
        private ManageBitmapsDelegate m_ManageBitmapsDelegate;

        private PictureBox m_PictureBox;

        private ResourceManager m_ResourceManager;

        /// <summary>
        /// Used only to build the label texts in SetLayout; for example, index 2 gives "h{2} =".
        /// </summary>
        private int m_IndexNumber;

        /// <summary>
        /// True while SetDialog runs, so selection changes made by FillPositionCombo do not reach
        /// the handler's write-back.
        /// </summary>
        private bool m_inSetDialog;

        private IContainer components;

        private ImageComboBox positionComboBox;

        public REXIndexLabel ecIndexLabel;

        public REXIndexLabel alphaIndexLabel;

        public REXIndexLabel rIndexLabel;

        public REXIndexLabel twIndexLabel;

        public REXIndexLabel tfIndexLabel;

        public REXIndexLabel bfIndexLabel;

        public REXIndexLabel hIndexLabel;

        public Panel panel;

        public UserControlRobotElem m_ControlRobotProfile;

        public UsrCtrlBarNew()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Only stores references and adds the profile control; SetLayout and SetDialog depend on
        /// m_DFM and m_ControlRobotProfile being set here first.
        /// </summary>
        public void SetProperties(REXExtension Ext, Data.DiagParams bar, Data data, string[] combos, ManageBitmapsDelegate manageBitmaps, PictureBox pictureBox, ResourceManager ResourceManager, int indexNumber)
        {
            ThisExtension = Ext;
            m_DFM = Ext.DFM;
            m_ThisExtensionData = data;
            thisBar = bar;
            m_bitmaps = combos;
            m_ManageBitmapsDelegate = manageBitmaps;
            m_PictureBox = pictureBox;
            m_ResourceManager = ResourceManager;
            m_IndexNumber = indexNumber;
            m_IntType = REXInterfaceType.idMSC;
            // With m_IntType set to idMSC just above, this check does not return, so the profile
            // control is created and added to the panel.
            if (REXInterfaceType.idDOTNET == m_IntType)
            {
                return;
            }
            m_ControlRobotProfile = new UserControlRobotElem(ThisExtension, IRJointComponentType.RJT_LONG_CHANNEL);
            panel.Controls.Add(m_ControlRobotProfile);
        }

        /// <summary>
        /// Must follow SetProperties. It registers each edit box with the data-format manager under
        /// a unit type: the angle box uses the angle unit and the others use connection dimensions.
        /// </summary>
        public void SetLayout()
        {
            ControlLayoutHelper.ApplyLayout(ThisExtension, this);
            m_DFM.AddUnitObject(h1EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
            m_DFM.AddUnitObject(bf1EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
            m_DFM.AddUnitObject(tf1EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
            m_DFM.AddUnitObject(tw1EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
            m_DFM.AddUnitObject(r1EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
            m_DFM.AddUnitObject(alfa1EditBox, EnumUnits.Dimensions_Angle, 1);
            m_DFM.AddUnitObject(ec1EditBox, EnumUnits.Dimensions_ConnectionDim, 1);
            ControlLayoutHelper.ApplyLayout(ThisExtension, this);
            if (REXInterfaceType.idDOTNET != m_IntType)
            {
                // Passes the section together with a delegate to the SetDialog overload, so the
                // profile control can push a joint and profile back and trigger a refresh.
                m_ControlRobotProfile.SetSection(thisBar.section, new SetDialogDelegate(SetDialog));
            }
            // Builds each label from a symbol and the bar index; with index 1 this reads "t{f1} ="
            // for the flange thickness.
            hIndexLabel.Text = "h{" + m_IndexNumber + "} =";
            tfIndexLabel.Text = "t{f" + m_IndexNumber + "} =";
            bfIndexLabel.Text = "b{f" + m_IndexNumber + "} =";
            twIndexLabel.Text = "t{w" + m_IndexNumber + "} =";
            rIndexLabel.Text = "r{" + m_IndexNumber + "} =";
            ecIndexLabel.Text = "e{c" + m_IndexNumber + "} =";
            alphaIndexLabel.Text = "@a{" + m_IndexNumber + "} =";
        }

        /// <summary>
        /// Stores the joint and profile that the parameterless SetDialog then hands to LoadProfile.
        /// </summary>
        public void SetDialog(RJointConnectionInfo JointInfo, RJointProfile profile)
        {
            m_RProfile = profile;
            m_RRigidDiaphCompProfile = JointInfo;
            SetDialog();
        }

        /// <summary>
        /// Turns on range checking for the angle box, limiting it to 0 through 90.
        /// </summary>
        public void SetAlphaLimit0_90()
        {
            alfa1EditBox.RangeMin = 0.0;
            alfa1EditBox.RangeMinCheck = true;
            alfa1EditBox.RangeMax = 90.0;
            alfa1EditBox.RangeMaxCheck = true;
        }

        /// <summary>
        /// Turns range checking off again; the zero bounds are then not enforced.
        /// </summary>
        public void ClearAlphaLimit()
        {
            alfa1EditBox.RangeMin = 0.0;
            alfa1EditBox.RangeMinCheck = false;
            alfa1EditBox.RangeMax = 0.0;
            alfa1EditBox.RangeMaxCheck = false;
        }

        /// <summary>
        /// Loads the boxes from the bar. The dimension boxes come from the section, but SetData
        /// reads back only alfa and ec.
        /// </summary>
        public void SetDialog()
        {
            m_inSetDialog = true;
            positionComboBox.Tag = null;
            m_DFM.SetDataBase(h1EditBox, thisBar.section.Dimens.h);
            m_DFM.SetDataBase(bf1EditBox, thisBar.section.Dimens.bf);
            m_DFM.SetDataBase(tf1EditBox, thisBar.section.Dimens.tf);
            m_DFM.SetDataBase(tw1EditBox, thisBar.section.Dimens.tw);
            m_DFM.SetDataBase(r1EditBox, thisBar.section.Dimens.r);
            m_DFM.SetDataBase(alfa1EditBox, thisBar.alfa);
            m_DFM.SetDataBase(ec1EditBox, thisBar.ec);
            alfa1EditBox.Enabled = !m_ThisExtensionData.globalParams.isFromStructure;
            if (REXInterfaceType.idDOTNET != m_IntType)
            {
                m_ControlRobotProfile.LoadProfile(m_RProfile, m_RRigidDiaphCompProfile);
                m_ControlRobotProfile.usrCtrlProfile.sectionButton.Enabled = !m_ThisExtensionData.globalParams.isFromStructure;
                m_ControlRobotProfile.usrCtrlProfile.materialCombo.Enabled = !m_ThisExtensionData.globalParams.isFromStructure;
            }
            // Must run before FillPositionCombo, because the image set and the selected index both
            // depend on the corrected diagPosition.
            AdjustDiagPosition();
            FillPositionCombo();
            m_inSetDialog = false;
        }

        /// <summary>
        /// The profile control stores its own data first; only the angle and ec are then taken from
        /// the boxes.
        /// </summary>
        public void SetData()
        {
            if (REXInterfaceType.idDOTNET != m_IntType)
            {
                m_ControlRobotProfile.SetData();
            }
            thisBar.alfa = m_DFM.GetDataBase(alfa1EditBox);
            thisBar.ec = m_DFM.GetDataBase(ec1EditBox);
        }

        /// <summary>
        /// Counts section shape codes 37–40, 97, 1102 and 1202 as channels. Only the combo handler
        /// uses this check; AdjustDiagPosition uses the RobotDataManagers checks.
        /// </summary>
        private bool IsChannelShape()
        {
            switch (thisBar.section.shapeType)
            {
            case 37:
                return true;
            case 38:
                return true;
            case 39:
                return true;
            case 40:
                return true;
            default:
                switch (thisBar.section.shapeType)
                {
                case 97:
                case 1102:
                case 1202:
                    return true;
                default:
                    return false;
                }
            }
        }

        /// <summary>
        /// True when h equals b within 1E-12; for example, h = b = 0.1 gives true and h = 0.1, b =
        /// 0.08 gives false.
        /// </summary>
        private bool IsIsoscelesShape()
        {
            return Math.Abs(thisBar.section.Dimens.h - thisBar.section.Dimens.b) < 1E-12;
        }

        /// <summary>
        /// Moves diagPosition into the family that matches the shape: web or flange for a channel,
        /// isosceles for an equal-leg section, and the arm positions otherwise. For example,
        /// long_arm_rot on a channel becomes web, and flange_rot on an unequal section becomes
        /// long_arm_rot. A value already in the right family is left as is.
        /// </summary>
        private void AdjustDiagPosition()
        {
            bool isChannel = RobotDataManagers.IsChannelProfile(thisBar.section);
            // A section that is a channel is never also treated as isosceles, so at most one of
            // the two branches below changes the value.
            bool isIsosceles = RobotDataManagers.IsIsoscelesProfile(thisBar.section) && !isChannel;
            switch (thisBar.diagPosition)
            {
            case Data.DiagPosition.web:
            case Data.DiagPosition.flange:
                if (!isChannel && isIsosceles)
                {
                    thisBar.diagPosition = Data.DiagPosition.isosceles;
                }
                if (!isChannel && !isIsosceles)
                {
                    thisBar.diagPosition = Data.DiagPosition.long_arm;
                }
                break;
            case Data.DiagPosition.flange_rot:
                if (!isChannel && isIsosceles)
                {
                    thisBar.diagPosition = Data.DiagPosition.isosceles;
                }
                if (!isChannel && !isIsosceles)
                {
                    thisBar.diagPosition = Data.DiagPosition.long_arm_rot;
                }
                break;
            case Data.DiagPosition.long_arm:
            case Data.DiagPosition.long_arm_rot:
            case Data.DiagPosition.short_arm:
            case Data.DiagPosition.short_arm_rot:
                if (isChannel)
                {
                    thisBar.diagPosition = Data.DiagPosition.web;
                }
                if (isIsosceles)
                {
                    thisBar.diagPosition = Data.DiagPosition.isosceles;
                }
                break;
            case Data.DiagPosition.isosceles:
            case Data.DiagPosition.isosceles_rot:
                if (isChannel)
                {
                    thisBar.diagPosition = Data.DiagPosition.web;
                }
                if (!isChannel && !isIsosceles)
                {
                    thisBar.diagPosition = Data.DiagPosition.long_arm;
                }
                break;
            }
        }

        /// <summary>
        /// Rebuilds the image list and items for the family of the current diagPosition. Each
        /// ImageComboItem number is an index into the image list just filled, giving three items
        /// for channel, four for arm and two for isosceles positions.
        /// </summary>
        private void FillPositionCombo()
        {
            positionComboBox.Items.Clear();
            positionComboBox.GetImageList().Images.Clear();
            // Set after clearing, so every image added below is shown at 55 by 55 pixels.
            positionComboBox.GetImageList().ImageSize = new Size(55, 55);
            Data.DiagPosition diagPosition = thisBar.diagPosition;
            switch (diagPosition)
            {
            case Data.DiagPosition.web:
            case Data.DiagPosition.flange:
            case Data.DiagPosition.flange_rot:
                positionComboBox.GetImageList().Images.Add((Bitmap)m_ResourceManager.GetObject(m_bitmaps[6]));
                positionComboBox.GetImageList().Images.Add((Bitmap)m_ResourceManager.GetObject(m_bitmaps[7]));
                positionComboBox.GetImageList().Images.Add((Bitmap)m_ResourceManager.GetObject(m_bitmaps[8]));
                positionComboBox.Items.Add(new ImageComboItem(0));
                positionComboBox.Items.Add(new ImageComboItem(1));
                positionComboBox.Items.Add(new ImageComboItem(2));
                break;
            case Data.DiagPosition.long_arm:
            case Data.DiagPosition.long_arm_rot:
            case Data.DiagPosition.short_arm:
            case Data.DiagPosition.short_arm_rot:
                positionComboBox.GetImageList().Images.Add((Bitmap)m_ResourceManager.GetObject(m_bitmaps[0]));
                positionComboBox.GetImageList().Images.Add((Bitmap)m_ResourceManager.GetObject(m_bitmaps[1]));
                positionComboBox.GetImageList().Images.Add((Bitmap)m_ResourceManager.GetObject(m_bitmaps[2]));
                positionComboBox.GetImageList().Images.Add((Bitmap)m_ResourceManager.GetObject(m_bitmaps[3]));
                positionComboBox.Items.Add(new ImageComboItem(0));
                positionComboBox.Items.Add(new ImageComboItem(1));
                positionComboBox.Items.Add(new ImageComboItem(2));
                positionComboBox.Items.Add(new ImageComboItem(3));
                break;
            case Data.DiagPosition.isosceles:
            case Data.DiagPosition.isosceles_rot:
                positionComboBox.GetImageList().Images.Add((Bitmap)m_ResourceManager.GetObject(m_bitmaps[4]));
                positionComboBox.GetImageList().Images.Add((Bitmap)m_ResourceManager.GetObject(m_bitmaps[5]));
                positionComboBox.Items.Add(new ImageComboItem(0));
                positionComboBox.Items.Add(new ImageComboItem(1));
                break;
            }
            // Uses the same index order as the combo handler. For example, flange_rot selects
            // index 1, which the handler maps back to flange_rot for a channel. Arm positions map
            // to 0, 1, 2 and 3.
            switch (thisBar.diagPosition)
            {
            case Data.DiagPosition.long_arm:
            case Data.DiagPosition.isosceles:
            case Data.DiagPosition.web:
                positionComboBox.SelectedIndex = 0;
                break;
            case Data.DiagPosition.long_arm_rot:
            case Data.DiagPosition.isosceles_rot:
            case Data.DiagPosition.flange_rot:
                positionComboBox.SelectedIndex = 1;
                break;
            case Data.DiagPosition.short_arm:
            case Data.DiagPosition.flange:
                positionComboBox.SelectedIndex = 2;
                break;
            case Data.DiagPosition.short_arm_rot:
                positionComboBox.SelectedIndex = 3;
                break;
            }
            m_ManageBitmapsDelegate(m_PictureBox, false);
        }

        /// <summary>
        /// When visible is false, each direct child edit box is set to disable instead of grey out;
        /// Enabled itself changes only for the angle and ec boxes. For example, visible true with
        /// continuous false leaves ec disabled with the Disable action, while the other boxes keep
        /// GreyOut.
        /// </summary>
        public void HideControls(bool visible, bool continuous)
        {
            alfa1EditBox.Enabled = !m_ThisExtensionData.globalParams.isFromStructure && visible;
            // Iterates only direct children, so boxes inside the profile control in the panel are
            // not touched.
            foreach (Control control in Controls)
            {
                if (control is REXEditBox)
                {
                    (control as REXEditBox).OnDisableAction = ((!visible) ? EOnDisable.Disable : EOnDisable.GreyOut);
                }
            }
            UiControlHelpers.ControlEnabler.SetComboBoxState(positionComboBox, visible, false);
            ec1EditBox.Enabled = visible && continuous;
            ec1EditBox.OnDisableAction = ((continuous && visible) ? EOnDisable.GreyOut : EOnDisable.Disable);
        }

        /// <summary>
        /// Maps the chosen index back to a position for the shape. For example, index 2 on an
        /// unequal section gives short_arm, and on a channel gives flange. An index that has no
        /// case for that shape leaves diagPosition unchanged.
        /// </summary>
        private void positionComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (m_inSetDialog)
            {
                return;
            }
            bool isChannel = IsChannelShape();
            bool isIsosceles = IsIsoscelesShape() && !isChannel;
            if (!isIsosceles && !isChannel)
            {
                switch (positionComboBox.SelectedIndex)
                {
                case 0:
                    thisBar.diagPosition = Data.DiagPosition.long_arm;
                    break;
                case 1:
                    thisBar.diagPosition = Data.DiagPosition.long_arm_rot;
                    break;
                case 2:
                    thisBar.diagPosition = Data.DiagPosition.short_arm;
                    break;
                case 3:
                    thisBar.diagPosition = Data.DiagPosition.short_arm_rot;
                    break;
                }
            }
            if (isIsosceles)
            {
                switch (positionComboBox.SelectedIndex)
                {
                case 0:
                    thisBar.diagPosition = Data.DiagPosition.isosceles;
                    break;
                case 1:
                    thisBar.diagPosition = Data.DiagPosition.isosceles_rot;
                    break;
                }
            }
            if (isChannel)
            {
                switch (positionComboBox.SelectedIndex)
                {
                case 0:
                    thisBar.diagPosition = Data.DiagPosition.web;
                    break;
                case 1:
                    thisBar.diagPosition = Data.DiagPosition.flange_rot;
                    break;
                case 2:
                    thisBar.diagPosition = Data.DiagPosition.flange;
                    break;
                }
            }
            // Lets the owner redraw its picture after the position changes.
            m_ManageBitmapsDelegate(m_PictureBox, false);
        }

        /// <summary>
        /// Disposes the designer container when disposing is true, then runs the base cleanup.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates and configures the child controls from resources. All edit boxes start with zero
        /// range bounds and range checks unset until SetAlphaLimit0_90 changes the angle box. The
        /// combo is owner-drawn as a drop-down list, and its SelectedIndexChanged event is wired to
        /// the position handler.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlBarNew));
            r1EditBox = new REXEditBox();
            tw1EditBox = new REXEditBox();
            tf1EditBox = new REXEditBox();
            bf1EditBox = new REXEditBox();
            h1EditBox = new REXEditBox();
            alfa1EditBox = new REXEditBox();
            ec1EditBox = new REXEditBox();
            ecIndexLabel = new REXIndexLabel();
            alphaIndexLabel = new REXIndexLabel();
            rIndexLabel = new REXIndexLabel();
            twIndexLabel = new REXIndexLabel();
            tfIndexLabel = new REXIndexLabel();
            bfIndexLabel = new REXIndexLabel();
            hIndexLabel = new REXIndexLabel();
            positionComboBox = new ImageComboBox();
            panel = new System.Windows.Forms.Panel();
            SuspendLayout();
            ((System.Windows.Forms.Control)r1EditBox).BackColor = System.Drawing.SystemColors.Window;
            r1EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            r1EditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            r1EditBox.Complex = false;
            r1EditBox.ComplexSpaceSeparator = false;
            r1EditBox.ComplexUnitOnEnd = false;
            r1EditBox.CorrectValue = "";
            r1EditBox.DataType = EControlType.CTFloat;
            resources.ApplyResources(r1EditBox, "r1EditBox");
            r1EditBox.Epsilon = 0.0;
            r1EditBox.InvalidCharacters = "";
            r1EditBox.MaxTokens = 0;
            r1EditBox.MinTokens = 0;
            ((System.Windows.Forms.Control)r1EditBox).Name = "r1EditBox";
            r1EditBox.OnDisableAction = EOnDisable.GreyOut;
            r1EditBox.OriginalTextOnEnter = true;
            r1EditBox.RangeMax = 0.0;
            r1EditBox.RangeMin = 0.0;
            r1EditBox.RememberCorrect = true;
            r1EditBox.RoundingFractional = EFractialRound.FR_64;
            r1EditBox.RoundingIncrement = 1E-08;
            r1EditBox.Separator = ".";
            ((System.Windows.Forms.Control)tw1EditBox).BackColor = System.Drawing.SystemColors.Window;
            tw1EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            tw1EditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            tw1EditBox.Complex = false;
            tw1EditBox.ComplexSpaceSeparator = false;
            tw1EditBox.ComplexUnitOnEnd = false;
            tw1EditBox.CorrectValue = "";
            tw1EditBox.DataType = EControlType.CTFloat;
            resources.ApplyResources(tw1EditBox, "tw1EditBox");
            tw1EditBox.Epsilon = 0.0;
            tw1EditBox.InvalidCharacters = "";
            tw1EditBox.MaxTokens = 0;
            tw1EditBox.MinTokens = 0;
            ((System.Windows.Forms.Control)tw1EditBox).Name = "tw1EditBox";
            tw1EditBox.OnDisableAction = EOnDisable.GreyOut;
            tw1EditBox.OriginalTextOnEnter = true;
            tw1EditBox.RangeMax = 0.0;
            tw1EditBox.RangeMin = 0.0;
            tw1EditBox.RememberCorrect = true;
            tw1EditBox.RoundingFractional = EFractialRound.FR_64;
            tw1EditBox.RoundingIncrement = 1E-08;
            tw1EditBox.Separator = ".";
            ((System.Windows.Forms.Control)tf1EditBox).BackColor = System.Drawing.SystemColors.Window;
            tf1EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            tf1EditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            tf1EditBox.Complex = false;
            tf1EditBox.ComplexSpaceSeparator = false;
            tf1EditBox.ComplexUnitOnEnd = false;
            tf1EditBox.CorrectValue = "";
            tf1EditBox.DataType = EControlType.CTFloat;
            resources.ApplyResources(tf1EditBox, "tf1EditBox");
            tf1EditBox.Epsilon = 0.0;
            tf1EditBox.InvalidCharacters = "";
            tf1EditBox.MaxTokens = 0;
            tf1EditBox.MinTokens = 0;
            ((System.Windows.Forms.Control)tf1EditBox).Name = "tf1EditBox";
            tf1EditBox.OnDisableAction = EOnDisable.GreyOut;
            tf1EditBox.OriginalTextOnEnter = true;
            tf1EditBox.RangeMax = 0.0;
            tf1EditBox.RangeMin = 0.0;
            tf1EditBox.RememberCorrect = true;
            tf1EditBox.RoundingFractional = EFractialRound.FR_64;
            tf1EditBox.RoundingIncrement = 1E-08;
            tf1EditBox.Separator = ".";
            ((System.Windows.Forms.Control)bf1EditBox).BackColor = System.Drawing.SystemColors.Window;
            bf1EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            bf1EditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            bf1EditBox.Complex = false;
            bf1EditBox.ComplexSpaceSeparator = false;
            bf1EditBox.ComplexUnitOnEnd = false;
            bf1EditBox.CorrectValue = "";
            bf1EditBox.DataType = EControlType.CTFloat;
            resources.ApplyResources(bf1EditBox, "bf1EditBox");
            bf1EditBox.Epsilon = 0.0;
            bf1EditBox.InvalidCharacters = "";
            bf1EditBox.MaxTokens = 0;
            bf1EditBox.MinTokens = 0;
            ((System.Windows.Forms.Control)bf1EditBox).Name = "bf1EditBox";
            bf1EditBox.OnDisableAction = EOnDisable.GreyOut;
            bf1EditBox.OriginalTextOnEnter = true;
            bf1EditBox.RangeMax = 0.0;
            bf1EditBox.RangeMin = 0.0;
            bf1EditBox.RememberCorrect = true;
            bf1EditBox.RoundingFractional = EFractialRound.FR_64;
            bf1EditBox.RoundingIncrement = 1E-08;
            bf1EditBox.Separator = ".";
            ((System.Windows.Forms.Control)h1EditBox).BackColor = System.Drawing.SystemColors.Window;
            h1EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            h1EditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            h1EditBox.Complex = false;
            h1EditBox.ComplexSpaceSeparator = false;
            h1EditBox.ComplexUnitOnEnd = false;
            h1EditBox.CorrectValue = "";
            h1EditBox.DataType = EControlType.CTFloat;
            resources.ApplyResources(h1EditBox, "h1EditBox");
            h1EditBox.Epsilon = 0.0;
            h1EditBox.InvalidCharacters = "";
            h1EditBox.MaxTokens = 0;
            h1EditBox.MinTokens = 0;
            ((System.Windows.Forms.Control)h1EditBox).Name = "h1EditBox";
            h1EditBox.OnDisableAction = EOnDisable.GreyOut;
            h1EditBox.OriginalTextOnEnter = true;
            h1EditBox.RangeMax = 0.0;
            h1EditBox.RangeMin = 0.0;
            h1EditBox.RememberCorrect = true;
            h1EditBox.RoundingFractional = EFractialRound.FR_64;
            h1EditBox.RoundingIncrement = 1E-08;
            h1EditBox.Separator = ".";
            ((System.Windows.Forms.Control)alfa1EditBox).BackColor = System.Drawing.SystemColors.Window;
            alfa1EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            alfa1EditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            alfa1EditBox.Complex = false;
            alfa1EditBox.ComplexSpaceSeparator = false;
            alfa1EditBox.ComplexUnitOnEnd = false;
            alfa1EditBox.CorrectValue = "";
            alfa1EditBox.DataType = EControlType.CTFloat;
            alfa1EditBox.Epsilon = 0.0;
            alfa1EditBox.InvalidCharacters = "";
            resources.ApplyResources(alfa1EditBox, "alfa1EditBox");
            alfa1EditBox.MaxTokens = 0;
            alfa1EditBox.MinTokens = 0;
            ((System.Windows.Forms.Control)alfa1EditBox).Name = "alfa1EditBox";
            alfa1EditBox.OnDisableAction = EOnDisable.GreyOut;
            alfa1EditBox.OriginalTextOnEnter = true;
            alfa1EditBox.RangeMax = 0.0;
            alfa1EditBox.RangeMin = 0.0;
            alfa1EditBox.RememberCorrect = true;
            alfa1EditBox.RoundingFractional = EFractialRound.FR_64;
            alfa1EditBox.RoundingIncrement = 1E-08;
            alfa1EditBox.Separator = ".";
            ((System.Windows.Forms.Control)ec1EditBox).BackColor = System.Drawing.SystemColors.Window;
            ec1EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            ec1EditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            ec1EditBox.Complex = false;
            ec1EditBox.ComplexSpaceSeparator = false;
            ec1EditBox.ComplexUnitOnEnd = false;
            ec1EditBox.CorrectValue = "";
            ec1EditBox.DataType = EControlType.CTFloat;
            ec1EditBox.Epsilon = 0.0;
            ec1EditBox.InvalidCharacters = "";
            resources.ApplyResources(ec1EditBox, "ec1EditBox");
            ec1EditBox.MaxTokens = 0;
            ec1EditBox.MinTokens = 0;
            ((System.Windows.Forms.Control)ec1EditBox).Name = "ec1EditBox";
            ec1EditBox.OnDisableAction = EOnDisable.GreyOut;
            ec1EditBox.OriginalTextOnEnter = true;
            ec1EditBox.RangeMax = 0.0;
            ec1EditBox.RangeMin = 0.0;
            ec1EditBox.RememberCorrect = true;
            ec1EditBox.RoundingFractional = EFractialRound.FR_64;
            ec1EditBox.RoundingIncrement = 1E-08;
            ec1EditBox.Separator = ".";
            ecIndexLabel.IndexCoeff = 0.9;
            ecIndexLabel.LeftAlign = false;
            resources.ApplyResources(ecIndexLabel, "ecIndexLabel");
            ecIndexLabel.Name = "ecIndexLabel";
            alphaIndexLabel.IndexCoeff = 0.9;
            alphaIndexLabel.LeftAlign = false;
            resources.ApplyResources(alphaIndexLabel, "alphaIndexLabel");
            alphaIndexLabel.Name = "alphaIndexLabel";
            rIndexLabel.IndexCoeff = 0.9;
            rIndexLabel.LeftAlign = false;
            resources.ApplyResources(rIndexLabel, "rIndexLabel");
            rIndexLabel.Name = "rIndexLabel";
            twIndexLabel.IndexCoeff = 0.9;
            twIndexLabel.LeftAlign = false;
            resources.ApplyResources(twIndexLabel, "twIndexLabel");
            twIndexLabel.Name = "twIndexLabel";
            tfIndexLabel.IndexCoeff = 0.9;
            tfIndexLabel.LeftAlign = false;
            resources.ApplyResources(tfIndexLabel, "tfIndexLabel");
            tfIndexLabel.Name = "tfIndexLabel";
            bfIndexLabel.IndexCoeff = 0.9;
            bfIndexLabel.LeftAlign = false;
            resources.ApplyResources(bfIndexLabel, "bfIndexLabel");
            bfIndexLabel.Name = "bfIndexLabel";
            hIndexLabel.IndexCoeff = 0.9;
            hIndexLabel.LeftAlign = false;
            resources.ApplyResources(hIndexLabel, "hIndexLabel");
            hIndexLabel.Name = "hIndexLabel";
            positionComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            positionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            positionComboBox.FormattingEnabled = true;
            resources.ApplyResources(positionComboBox, "positionComboBox");
            positionComboBox.Name = "positionComboBox";
            positionComboBox.SelectedIndexChanged += new System.EventHandler(positionComboBox_SelectedIndexChanged);
            resources.ApplyResources(panel, "panel");
            panel.Name = "panel";
            resources.ApplyResources(this, "$this");
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            BackColor = System.Drawing.SystemColors.Control;
            Controls.Add(panel);
            Controls.Add(ecIndexLabel);
            Controls.Add(alphaIndexLabel);
            Controls.Add(rIndexLabel);
            Controls.Add(twIndexLabel);
            Controls.Add(tfIndexLabel);
            Controls.Add(bfIndexLabel);
            Controls.Add(hIndexLabel);
            Controls.Add(r1EditBox);
            Controls.Add(tw1EditBox);
            Controls.Add(tf1EditBox);
            Controls.Add(bf1EditBox);
            Controls.Add(h1EditBox);
            Controls.Add(alfa1EditBox);
            Controls.Add(ec1EditBox);
            Controls.Add(positionComboBox);
            Name = "UsrCtrlBarNew";
            ResumeLayout(false);
            PerformLayout();
        }
    }
}
