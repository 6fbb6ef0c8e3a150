/*
 * Hosts a girder view and left and right beam editors for a steel connection, and keeps them in
 * step with a shared Data object. Initialize must run first: it stores the extension, data, image
 * keys and resource manager, initializes both UsrCtrlBeam children, and adds either a 3D element
 * view or a labelled Robot element control to mainPanel, depending on typeOfInterface. SetLayout
 * then passes SetDialog to the children as a callback. SetDialog pushes joint profiles out to the
 * controls, and SetData pulls the edited values back into Data.
 */
using System;
using System.Windows.Forms;
using RobotOM;
using Autodesk.REX.Controls;
using Autodesk.REX.Common;
using REX.Common.Robot.Tools;
using REX.Common;
using REX.DSteelConnBeamData;
using REX.Common.Robot.Components;
using System.Drawing;
using System.Resources;


namespace REX.DSteelConnComponents
{
    public partial class UsrCtrlProfiles : REXExtensionControl
    {
        #region data

        #region object data

        private Data m_Data;
        private RJointProfile m_girder;
        private RJointProfile m_beamLeft;
        private RJointProfile m_beamRight;
        private RJointConnectionInfo m_JointInfo;

        #endregion

        /// <summary>
        /// Image resource keys read by BackgroundPictureSet: indices 0 to 2 are used for codes
        /// other than CM66 and EURO, and 3 to 5 for those two, so it needs three entries or six.
        /// </summary>
        private string[] cfg;
        /// <summary>
        /// Only the control that matches this value is created, so the other of diagPictFor3D and
        /// m_GirderLabels stays null.
        /// </summary>
        private REXInterfaceType typeOfInterface;
        private bool change;
        private ResourceManager rMer;
        private string groupBoxText;

        private UserControlRevitElem diagPictFor3D;
        private REX.Common.Robot.Components.UserControlRobotElemWithLabels m_GirderLabels;
        #endregion  

        public UsrCtrlProfiles()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Reach through public fields of UsrCtrlBeam to each side's section button.
        /// </summary>
        public Button LeftSectionButton { get { return usrCtrlBeamLeft.m_ControlProfile.usrCtrlProfileLabels.sectionButton; } }
        public Button RightSectionButton { get { return usrCtrlBeamRight.m_ControlProfile.usrCtrlProfileLabels.sectionButton; } }

        internal void Initialize(REXExtension ext, Data data, string[] locCfg, ResourceManager rresManager, string groupBoxTextVal)
        {
            ThisExtension = ext;
            m_Data = data;
            cfg = locCfg;
            typeOfInterface = REXInterfaceType.REX_INTERFACE_STRUCTURE;
            rMer = rresManager;
            groupBoxText = groupBoxTextVal;

            usrCtrlBeamLeft.Initialize(ext, m_Data.BeamParamsLeft, m_Data.BeamLeft, m_Data, false);
            usrCtrlBeamRight.Initialize(ext, m_Data.BeamParamsRight, m_Data.BeamRight, m_Data, true);

            // typeOfInterface was just set to the structure value, so this takes the else branch
            // and m_GirderLabels is the control created.
            if (REXInterfaceType.REX_INTERFACE_PRODUCT_DS == typeOfInterface)
            {
                diagPictFor3D = new UserControlRevitElem(ThisExtension);
                mainPanel.Controls.Add(diagPictFor3D);            
            }
            else
            {
                m_GirderLabels = new REX.Common.Robot.Components.UserControlRobotElemWithLabels(ThisExtension, IRJointComponentType.RJointComponentTypeBoltPattern);
                mainPanel.Controls.Add(m_GirderLabels);
            }
        }

        public void SetLayout()
        {
            LayoutHelpers.LayoutHelper.ApplyLayout(ThisExtension, this);

            if (REXInterfaceType.REX_INTERFACE_PRODUCT_DS == typeOfInterface)
            {
                diagPictFor3D.SetLayout(m_Data.Girder);
            }
            else
            {
                m_GirderLabels.BindSection(m_Data.Girder, new SetDialogDelegate(SetDialog));
            }
            
            usrCtrlBeamLeft.SetLayoutConditional(new SetDialogDelegate(SetDialog));
            usrCtrlBeamRight.SetLayout(new SetDialogDelegate(SetDialog));

            GirderGroupBox.Text = groupBoxText;
        }

        /// <summary>
        /// beamRight comes before beamLeft in this parameter list.
        /// </summary>
        public void SetDialog(RJointConnectionInfo JointInfo, RJointProfile girder, RJointProfile beamRight, RJointProfile beamLeft)
        {
            m_JointInfo = JointInfo;
            m_girder = girder;
            m_beamLeft = beamLeft;
            m_beamRight = beamRight;

            SetDialog();
        }

        public void SetDialog()
        {
            // While change is true both event handlers return at once, so control updates made
            // here do not re-enter them. The flag is cleared before the handlers are called.
            change = true;

            if (REXInterfaceType.REX_INTERFACE_PRODUCT_DS == typeOfInterface)
            {
                diagPictFor3D.SetDialog();
            }
            else
            {
                m_GirderLabels.SetJointProfile(m_girder, m_JointInfo);
                // The girder labels are disabled while the data is flagged as coming from the
                // structure.
                m_GirderLabels.Enabled = !m_Data.Global.isFromStructure;
            }
            usrCtrlBeamLeft.SetJointInfo(m_beamLeft, m_JointInfo);
            usrCtrlBeamRight.SetJointInfo(m_beamRight, m_JointInfo);
            BackgroundPictureSet();
            change = false;
            // The handlers are called directly once change is cleared, because the updates above
            // ran while they were suppressed. This reapplies the left-beam layout, then redraws
            // the picture and the symmetric copy.
            SidesTabControl_VisibleChanged(null, null);
            usrCtrlBeam1_SideControlChecked(null, null);
        }

