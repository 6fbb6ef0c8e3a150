/*
 * Adds section and material labels to the profile editor, applies this control's resources to the
 * inherited button and combo, and brings those four controls to the front in turn.
 */
using System.Windows.Forms;

namespace REX.Common.Robot.Components
{
	public class UserCtrlProfileWithLabels:UserCtrlProfile
	{
		private System.ComponentModel.IContainer components;
		public System.Windows.Forms.Label sectionLabel;
		public System.Windows.Forms.Label materialLabel;
		
		#region Конструктор и фабрика
		
		public UserCtrlProfileWithLabels():base() {
			InitializeComponent();
		}

		#endregion
		
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}
		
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
			// 
			// sectionLabel
			// 
			resources.ApplyResources(this.sectionLabel, "sectionLabel");
			this.sectionLabel.Name = "sectionLabel";
			// 
			// materialLabel
			// 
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
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		
		
		
	}
}
