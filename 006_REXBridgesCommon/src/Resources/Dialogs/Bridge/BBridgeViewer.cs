using System;
using System.Windows.Forms;
using REX.Bridges.Common.Extension;
using REX.Bridges.Common.Resources.Dialogs.Road;

namespace REX.Bridges.Common.Resources.Dialogs.Bridge {
	/// <summary>
	/// Provides bridge view representation of the currently loaded bridge object.
	/// </summary>
	public class BBridgeViewer : BViewRoad {
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// Constructs a new instance of <see cref="BBridgeViewer"/> object.
		/// </summary>
		public BBridgeViewer() {
			InitializeComponent();

			// Setting ResizeRedraw makes the control repaint fully on resize, so the bridge
			// drawing is redrawn to the new size rather than partially invalidated.
			ResizeRedraw = true;
		}
		/// <summary>
		/// Constructs a new instance of <see cref="BBridgeViewer"/> object via <see cref="BExtension"/> object.
		/// </summary>
		/// <param name="extension">BExtension object that holds all global information about bridge.</param>
		public BBridgeViewer(BExtension extension) : base(extension) {
			InitializeComponent();

			ResizeRedraw = true;
		}
		/// <summary>
		/// Clean-up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing) {
			if (disposing && this.components != null) {
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}
		private void InitializeComponent() {
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BBridgeViewer));
			this.SuspendLayout();
			// 
			// $this
			// 
			resources.ApplyResources(this, "$this");
			this.Name = "BBridgeViewer";
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		//-----------------------------------------------------------
		//----- Events
		//-----------------------------------------------------------
		#region Events
		/// <summary>
		/// Retrieves base road control.
		/// </summary>
		/// <param name="e">A <see cref="System.EventArgs"/> containing the event argument.</param>
		protected override void OnLoad(EventArgs e) {
			base.OnLoad(e);
			//---- The following code is empty for design mode
			if (!DesignMode && this.Extension.Road != null) {
				RotateNorthPicture(Extension.Road.ZRotationRad);
				SetAlignmentPart(Extension.Road);
			}
		}
		/// <summary>
		/// After several checks retrieve base road control.
		/// </summary>
		/// <param name="sender"> The source of the event.</param>
		/// <param name="pe">A <see cref="System.Windows.Forms.PaintEventArgs"/> containing the event data.</param>
		protected override void OnPaintCore(object sender, PaintEventArgs pe) {
			base.OnPaintCore(sender, pe);
			//---- The following code is empty for design mode
			if (!DesignMode) {
				if (this.Extension.Bridge != null) {
					// The bridge is drawn after the base road paint so that it appears over the
					// road. Nothing is drawn until a bridge has been assigned.
					this.Extension.Bridge.Draw(pe.Graphics, PaintSize, TopLeft, BottomRight);
				}
			}
		}
		/// <summary>
		/// Is raised after the window size has been changed.
		/// </summary>
		/// <param name="e">A <see cref="System.EventArgs"/> containing the event argument.</param>
		protected override void OnResize(EventArgs e) {
			base.OnResize(e);

			//---- The following code is empty for design mode
			if (!DesignMode) {
				// The scale is recomputed on every resize outside the designer. The designer has
				// no extension to read from.
				RescaleAndRefresh();
			}
		}

		#endregion
	}
}
