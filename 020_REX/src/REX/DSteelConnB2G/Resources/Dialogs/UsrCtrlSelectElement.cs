using System.Drawing;
using System.Windows.Forms;
using ConnectionSelection;
using REX.Common;
using REX.Common.Robot.Components;
using SidesNumberUI;
using SteelConnectionDialogs;

namespace REX.DSteelConnB2G.Resources.Dialogs
{
	/// <summary>
	/// The selection page: the picture of the chosen joint type, the connecting elements (angles,
	/// plate, stiffeners, seats and the variant combo), the number of beams and their symmetry,
	/// and the joint's name in the analysis program.
	/// </summary>
	internal class UsrCtrlSelectElement : REXExtensionControl
	{
		private PictureBox pictureBox;
		private Panel jointNoNamePanel;

		/// <summary>The picture and variant combo of the chosen joint type.</summary>
		public ConnectionSelectionPanel Preview;

		/// <summary>The connecting elements; it tells the element type the selection stands for.</summary>
		public ConnectingElementDialog ElementSelector;

		/// <summary>The number of beams (one or two sides) and their symmetry.</summary>
		public BeamsNumberControl geometryControl;

		public UserControlJointNoName m_UsrCtrlRobotJointNoName;

		public UsrCtrlSelectElement()
		{
			this.InitializeComponent();
		}

		public UsrCtrlSelectElement(REXExtension Ext, string[] bitmapIds, string[] comboIds)
			: base(Ext)
		{
			this.InitializeComponent();
			this.Preview = new ConnectionSelectionPanel(Ext, this.pictureBox, bitmapIds, comboIds);
			this.ElementSelector = new ConnectingElementDialog(Ext, this.Preview);
			this.geometryControl = new BeamsNumberControl(Ext, this.Preview);
			this.m_UsrCtrlRobotJointNoName = new UserControlJointNoName(Ext);
			this.ElementSelector.Location = new Point(0, 0);
			this.geometryControl.Location = new Point(0, this.ElementSelector.Bottom);
			this.Controls.Add(this.ElementSelector);
			this.Controls.Add(this.geometryControl);
			this.jointNoNamePanel.Controls.Add(this.m_UsrCtrlRobotJointNoName);
		}

		public void SetLayout()
		{
			this.ElementSelector.SetLayout();
			this.geometryControl.SetLayout();
			this.m_UsrCtrlRobotJointNoName.SetLayout();
		}

		public void SetDialog()
		{
			this.m_UsrCtrlRobotJointNoName.SetDialog();
			this.geometryControl.SetDialog();
			this.ElementSelector.SetDialog();
		}

		public void SetData()
		{
			this.m_UsrCtrlRobotJointNoName.SetData();
			this.geometryControl.SetData();
			this.ElementSelector.SetData();
		}

		private void InitializeComponent()
		{
			this.pictureBox = new PictureBox();
			this.jointNoNamePanel = new Panel();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
			this.SuspendLayout();
			this.pictureBox.BackgroundImageLayout = ImageLayout.Center;
			this.pictureBox.Location = new Point(300, 0);
			this.pictureBox.Name = "pictureBox";
			this.pictureBox.Size = new Size(250, 250);
			this.jointNoNamePanel.Location = new Point(0, 260);
			this.jointNoNamePanel.Name = "JointNoNamePanel";
			this.jointNoNamePanel.Size = new Size(550, 60);
			this.Controls.Add(this.pictureBox);
			this.Controls.Add(this.jointNoNamePanel);
			this.Name = "UsrCtrlSelectElement";
			this.Size = new Size(560, 330);
			((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
			this.ResumeLayout(false);
		}
	}
}