        public void SetData()
        {
            if (REXInterfaceType.REX_INTERFACE_PRODUCT_DS == typeOfInterface)
            {
                diagPictFor3D.SetData();
            }
            else
            {
                m_GirderLabels.SetData();
            }

            usrCtrlBeamLeft.SetData();
            usrCtrlBeamRight.SetData();
        }

        public bool IsVisible()
        {
            return true;
        }

        /// <summary>
        /// Acts only when the selection is symmetrical. The right control first writes its values
        /// into m_Data. In the structure product, the left section is then read from Robot using
        /// the right profile. BeamRight and BeamParamsRight are then copied over their left
        /// counterparts, and the left control is redisplayed with the right profile. It needs
        /// m_JointInfo and m_beamRight, so SetDialog must have run.
        /// </summary>
        public void CopyRightToLeft()
        {
            if (m_Data.Selection.symmetrical)
            {
                usrCtrlBeamRight.SetData();

                if (ThisApplication.Context2.Product.Type == REXInterfaceType.REX_INTERFACE_PRODUCT_DS)
                {
                }
                else if (ThisApplication.Context2.Product.Type == REXInterfaceType.REX_INTERFACE_STRUCTURE)
                {
                    RobotApplication robot = ThisExtension.Robot.RobotApplication as RobotApplication;
                    RobotDataManagers.ReadSectionData(m_JointInfo.Node, m_beamRight, ref m_Data.BeamLeft, robot, ThisExtension.Units, m_JointInfo.DefType);
                }
                m_Data.BeamLeft.Copy(m_Data.BeamRight);
                m_Data.BeamParamsLeft.Copy(m_Data.BeamParamsRight);

                usrCtrlBeamLeft.m_ControlProfile.usrCtrlProfileLabels.Profile = m_beamRight;
                usrCtrlBeamLeft.SetDialog();
            }
        }

        /// <summary>
        /// Wired to this control's VisibleChanged event. With no left beam, the tab strip is hidden
        /// and the right beam control is moved onto the tab control's parent at the right page's
        /// location, so it shows without tabs. Otherwise it is moved back into the right page.
        /// </summary>
        private void SidesTabControl_VisibleChanged(object sender, EventArgs e)
        {
            if (change) return;

            if (!m_Data.Selection.beamExistLeft)
            {
                SidesTabControl.Visible = false;

                usrCtrlBeamRight.Parent = SidesTabControl.Parent;
                usrCtrlBeamRight.Location = RightTabPage.Location;
            }
            else
            {
                SidesTabControl.Visible = true;

                usrCtrlBeamRight.Parent = RightTabPage;
                usrCtrlBeamRight.Location = usrCtrlBeamLeft.Location;
                // If this changes the index, SelectedIndexChanged fires and runs
                // usrCtrlBeam1_SideControlChecked while change is false.
                SidesTabControl.SelectedIndex = 1;
            }
        }

        /// <summary>
        /// Wired to SidesTabControl.SelectedIndexChanged. It redraws the picture for the selected
        /// side and mirrors the right beam to the left when symmetrical.
        /// </summary>
        private void usrCtrlBeam1_SideControlChecked(object sender, EventArgs e)
        {
            if (change) return;

            BackgroundPictureSet();
            CopyRightToLeft();
        }

        /// <summary>
        /// Picks the picture from the beam type, the selected tab and whether a left beam exists.
        /// For example, EURO, welded and the right tab gives cfg[4]; welded with the left tab but
        /// no left beam also gives cfg[4]. Any other beam type leaves the current image unchanged.
        /// </summary>
        private void BackgroundPictureSet()
        {
            if (m_Data.Global.code == Data.JointCodeNumber.CM66 || m_Data.Global.code == Data.JointCodeNumber.EURO)
            {
                if (m_Data.Selection.beamType == Data.SelectionParams.BeamType.welded && SidesTabControl.SelectedIndex == 0 && m_Data.Selection.beamExistLeft)
                {
                    pictureBox.BackgroundImage = (Bitmap)rMer.GetObject(cfg[3]);
                }
                if (m_Data.Selection.beamType == Data.SelectionParams.BeamType.welded)
                {
                    // This test and the left-tab test above cannot both hold, so at most one
                    // welded image is assigned.
                    if (SidesTabControl.SelectedIndex == 1 || !m_Data.Selection.beamExistLeft)
                    {
                        pictureBox.BackgroundImage = (Bitmap)rMer.GetObject(cfg[4]);
                    }
                }
                if (m_Data.Selection.beamType == Data.SelectionParams.BeamType.flange)
                {
                    pictureBox.BackgroundImage = (Bitmap)rMer.GetObject(cfg[5]);
                }
            }
            else
            {
                if (m_Data.Selection.beamType == Data.SelectionParams.BeamType.welded && SidesTabControl.SelectedIndex == 0 && m_Data.Selection.beamExistLeft)
                {
                    pictureBox.BackgroundImage = (Bitmap)rMer.GetObject(cfg[0]);
                }
                if (m_Data.Selection.beamType == Data.SelectionParams.BeamType.welded)
                {
                    if (SidesTabControl.SelectedIndex == 1 || !m_Data.Selection.beamExistLeft)
                    {
                        pictureBox.BackgroundImage = (Bitmap)rMer.GetObject(cfg[1]);
                    }
                }
                if (m_Data.Selection.beamType == Data.SelectionParams.BeamType.flange)
                {
                    pictureBox.BackgroundImage = (Bitmap)rMer.GetObject(cfg[2]);
                }
            }
        }
    }
}
