namespace PlatesDialog
{
    partial class PlatesControl
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PlatesControl));
            this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
            this.PlateGroupBox = new System.Windows.Forms.GroupBox();
            this.UsrCtrlUpPlate = new Steel.PlateEditors.PlateEditorControl();
            this.DownGroupBox = new System.Windows.Forms.GroupBox();
            this.CenterAnchorCheckBox = new System.Windows.Forms.CheckBox();
            this.UsrCtrlDownPlate = new Steel.PlateEditors.PlateEditorControl();
            this.columnBasePlateGroupBox = new System.Windows.Forms.GroupBox();
            this.columnBasePlateCheckBox = new System.Windows.Forms.CheckBox();
            this.UsrCtrlBasePlate = new Steel.PlateEditors.PlateEditorControl();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.PlateGroupBox.SuspendLayout();
            this.DownGroupBox.SuspendLayout();
            this.columnBasePlateGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // pictureBox
            // 
            this.pictureBox.BackColor = System.Drawing.Color.White;
            this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.pictureBox, "pictureBox");
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.TabStop = false;
            // 
            // PlateGroupBox
            // 
            this.PlateGroupBox.Controls.Add(this.UsrCtrlUpPlate);
            resources.ApplyResources(this.PlateGroupBox, "PlateGroupBox");
            this.PlateGroupBox.Name = "PlateGroupBox";
            this.PlateGroupBox.TabStop = false;
            // 
            // UsrCtrlUpPlate
            // 
            resources.ApplyResources(this.UsrCtrlUpPlate, "UsrCtrlUpPlate");
            this.UsrCtrlUpPlate.Name = "UsrCtrlUpPlate";
            this.UsrCtrlUpPlate.ThisExtension = null;
            // 
            // DownGroupBox
            // 
            this.DownGroupBox.Controls.Add(this.CenterAnchorCheckBox);
            this.DownGroupBox.Controls.Add(this.UsrCtrlDownPlate);
            resources.ApplyResources(this.DownGroupBox, "DownGroupBox");
            this.DownGroupBox.Name = "DownGroupBox";
            this.DownGroupBox.TabStop = false;
            // 
            // CenterAnchorCheckBox
            // 
            resources.ApplyResources(this.CenterAnchorCheckBox, "CenterAnchorCheckBox");
            this.CenterAnchorCheckBox.Name = "CenterAnchorCheckBox";
            this.CenterAnchorCheckBox.UseVisualStyleBackColor = true;
            this.CenterAnchorCheckBox.CheckedChanged += new System.EventHandler(this.CenterAnchorCheckBox_CheckedChanged);
            // 
            // UsrCtrlDownPlate
            // 
            resources.ApplyResources(this.UsrCtrlDownPlate, "UsrCtrlDownPlate");
            this.UsrCtrlDownPlate.Name = "UsrCtrlDownPlate";
            this.UsrCtrlDownPlate.ThisExtension = null;
            // 
            // columnBasePlateGroupBox
            // 
            this.columnBasePlateGroupBox.Controls.Add(this.columnBasePlateCheckBox);
            this.columnBasePlateGroupBox.Controls.Add(this.UsrCtrlBasePlate);
            resources.ApplyResources(this.columnBasePlateGroupBox, "columnBasePlateGroupBox");
            this.columnBasePlateGroupBox.Name = "columnBasePlateGroupBox";
            this.columnBasePlateGroupBox.TabStop = false;
            // 
            // columnBasePlateCheckBox
            // 
            resources.ApplyResources(this.columnBasePlateCheckBox, "columnBasePlateCheckBox");
            this.columnBasePlateCheckBox.Name = "columnBasePlateCheckBox";
            this.columnBasePlateCheckBox.UseVisualStyleBackColor = true;
            this.columnBasePlateCheckBox.CheckedChanged += new System.EventHandler(this.columnBasePlateCheckBox_CheckedChanged);
            // 
            // UsrCtrlBasePlate
            // 
            resources.ApplyResources(this.UsrCtrlBasePlate, "UsrCtrlBasePlate");
            this.UsrCtrlBasePlate.Name = "UsrCtrlBasePlate";
            this.UsrCtrlBasePlate.ThisExtension = null;
            // 
            // PlatesControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.columnBasePlateGroupBox);
            this.Controls.Add(this.DownGroupBox);
            this.Controls.Add(this.PlateGroupBox);
            this.Controls.Add(this.pictureBox);
            this.Name = "UsrCtrlPlates";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.PlateGroupBox.ResumeLayout(false);
            this.DownGroupBox.ResumeLayout(false);
            this.DownGroupBox.PerformLayout();
            this.columnBasePlateGroupBox.ResumeLayout(false);
            this.columnBasePlateGroupBox.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private Autodesk.REX.Controls.REXPictureBox pictureBox;
        private System.Windows.Forms.GroupBox PlateGroupBox;
        private System.Windows.Forms.GroupBox DownGroupBox;
        private Steel.PlateEditors.PlateEditorControl UsrCtrlUpPlate;
        private Steel.PlateEditors.PlateEditorControl UsrCtrlDownPlate;
        private System.Windows.Forms.GroupBox columnBasePlateGroupBox;
        private Steel.PlateEditors.PlateEditorControl UsrCtrlBasePlate;
        private System.Windows.Forms.CheckBox columnBasePlateCheckBox;
        private System.Windows.Forms.CheckBox CenterAnchorCheckBox;
    }
}
