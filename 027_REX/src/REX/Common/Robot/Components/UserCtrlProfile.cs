/*
 * Edits a connection component's section and material: a button shows and opens the section, and a
 * combo box lists steel materials. In SteelConn mode the caller first uses SetParameters and
 * AssignSection to supply the extension, the component type, the SectionParams to work on and a
 * delegate to run after editing. SetDialog then fills the materials and shows m_Section, and
 * SetData copies the button text and the chosen material back into m_Section. The LTFrame3D
 * constructor instead takes the Robot application at once and starts with an empty section.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using REX.Common.Robot.Tools;
using RobotOM;

namespace REX.Common.Robot.Components
{
	public class UserCtrlProfile : REXExtensionControl
	{
        public enum ControlMode { SteelConn, LTFrame3D };
        private IContainer components;
        
        private ControlMode m_ControlMode;

        public Button sectionButton;
        public ComboBox materialCombo;
        public SectionParams m_Section;

        private RJointProfile m_Profile;
        private RobotApplication m_Application;
        private RJointConnectionInfo m_Info;
        private IRJointComponentType m_Type;
        
        private SetDialogDelegate fnDelegate;

        public UserCtrlProfile(ControlMode controlMode_, REXExtension Ext)
            : base(Ext)
        {
            m_ControlMode = controlMode_;
            // Only LTFrame3D sets the application and the section here. The parameterless
            // constructor leaves the mode at its default, SteelConn, and leaves both fields null
            // until AssignSection runs.
            if (m_ControlMode == ControlMode.LTFrame3D)
            {
                m_Application = ThisExtension.Robot.RobotApplication as RobotApplication;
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

		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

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
            this.sectionButton.Click += new System.EventHandler(this.sectionButton_Click);
            // 
            // materialCombo
            // 
            this.materialCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.materialCombo.FormattingEnabled = true;
            resources.ApplyResources(this.materialCombo, "materialCombo");
            this.materialCombo.Name = "materialCombo";
            // 
            // UsrCtrlProfile
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.materialCombo);
            this.Controls.Add(this.sectionButton);
            this.Name = "UsrCtrlProfile";
            this.ResumeLayout(false);
		}

        public SectionParams Section
        {
            get
            {
                return m_Section;
            }
            set
            {
                m_Section = value;
            }
        }

        public RJointProfile Profile
        {
            get
            {
                return m_Profile;
            }
            set
            {
                // Setting Profile copies Material and Section into the profile already held rather
                // than replacing it, so the object set by SetDialog remains the one being edited.
                m_Profile.Material = value.Material;
                m_Profile.Section = value.Section;
            }
        }

        public IRJointComponentType Type
        {
            get
            {
                return m_Type;
            }
            set
            {
                m_Type = value;
            }
        }

        public void SetParameters(REXExtension Ext, IRJointComponentType type)
        {
            ThisExtension = Ext;
            m_Type = type;
        }

        internal void AssignSection(SectionParams aSection, SetDialogDelegate aDelegate)
        {
            DialogLayoutHelper.Instance.InitByExtension(this.ThisExtension, this);
            m_Application = ThisExtension.Robot.RobotApplication as RobotApplication;
            m_Section = aSection; fnDelegate = aDelegate;
        }

        public void SetDialog()
        {
        }
		public void SetDialog(RJointProfile profile, RJointConnectionInfo JointInfo)
		{
            m_Profile = profile; m_Info = JointInfo;
            String[] materialList = new String[1];
            RobotDataManagers.LoadSteelMaterials(ref materialList, m_Application);
            materialCombo.Items.Clear();
            materialCombo.Items.AddRange(materialList);

            string materialName;
            int selectBoxNo = 0;

            sectionButton.Text = m_Section.name;
            materialName = m_Section.materialName;

            // Example: if the section's material is not among the loaded steel materials, IndexOf
            // gives -1, so the name is appended and selected, and SetData reads it back unchanged.
            selectBoxNo = materialCombo.Items.IndexOf(materialName);
            if (selectBoxNo < 0)
            {
                materialCombo.Items.Add(materialName);
                materialCombo.SelectedIndex = materialCombo.Items.IndexOf(materialName);
            }
            else materialCombo.SelectedIndex = selectBoxNo;
        }

		public void SetData()
		{
            //set the material name for beam
            m_Section.materialName = materialCombo.Text;
            // The section name round-trips through the button text that SetDialog set.
            m_Section.name = sectionButton.Text;
        }

        /// <summary>
        /// open the window for profile selection in the connection
        /// </summary>
        private void sectionButton_Click(object sender, EventArgs e)
        {
            // Only SteelConn mode acts on the click; in LTFrame3D the button does nothing here.
            if (m_ControlMode == ControlMode.SteelConn)
            {
                // The component editor runs first so that ReadSectionData reads the section as
                // edited, writing it into m_Section by reference.
                m_Profile.EditComponent(m_Type);
                RobotDataManagers.ReadSectionData(m_Info.Node, m_Profile, ref m_Section, m_Application, ThisExtension.Units, m_Info.DefType);

                // The material text is saved before the delegate runs and put back afterwards, so
                // the user's material choice survives whatever the delegate does to the combo box.
                string currentMatName = materialCombo.Text;
                fnDelegate();
                materialCombo.Text = currentMatName;
            }
        }
	}
}
