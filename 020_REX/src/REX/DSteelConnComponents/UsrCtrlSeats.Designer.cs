using REX.DSteelConnBeamData;
using System.Windows.Forms;
using RobotOM;
using REX.Common.Robot.Tools;
using Autodesk.REX.Controls.Common;
using Autodesk.REX.Common;
using REX.Common.Robot;
using REX.Common;
using SteelConnectionImages;

namespace REX.DSteelConnComponents
{
	public class UsrCtrlSeats : REXExtensionControl, RassExtensionDialInterface
	{
		private System.ComponentModel.IContainer components;

		public UsrCtrlSeats()
		{
			InitializeComponent();
		}

		#region Component Designer generated code
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null)) {
				components.Dispose();
			}
			
			base.Dispose(disposing);
		}
		
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlSeats));
			this.seatUpper = new REX.DSteelConnComponents.UsrCtrlSeat();
			this.seatLower = new REX.DSteelConnComponents.UsrCtrlSeat();
			this.SuspendLayout();
			// 
			// seatUpper
			// 
			resources.ApplyResources(this.seatUpper, "seatUpper");
			this.seatUpper.Name = "seatUpper";
			this.seatUpper.ThisExtension = null;
			// 
			// seatLower
			// 
			resources.ApplyResources(this.seatLower, "seatLower");
			this.seatLower.Name = "seatLower";
			this.seatLower.ThisExtension = null;
			// 
			// this
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.seatLower);
			this.Controls.Add(this.seatUpper);
			this.Name = "UsrCtrlSeats";
			this.ResumeLayout(false);
		}

		#endregion

		public UsrCtrlSeat seatUpper;
		public UsrCtrlSeat seatLower;
		#region fields
		
		private Data m_Data;
		private REXDFM m_DFM;
		private RJointConnectionInfo m_JointInfo;
		private RJointProfile m_SeatProfileUpper;
		private RJointProfile m_SeatProfileLower;
		#endregion
		
		public void SetParameters(REXExtension Ext, PictureBox m_Pict, string[] img, string[] combos, ref Data data, bool isLeft, bool isTypeVisible, System.Resources.ResourceManager ResourceManager, string mainText)
		{
			ThisExtension = Ext;
			Data.SeatParams dataUpper = isLeft ? data.SeatLeft.upper : data.SeatRight.upper;
			Data.SeatParams dataLower = isLeft ? data.SeatLeft.lower : data.SeatRight.lower;
			seatUpper.Setup(Ext, new ConnectionImageSet(m_Pict, img, combos, isLeft, false, ResourceManager), ref dataUpper, ref data, true, isLeft, mainText);
			seatLower.Setup(Ext, new ConnectionImageSet(m_Pict, img, combos, isLeft, true, ResourceManager), ref dataLower, ref data, false, isLeft, mainText);
		}
		
		// Method for setting layout
		public void SetLayout()
		{
			seatUpper.SetLayout();
			seatLower.SetLayout();
		}
		
		public void SetDialog(RJointConnectionInfo JointInfo, RJointProfile upperSeatProfile, RJointProfile lowerSeatProfile)
		{
			m_SeatProfileUpper = upperSeatProfile;
			m_SeatProfileLower = lowerSeatProfile;
			m_JointInfo = JointInfo;
			SetDialog();
		}
		
		public void SetDialog()
		{
			seatUpper.SetDialog(m_JointInfo, m_SeatProfileUpper);
			seatLower.SetDialog(m_JointInfo, m_SeatProfileLower);
		}
		
		public void SetData()
		{
			seatUpper.SetData();
			seatLower.SetData();
		}
		public void EnableControls(bool enable)
		{
			seatUpper.EnableControls(enable);
			seatLower.EnableControls(enable);
		}
	}
}
