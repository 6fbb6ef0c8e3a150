/*
 * A dialog holding one BAnalyticalModelControl that fills the form. The constructor that takes an
 * extension runs the designer layout first, then creates the control with the same extension.
 */
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Resources.Dialogs.Common;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge
{
	public class BAnalyticalModelForm : BExtensionForm
	{
		public BAnalyticalModelForm()
		{
			InitializeComponent();
		}

		public BAnalyticalModelForm(BExtension extension)
			: base(extension)
		{
			InitializeComponent();
			constructDefaultControls();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region   Component Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			var resources = new System.ComponentModel.ComponentResourceManager(typeof(BAnalyticalModelForm));

			this.SuspendLayout();
			// 
			// this
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Name = "BAnalyticalModelForm";
			this.ResumeLayout(false);
		}

		#endregion

		#region Methods

		/// <summary>
		/// Docking to fill makes the control, and with it the drawing board, resize and redraw
		/// along with the form.
		/// </summary>
		private void constructDefaultControls()
		{
			_AnalyticalModelControl = new BAnalyticalModelControl(Extension)
			{
				Dock = System.Windows.Forms.DockStyle.Fill,
				Name = "_AnalyticalModelControl"
			};

			Controls.Add(_AnalyticalModelControl);
		}

		#endregion

		private System.ComponentModel.IContainer components;
		private BAnalyticalModelControl _AnalyticalModelControl;
	}
}
