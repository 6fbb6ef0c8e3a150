/*
 * Edits the number and name of a Robot joint connection through two combo boxes. The calls go in
 * order: SetLayout takes the Robot application from the extension, SetDialog fetches the
 * connection info with GetInfo(-1), refills both lists from every connection in the project and
 * selects the current values, and SetData writes edited values back into that info object. Each
 * write sets the info's Type to I_JCT_NONE, which is what WasChanged reports. Until SetLayout has
 * run, RApp is null and SetDialog and UpdateJointsNoName return at once.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using RobotOM;

namespace REX.Common.Robot.Components
{
	/// <summary>
	/// Control for joint name and number
	/// </summary>
	public class UserControlJointNoName : REXExtensionControl
	{
        private IContainer components;
		private Label NameLabel;
		private ComboBox NameComboBox;
		private ComboBox NumberComboBox;
		private Label NumberLabel;
		private Label label1;
		private Label label2;
        private REXExtension ThisExtensionCopyMember;
        private RobotApplication RApp;
        private RJointConnectionInfo JoinNoAndName;


        public UserControlJointNoName(REXExtension Ext)
            : base(Ext)
		{
            InitializeComponent();
            ThisExtensionCopyMember = Ext;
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlJointNoName));
            this.NameLabel = new System.Windows.Forms.Label();
            this.NameComboBox = new System.Windows.Forms.ComboBox();
            this.NumberComboBox = new System.Windows.Forms.ComboBox();
            this.NumberLabel = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // NameLabel
            // 
            resources.ApplyResources(this.NameLabel, "NameLabel");
            this.NameLabel.Name = "NameLabel";
            // 
            // NameComboBox
            // 
            this.NameComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.NameComboBox, "NameComboBox");
            this.NameComboBox.Name = "NameComboBox";
            // 
            // NumberComboBox
            // 
            this.NumberComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.NumberComboBox, "NumberComboBox");
            this.NumberComboBox.Name = "NumberComboBox";
            // 
            // NumberLabel
            // 
            resources.ApplyResources(this.NumberLabel, "NumberLabel");
            this.NumberLabel.Name = "NumberLabel";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // UserControlRobotJointNoName
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.label2);
            this.Controls.Add(this.NameLabel);
            this.Controls.Add(this.NameComboBox);
            this.Controls.Add(this.NumberComboBox);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.NumberLabel);
            this.Name = "UserControlRobotJointNoName";
            this.ResumeLayout(false);
            this.PerformLayout();

        }


		public RJointConnectionInfo JointInfo
		{
			get 
			{
				return JoinNoAndName;
			}
		}

        public bool WasChanged
		{
			get 
			{
                // SetData sets Type to I_JCT_NONE when it changes the number or name, and this
                // property reads that mark. It is false while no info is loaded.
                return JoinNoAndName != null && JoinNoAndName.Type == IRJointConnectionType.I_JCT_NONE;
			}
		}

        public void UpdateJointsNoName()
		{
			if (RApp == null)
				return; 

			RJointConnectionServer JointConnectionServer = (RJointConnectionServer)RApp.Project.Connections;
			RJointConnectionInfo JointInfoInList;
            
			//update out of the whole list
			IRobotNumbersArray Nrs = (IRobotNumbersArray)JointConnectionServer.GetAllNumbers();
			// The array is read with indices from 1 to Count inclusive.
			for(int i=1;i<=Nrs.Count;i++)
			{
				JointInfoInList = (RJointConnectionInfo)JointConnectionServer.GetInfo(Nrs.Get(i));
				if(JointInfoInList !=  null)
				{
					// FindStringExact adds each number and name only once, even when several
					// connections share them. Numbers are compared by their ToString text.
					if(NumberComboBox.FindStringExact(JointInfoInList.Number.ToString()) < 0)
						NumberComboBox.Items.Add(JointInfoInList.Number);
					if(NameComboBox.FindStringExact(JointInfoInList.Name) < 0)
						NameComboBox.Items.Add(JointInfoInList.Name);
				}
			}
		}

        public void SetLayout()
		{
            RApp = ThisExtensionCopyMember.Robot.RobotApplication as RobotApplication;
		}

		public void SetDialog()
		{
            if (RApp == null)
				return;

            JoinNoAndName = (RJointConnectionInfo)((RJointConnectionServer)RApp.Project.Connections).GetInfo(-1);
            // Both lists are cleared first because UpdateJointsNoName only adds missing entries,
            // so entries from an earlier call would otherwise remain.
            NumberComboBox.Items.Clear();
            NameComboBox.Items.Clear();
            UpdateJointsNoName();

            if (JoinNoAndName != null)
            {
                // The number is selected as an int item, which matches the int items that
                // UpdateJointsNoName adds.
                this.NumberComboBox.SelectedItem = JoinNoAndName.Number;
                this.NameComboBox.SelectedItem = JoinNoAndName.Name;
            }
		}

		public void SetData()
		{
			if (JoinNoAndName != null) 
			{
				// An empty or non-numeric number box leaves the joint's number as it is.
				int newNo;
				if (!Int32.TryParse(NumberComboBox.Text, out newNo))
					newNo = JoinNoAndName.Number;
				string newName = NameComboBox.Text;

                // Example: with number 3 and the box reading "5", the number becomes 5 and Type
                // becomes I_JCT_NONE, and 5 is added to the list and selected if it is absent.
                if (JoinNoAndName.Number != newNo)
                {
                    JoinNoAndName.Number = newNo;
                    JoinNoAndName.Type = IRJointConnectionType.I_JCT_NONE;
                    if (NumberComboBox.FindStringExact(newNo.ToString()) < 0)
                    {
                        NumberComboBox.Items.Add(newNo);
                        this.NumberComboBox.SelectedItem = newNo;
                    }
                }
                // The name test is a case-sensitive ordinal Equals, so changing "J1" to "j1"
                // counts as a change.
                if (!newName.Equals(JoinNoAndName.Name))
                {
                    JoinNoAndName.Name = newName;
                    JoinNoAndName.Type = IRJointConnectionType.I_JCT_NONE;
                    if (NameComboBox.FindStringExact(newName) < 0)
                    {
                        NameComboBox.Items.Add(newName);
                        this.NameComboBox.SelectedItem = newName;
                    }
                }
			}
		}

	}
}
