/*
 * Shows one member of a joint connection: a UserCtrlProfile for its section and material, plus a
 * label with its bar number. LoadProfile keeps the profile and connection info, hands them to the
 * profile control, and shows the bar number only when the info's DefType is not I_JCDT_DEF_ALL.
 * Enable reloads the kept pair, and SetData passes through to the profile control.
 */
using System.ComponentModel;
using System.Windows.Forms;
using REX.Common.Robot.Tools;
using RobotOM;

namespace REX.Common.Robot.Components
{
	/// <summary>
	/// Robot member element control
	/// </summary>
	public class UserControlRobotElem : REXExtensionControl
	{
		private RJointConnectionInfo ThisJointInfo;
		private RJointProfile ThisProfile;
		private IContainer components;
		public Label memberNoLabel;
		public UserCtrlProfile usrCtrlProfile;
		public UserControlRobotElem(REXExtension Ext, IRJointComponentType type)
            : base(Ext)
		{
			InitializeComponent();
            // The profile control is built with its parameterless constructor, so it runs in
            // SteelConn mode, the mode in which its section button acts.
            usrCtrlProfile.SetParameters(Ext, type);
		}

        public UserControlRobotElem ()
		{
			InitializeComponent();
		}

		internal void SetSection(SectionParams aSection, SetDialogDelegate aDelegate)
		{
            DialogLayoutHelper.Instance.InitByExtension(this.ThisExtension, this);
            usrCtrlProfile.BindSection(aSection, aDelegate);
		}
		internal void LoadProfile(RJointProfile aProfile, RJointConnectionInfo aInfo)
		{
			ThisJointInfo = aInfo; ThisProfile = aProfile;
            usrCtrlProfile.SetDialog(ThisProfile, ThisJointInfo);

			if(this.ThisJointInfo != null && ThisJointInfo.DefType != IRJointConnectionDefType.I_JCDT_DEF_ALL)
			{
				memberNoLabel.Show();
				// A bar number of 0 or below shows as an empty label.
				if(ThisProfile.BarNumber > 0)
					memberNoLabel.Text = ThisProfile.BarNumber.ToString();
				else memberNoLabel.Text = "";
			}
			else memberNoLabel.Hide();
		}

		public void SetData()
		{
			//Material and Section are set by the user control
			usrCtrlProfile.SetData();
            
		}
		public void Enable(bool enable)
		{
			// While the control itself is disabled, this clears the shown profile. Once it is
			// enabled, LoadProfile restores the kept profile, but only if one has been loaded
			// before.
			if(!this.Enabled)
			{
				//remove the displayed profile
				memberNoLabel.Text = "";
				usrCtrlProfile.sectionButton.Text = "";
                usrCtrlProfile.materialCombo.SelectedIndex = -1;
				return;
			}
			if(ThisProfile != null && ThisJointInfo != null)
			{
				//the user has enabled this element, restore profile and material cells from previous selections
				LoadProfile(ThisProfile, ThisJointInfo);
			}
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlRobotElem));
            this.usrCtrlProfile = new REX.Common.Robot.Components.UserCtrlProfile();
            this.memberNoLabel = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // usrCtrlProfile
            // 
            resources.ApplyResources(this.usrCtrlProfile, "usrCtrlProfile");
            this.usrCtrlProfile.Name = "usrCtrlProfile";
            this.usrCtrlProfile.ThisExtension = null;
            // 
            // memberNoLabel
            // 
            this.memberNoLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            resources.ApplyResources(this.memberNoLabel, "memberNoLabel");
            this.memberNoLabel.Name = "memberNoLabel";
            // 
            // UserControlRobotElem
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.usrCtrlProfile);
            this.Controls.Add(this.memberNoLabel);
            this.Name = "UserControlRobotElem";
            this.ResumeLayout(false);
		}
	}
}
