/*
 * A steel joint member's section and material are edited through three WinForms controls.
 * UserCtrlProfile has a section button and a material combo, UserCtrlProfileWithLabels adds
 * labels, and UserControlRobotElemWithLabels wraps the labelled control with a member-number
 * combo. BindSection hands one SectionParams and a refresh callback down to the inner control.
 * SetJointProfile, and optionally SetSecondProfile, then fill the combos from that SectionParams,
 * and SetData copies the combo and button text back into it. Picking a member swaps the two
 * profiles, rereads both sections from Robot and invokes the callback.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Common;
using REXController = REX.Common.REXController;
using REX.Common.Robot.Tools;
using REX.Common.Robot.Layout;
using RobotOM;


namespace REX.Common.Robot.Components
{
    /// <summary>
    /// Steel Section selection combo box with labels for the profile
    /// </summary>
    public class UserControlRobotElemWithLabels : REXExtensionControl 
    {
        #region member parameters

        /// <summary>
        /// components is never populated here, so the Dispose check on it is a no-op.
        /// </summary>
        private System.ComponentModel.IContainer components; //components container
        public Label memberLabel;
        public UserCtrlProfileWithLabels usrCtrlProfileLabels;
        public ComboBox memberNoComboBox;

        /// <summary>
        /// Its Node is passed to ReadSectionData when the members are swapped, so it must be set
        /// before the member combo is used.
        /// </summary>
        RobotOM.RJointConnectionInfo jointInfo;
        /// <summary>
        /// profile1 is always the member currently shown; onMemberChange swaps data into it rather
        /// than changing which object it refers to.
        /// </summary>
        RobotOM.RJointProfile profile1;
        RobotOM.RJointProfile profile2;
        SectionParams params1;
        SectionParams params2;
        /// <summary>
        /// This decides whether UpdateMemberCombo adds a second entry. It is reset to false by
        /// SetJointProfile.
        /// </summary>
        bool twoElements;
        SetDialogDelegate dialogdelegate;

        /// <summary>
        /// This is true while the combo is filled in code, because setting SelectedIndex raises
        /// SelectedIndexChanged, and onMemberChange would otherwise swap the profiles during setup.
        /// </summary>
        private bool m_fUpdating = false;
        RobotApplication m_RobotApp;
        private REXUnits m_Units;

        #endregion member parameters

        #region construction

        /// <summary>
        /// Constructor: all initializations
        /// </summary>
        public UserControlRobotElemWithLabels(REXExtension Ext, IRJointComponentType type)
            : base(Ext)
        {
            InitializeComponent();
            // This must follow InitializeComponent, which sets the child's ThisExtension to null.
            // SetParameters restores it, and the child's BindSection needs it to reach the Robot
            // application.
            this.usrCtrlProfileLabels.SetParameters(Ext, type);
        }

        public UserControlRobotElemWithLabels()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
                components.Dispose();
            base.Dispose(disposing);
        }

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Designer function: all initializations
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlRobotElemWithLabels));
            this.usrCtrlProfileLabels = new REX.Common.Robot.Components.UserCtrlProfileWithLabels();
            this.memberLabel = new System.Windows.Forms.Label();
            this.memberNoComboBox = new System.Windows.Forms.ComboBox();
            this.SuspendLayout();
            // 
            // usrCtrlProfileLabels
            // 
            resources.ApplyResources(this.usrCtrlProfileLabels, "usrCtrlProfileLabels");
            this.usrCtrlProfileLabels.Name = "usrCtrlProfileLabels";
            this.usrCtrlProfileLabels.ThisExtension = null;
            // 
            // memberLabel
            // 
            resources.ApplyResources(this.memberLabel, "memberLabel");
            this.memberLabel.Name = "memberLabel";
            this.memberLabel.UseWaitCursor = true;
            // 
            // memberNoComboBox
            // 
            this.memberNoComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.memberNoComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.memberNoComboBox, "memberNoComboBox");
            this.memberNoComboBox.Name = "memberNoComboBox";
            this.memberNoComboBox.SelectedIndexChanged += new System.EventHandler(this.onMemberChange);
            // 
            // UserControlRobotElemWithLabels
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.memberNoComboBox);
            this.Controls.Add(this.usrCtrlProfileLabels);
            this.Controls.Add(this.memberLabel);
            this.Name = "UserControlRobotElemWithLabels";
            this.ResumeLayout(false);

        }

        #endregion

        #region methods
        /// <summary>
        /// Set the dialog ( section button + material combo box ) + member selection if there are 2 members
        /// </summary>
        public void SetSecondProfile(SectionParams section, RobotOM.RJointProfile profile, RobotApplication RobotApp, REXUnits units)
        {
            m_fUpdating = true;
            // Call this after SetJointProfile. That method clears twoElements, and
            // UpdateMemberCombo reads profile1.BarNumber.
            twoElements = true;
            profile2 = profile;
            params2 = section;
            // RobotApp and units are stored only for the section rereads in onMemberChange.
            m_RobotApp = RobotApp;
            m_Units = units;
            UpdateMemberCombo();
            m_fUpdating = false;
        }

        internal void BindSection(SectionParams params_, SetDialogDelegate dialogdelegate_)
        {
            DialogLayoutHelper.Instance.InitByExtension(ThisExtension, this);
            // The same SectionParams goes to the inner control, so its SetData writes into
            // params1.
            params1 = params_;
            dialogdelegate = dialogdelegate_;
            usrCtrlProfileLabels.BindSection(params_, dialogdelegate_);
        }
        /// <summary>
        /// Set the dialog for the member houses ( the first profile is displayed)
        /// </summary>
        /// <param name="profile1">the profile of the member </param>
        internal void SetJointProfile(RobotOM.RJointProfile profile1, RobotOM.RJointConnectionInfo JointInfo)
        {
            m_fUpdating = true;
            jointInfo = JointInfo;
            this.profile1 = profile1;
            // Clearing this here drops any second member set earlier, so the combo lists only
            // profile1 until SetSecondProfile is called again.
            this.twoElements = false;

            //User control with profile 
            usrCtrlProfileLabels.SetDialog(this.profile1, jointInfo);
            //If member, displayed if it's not a joint type 3D
            if (jointInfo != null && jointInfo.DefType != IRJointConnectionDefType.I_JCDT_3D)
            {
                // For non-3D joints the member combo is shown and the inner control is disabled,
                // so section and material are only displayed, not edited.
                memberLabel.Show();
                memberNoComboBox.Show();
                this.UpdateMemberCombo();
                usrCtrlProfileLabels.Enabled = false;
            }
            else
            {
                // For 3D joints, or when jointInfo is null, there is no member choice and the
                // section and material stay editable.
                memberLabel.Hide();
                memberNoComboBox.Hide();
                usrCtrlProfileLabels.Enabled = true;

            }
            m_fUpdating = false;
        }

        /// <summary>
        /// Update member ComboBox when we change the profiles
        /// </summary>
        private void UpdateMemberCombo()
        {
            memberNoComboBox.Items.Clear();
            // With bars 12 and 15 the items become "12" then "15", and "12" is selected.
            // SelectedIndex is set before the second item is added, so the first entry is always
            // the one selected.
            memberNoComboBox.Items.Add(profile1.BarNumber.ToString());
            //For profile 1
            memberNoComboBox.SelectedIndex = 0;
            //If there are 2 members
            if (twoElements)
            {
                memberNoComboBox.Items.Add(profile2.BarNumber.ToString());
            }
        }

        public void SetData()
        {
            // This forwards to the inner control, which copies the combo and button text into the
            // bound SectionParams.
            usrCtrlProfileLabels.SetData();
        }


        #endregion

        #region callbacks
        /// <summary>
        /// Picking either entry swaps bar number, material, section and angle between profile1 and
        /// profile2. profile1 always holds the displayed member, and the combo entries are not
        /// rebuilt.
        /// </summary>
        private void onMemberChange(object sender, EventArgs e)
        {
            // Exchenge profiles and sections in case of more than one joints
            if (m_fUpdating)
                return;

            // profile1's values are kept in locals before being overwritten. With bars 12 and 15,
            // profile1 ends as 15 and profile2 as 12.
            double angle = profile1.Angle;
            int barNumber = profile1.BarNumber;
            string material = profile1.Material;
            string section = profile1.Section;

            profile1.BarNumber = profile2.BarNumber;
            profile1.Material = profile2.Material;
            profile1.Section = profile2.Section;
            profile1.Angle = profile2.Angle;

            profile2.BarNumber = barNumber;
            profile2.Material = material;
            profile2.Section = section;
            profile2.Angle = angle;

            // Both sections are reread with the Beam definition type, whatever jointInfo.DefType
            // is. This needs jointInfo and m_RobotApp to be set.
            RobotDataManagers.ReadSectionData(jointInfo.Node, profile1, ref params1, m_RobotApp, m_Units, IRJointConnectionDefType.I_JCDT_Beam);
            RobotDataManagers.ReadSectionData(jointInfo.Node, profile2, ref params2, m_RobotApp, m_Units, IRJointConnectionDefType.I_JCDT_Beam);
            // The owner's callback runs after both params hold the swapped data.
            dialogdelegate();
        }
        #endregion callbacks

    }
    /// <summary>
    /// Control with steel section selection from Robot's catalog
    /// </summary>
    public class UserCtrlProfile : REXExtensionControl
    {
        #region member parameters
        private System.ComponentModel.IContainer components; //components container
        public Button sectionButton;
        public ComboBox materialCombo;

        /// <summary>
        /// SteelConn makes the section button open Robot's profile editor, and LTFrame3D makes the
        /// click do nothing.
        /// </summary>
        public enum ControlMode { SteelConn, LTFrame3D }
        ControlMode m_ctrlMode;
        public SectionParams m_Section;
        RJointProfile m_profile;

        RobotApplication m_RobotApp;
        RJointConnectionInfo m_JointInfo;
        IRJointComponentType m_eJointComponentType;
        SetDialogDelegate dialogDelegate;

        #endregion member parameters

        #region construction
        /// <summary>
        /// Constructor: all initializations
        /// </summary>
        public UserCtrlProfile(ControlMode controlMode_, REXExtension Ext)
            : base(Ext)
        {
            m_ctrlMode = controlMode_;

            if (m_ctrlMode == ControlMode.LTFrame3D)
            {
                // Only LTFrame3D gets its application and an empty section here. SteelConn gets
                // both later from BindSection.
                m_RobotApp = ThisExtension.Robot.RobotApplication as RobotApplication;

                //Default selection
                Section = new SectionParams();
                Section.name = "";
                Section.materialName = "";
            }
            InitializeComponent();
        }

        public UserCtrlProfile()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
                components.Dispose();
            base.Dispose(disposing);
        }

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Designer function: all initializations
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserCtrlProfile));
            this.sectionButton = new System.Windows.Forms.Button();
            this.materialCombo = new System.Windows.Forms.ComboBox();
            this.SuspendLayout();
            // 
            // sectionButton
            // 
            resources.ApplyResources(this.sectionButton, "sectionButton");
            this.sectionButton.Name = "sectionButton";
            this.sectionButton.UseVisualStyleBackColor = true;
            this.sectionButton.Click += new System.EventHandler(this.onSectionButtonClick);
            // 
            // materialCombo
            // 
            this.materialCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.materialCombo.FormattingEnabled = true;
            resources.ApplyResources(this.materialCombo, "materialCombo");
            this.materialCombo.Name = "materialCombo";
            // 
            // UserCtrlProfile
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.materialCombo);
            this.Controls.Add(this.sectionButton);
            this.Name = "UsrCtrlProfile";
            this.ResumeLayout(!true);
        }

        #endregion

        #region access properties
        /// <summary>
        ///  Properties of local data - Section
        /// </summary>
        public SectionParams Section
        {
            get { return m_Section; }
            set { m_Section = value; }
        }

        /// <summary>
        ///  Properties of local data - steel profile type
        /// </summary>
        public RJointProfile Profile
        {
            get { return m_profile; }
            set
            {
                // This copies into the existing m_profile instead of replacing it, so SetDialog
                // must have set m_profile first.
                m_profile.Material = value.Material;
                m_profile.Section = value.Section;
            }
        }

        /// <summary>
        ///  Properties of local data - Joint Type
        /// </summary>
        public IRJointComponentType Type
        {
            get { return m_eJointComponentType; }
            set
            {
                m_eJointComponentType = value;
            }
        }
        #endregion access properties
        #region methods
        public void SetParameters(REXExtension Ext, IRJointComponentType type)
        {
            ThisExtension = Ext;
            // The component type is what EditComponent receives when the section button is
            // clicked.
            m_eJointComponentType = type;
        }

        internal void BindSection(SectionParams section, SetDialogDelegate dialogdelegate_)
        {
            DialogLayoutHelper.Instance.InitByExtension(ThisExtension, this);
            // SetDialog needs this application to load the steel materials, so BindSection must
            // come first.
            m_RobotApp = ThisExtension.Robot.RobotApplication as RobotApplication;
            m_Section = section;
            dialogDelegate = dialogdelegate_;
        }

        /// <summary>
        /// Set the dialog with the section button
        /// </summary>
        public void SetDialog()
        {
        }

        /// <summary>
        /// Set the dialog with the section button + material combo box
        /// </summary>
        /// <param name="profile"> member profile</param>
        /// <param name="JointInfo">joint information</param>
        public void SetDialog(RJointProfile profile, RJointConnectionInfo JointInfo)
        {
            m_profile = profile;
            m_JointInfo = JointInfo;

            //material
            string[] mat_names = new string[1];
            // The one-element array is replaced through ref by the loaded names.
            RobotDataManagers.LoadSteelMaterials(ref mat_names, m_RobotApp);
            materialCombo.Items.Clear();
            materialCombo.Items.AddRange(mat_names);
            int ictsel = 0;
            // m_Section must already be bound, because its name becomes the button text.
            string sect = m_Section.name;
            sectionButton.Text = sect;
            string material = m_Section.materialName;
            ictsel = materialCombo.Items.IndexOf(material);

            // A material missing from Robot's list is appended and selected. With list ["A","B"]
            // and material "C", "C" goes in at index 2 and is selected.
            if (ictsel < 0)
            {
                materialCombo.Items.Add(material);
                materialCombo.SelectedIndex = materialCombo.Items.IndexOf(material);
            }
            else
                materialCombo.SelectedIndex = ictsel;
        }

        public void SetData()
        {
            // This writes back to the bound SectionParams object shared with the outer control.
            m_Section.materialName = materialCombo.Text;
            m_Section.name = sectionButton.Text;
        }
        #endregion

        #region callbacks

        /// <summary>
        /// Call back: on edit profile
        /// Open steel profile catalog (Robot's dialog for editing profile)
        /// </summary>
        private void onSectionButtonClick(object sender, EventArgs e)
        {
            switch (m_ctrlMode)
            {
                case ControlMode.SteelConn:
                    m_profile.EditComponent(m_eJointComponentType);
                    // After Robot's editor closes, m_Section is reloaded from the edited profile
                    // using the joint's own definition type.
                    RobotDataManagers.ReadSectionData(m_JointInfo.Node, m_profile, ref m_Section, m_RobotApp, this.ThisExtension.Units, m_JointInfo.DefType);

                    // The combo's material is saved before the callback and restored after it, so
                    // the user's pick survives any refresh the callback performs.
                    string material = materialCombo.Text;
                    dialogDelegate();
                    materialCombo.Text = material;
                    break;
                case ControlMode.LTFrame3D:
                {
                    break;
                }
            }
        }

        #endregion callbacks
    }

    public class UserCtrlProfileWithLabels : UserCtrlProfile
    {
        #region member parameters

        private System.ComponentModel.IContainer components; //components container
        public Label sectionLabel;
        public Label materialLabel;

        #endregion member parameters

        #region construction
        /// <summary>
        /// Constructor: all initializations
        /// </summary>
        public UserCtrlProfileWithLabels()
        {
            // The base parameterless constructor has already created sectionButton and
            // materialCombo. This InitializeComponent then re-applies this type's resources to
            // them and adds the labels. The SetChildIndex calls leave materialCombo at index 0,
            // then sectionButton, sectionLabel and materialLabel.
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
                components.Dispose();
            base.Dispose(disposing);
        }

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Designer function: all initializations
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserCtrlProfileWithLabels));
            this.sectionLabel = new System.Windows.Forms.Label();
            this.materialLabel = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // sectionButton
            // 
            resources.ApplyResources(this.sectionButton, "sectionButton");
            // 
            // materialCombo
            // 
            resources.ApplyResources(this.materialCombo, "materialCombo");
            resources.ApplyResources(this.sectionLabel, "sectionLabel");
            this.sectionLabel.Name = "sectionLabel";
            resources.ApplyResources(this.materialLabel, "materialLabel");
            this.materialLabel.Name = "materialLabel";
            // 
            // UserCtrlProfileWithLabels
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.sectionLabel);
            this.Controls.Add(this.materialLabel);
            this.Name = "UsrCtrlProfileWithLabels";
            this.Controls.SetChildIndex(this.materialLabel, 0);
            this.Controls.SetChildIndex(this.sectionLabel, 0);
            this.Controls.SetChildIndex(this.sectionButton, 0);
            this.Controls.SetChildIndex(this.materialCombo, 0);
            this.ResumeLayout(!true);
            this.PerformLayout();
        }

        #endregion
    }
}
