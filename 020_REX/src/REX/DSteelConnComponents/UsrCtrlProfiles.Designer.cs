namespace REX.DSteelConnComponents
{
    partial class UsrCtrlProfiles
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlProfiles));
            this.GirderGroupBox = new System.Windows.Forms.GroupBox();
            this.mainPanel = new System.Windows.Forms.Panel();
            this.BeamsGroupBox = new System.Windows.Forms.GroupBox();
            this.SidesTabControl = new System.Windows.Forms.TabControl();
            this.LeftTabPage = new System.Windows.Forms.TabPage();
            this.usrCtrlBeamLeft = new REX.DSteelConnComponents.UsrCtrlBeam();
            this.RightTabPage = new System.Windows.Forms.TabPage();
            this.usrCtrlBeamRight = new REX.DSteelConnComponents.UsrCtrlBeam();
            this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
            this.GirderGroupBox.SuspendLayout();
            this.BeamsGroupBox.SuspendLayout();
            this.SidesTabControl.SuspendLayout();
            this.LeftTabPage.SuspendLayout();
            this.RightTabPage.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.SuspendLayout();
            // 
            // GirderGroupBox
            // 
            this.GirderGroupBox.Controls.Add(this.mainPanel);
            resources.ApplyResources(this.GirderGroupBox, "GirderGroupBox");
            this.GirderGroupBox.Name = "GirderGroupBox";
            this.GirderGroupBox.TabStop = false;
            // 
            // mainPanel
            // 
            resources.ApplyResources(this.mainPanel, "mainPanel");
            this.mainPanel.Name = "mainPanel";
            // 
            // BeamsGroupBox
            // 
            this.BeamsGroupBox.Controls.Add(this.SidesTabControl);
            resources.ApplyResources(this.BeamsGroupBox, "BeamsGroupBox");
            this.BeamsGroupBox.Name = "BeamsGroupBox";
            this.BeamsGroupBox.TabStop = false;
            // 
            // SidesTabControl
            // 
            this.SidesTabControl.Controls.Add(this.LeftTabPage);
            this.SidesTabControl.Controls.Add(this.RightTabPage);
            resources.ApplyResources(this.SidesTabControl, "SidesTabControl");
            this.SidesTabControl.Name = "SidesTabControl";
            this.SidesTabControl.SelectedIndex = 0;
            this.SidesTabControl.SelectedIndexChanged += new System.EventHandler(this.usrCtrlBeam1_SideControlChecked);
            // 
            // LeftTabPage
            // 
            this.LeftTabPage.Controls.Add(this.usrCtrlBeamLeft);
            resources.ApplyResources(this.LeftTabPage, "LeftTabPage");
            this.LeftTabPage.Name = "LeftTabPage";
            this.LeftTabPage.UseVisualStyleBackColor = true;
            // 
            // usrCtrlBeamLeft
            // 
            resources.ApplyResources(this.usrCtrlBeamLeft, "usrCtrlBeamLeft");
            this.usrCtrlBeamLeft.Name = "usrCtrlBeamLeft";
            this.usrCtrlBeamLeft.ThisExtension = null;
            // 
            // RightTabPage
            // 
            this.RightTabPage.Controls.Add(this.usrCtrlBeamRight);
            resources.ApplyResources(this.RightTabPage, "RightTabPage");
            this.RightTabPage.Name = "RightTabPage";
            this.RightTabPage.UseVisualStyleBackColor = true;
            // 
            // usrCtrlBeamRight
            // 
            resources.ApplyResources(this.usrCtrlBeamRight, "usrCtrlBeamRight");
            this.usrCtrlBeamRight.Name = "usrCtrlBeamRight";
            this.usrCtrlBeamRight.ThisExtension = null;
            // 
            // pictureBox
            // 
            this.pictureBox.BackColor = System.Drawing.Color.White;
            this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            resources.ApplyResources(this.pictureBox, "pictureBox");
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.TabStop = false;
            // 
            // UsrCtrlProfiles
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pictureBox);
            this.Controls.Add(this.BeamsGroupBox);
            this.Controls.Add(this.GirderGroupBox);
            this.Name = "UsrCtrlProfiles";
            this.VisibleChanged += new System.EventHandler(this.SidesTabControl_VisibleChanged);
            this.GirderGroupBox.ResumeLayout(false);
            this.BeamsGroupBox.ResumeLayout(false);
            this.SidesTabControl.ResumeLayout(false);
            this.LeftTabPage.ResumeLayout(false);
            this.RightTabPage.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private System.Windows.Forms.GroupBox GirderGroupBox;
        private System.Windows.Forms.GroupBox BeamsGroupBox;
        private System.Windows.Forms.TabControl SidesTabControl;
        private System.Windows.Forms.TabPage LeftTabPage;
        private System.Windows.Forms.TabPage RightTabPage;
        private Autodesk.REX.Controls.REXPictureBox pictureBox;
        public UsrCtrlBeam usrCtrlBeamLeft;
        public UsrCtrlBeam usrCtrlBeamRight;
        private System.Windows.Forms.Panel mainPanel;
    }
}
