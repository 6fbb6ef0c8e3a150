using System.Drawing;
using System.Windows.Forms;
using App.Dialogs;
using App.SteelConnection;
using REX.Common;
using REX.Common.Robot.Components;

namespace REX.DSteelConnB2C.Resources.Dialogs
{
	/// <summary>
	/// The selection page: the picture of the chosen joint type with its seat variant combo, the
	/// connecting elements (angles, plate, stiffeners, seats) and the joint's name in the analysis
	/// program.
	/// </summary>
	internal class UsrCtrlSelectElement : REXExtensionControl
	{
		private PictureBox pictureBox;
		private Panel jointNoNamePanel;

		/// <summary>The picture and seat variants of the chosen joint type; it tells the element type.</summary>
		public SeatImageEditor SeatEditor;

		/// <summary>The connecting elements.</summary>
		public ComponentTypeDialog ComponentSelector;

		public UserControlJointNoName m_UsrCtrlRobotJointNoName;

		public UsrCtrlSelectElement()
		{
			this.InitializeComponent();
		}

		public UsrCtrlSelectElement(REXExtension Ext, string[] bitmapIds, string[] comboIds)
			: base(Ext)
		{
			this.InitializeComponent();
			this.SeatEditor = new SeatImageEditor(Ext, this.pictureBox, bitmapIds, comboIds);
			this.ComponentSelector = new ComponentTypeDialog();
			this.ComponentSelector.Initialize(Ext, this.SeatEditor);
			this.ComponentSelector.Location = new Point(0, 0);
			this.m_UsrCtrlRobotJointNoName = new UserControlJointNoName(Ext);
			this.Controls.Add(this.ComponentSelector);
			this.jointNoNamePanel.Controls.Add(this.m_UsrCtrlRobotJointNoName);
		}

		public void SetLayout()
		{
			this.ComponentSelector.SetLayout();
			this.m_UsrCtrlRobotJointNoName.SetLayout();
		}

		public void SetDialog()
		{
			this.m_UsrCtrlRobotJointNoName.SetDialog();
			this.ComponentSelector.SetDialog();
			this.SeatEditor.RefreshSeatImages();
		}

		public void SetData()
		{
			this.m_UsrCtrlRobotJointNoName.SetData();
			this.ComponentSelector.SetData();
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
