/*
 * Edits three per-span flags (left, middle and right) in a flat array in the beam data, one span
 * at a time, plus a pulled-bar option. SetDialog loads the data with span 1 selected, then enables
 * event handling and redraws once. SetData writes the shown span's check boxes and the pulled-bar
 * option back. Switching spans, from the number box or the viewer, saves the shown span's flags
 * before loading the next one. The drawing panel then gets the zero-based span index. The flags
 * dialogReady and eventsEnabled hold back the change handler and redraws until loading is done.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using App.SectionDrawing;
using BeamDesign;
using BeamReinforcement;
using ExtensionLaunching;

namespace REX.DReinfBeam.Resources.Dialogs
{
    public class UserControlGeomSolradexSection : REX.Common.REXExtensionControl
    {
        public UserControlGeomSolradexSection(REX.Common.REXExtension Ext) : base(Ext)
        {
            // Both flags start false, so no change handler or redraw acts on the controls before
            // SetDialog finishes.
            dialogReady = false;
            eventsEnabled = false;

            //initialize Component
            InitializeComponent();

            extension = (BeamReinforcementExtension)ThisExtension;
            beamData = extension.GetBeamData();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
                components.Dispose();
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlGeomSolradexSection));
            this.grpSpan = new System.Windows.Forms.GroupBox();
            this.picSection = new Autodesk.REX.Controls.REXPictureBox();
            this.chkRight = new System.Windows.Forms.CheckBox();
            this.chkMiddle = new System.Windows.Forms.CheckBox();
            this.chkLeft = new System.Windows.Forms.CheckBox();
            this.lblSpanNum = new System.Windows.Forms.Label();
            this.numSpan = new System.Windows.Forms.NumericUpDown();
            this.grpPullBar = new System.Windows.Forms.GroupBox();
            this.chkDrawPulledBars = new System.Windows.Forms.CheckBox();
            this.grpSpan.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picSection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSpan)).BeginInit();
            this.grpPullBar.SuspendLayout();
            this.SuspendLayout();
            // 
            // grpSpan
            // 
            this.grpSpan.Controls.Add(this.picSection);
            this.grpSpan.Controls.Add(this.chkRight);
            this.grpSpan.Controls.Add(this.chkMiddle);
            this.grpSpan.Controls.Add(this.chkLeft);
            this.grpSpan.Controls.Add(this.lblSpanNum);
            this.grpSpan.Controls.Add(this.numSpan);
            resources.ApplyResources(this.grpSpan, "grpSpan");
            this.grpSpan.Name = "grpSpan";
            this.grpSpan.TabStop = false;
            // 
            // picSection
            // 
            this.picSection.BackColor = System.Drawing.Color.Transparent;
            resources.ApplyResources(this.picSection, "picSection");
            this.picSection.Name = "picSection";
            this.picSection.TabStop = false;
            // 
            // chkRight
            // 
            resources.ApplyResources(this.chkRight, "chkRight");
            this.chkRight.Name = "chkRight";
            this.chkRight.UseVisualStyleBackColor = true;
            // 
            // chkMiddle
            // 
            resources.ApplyResources(this.chkMiddle, "chkMiddle");
            this.chkMiddle.Name = "chkMiddle";
            this.chkMiddle.UseVisualStyleBackColor = true;
            // 
            // chkLeft
            // 
            resources.ApplyResources(this.chkLeft, "chkLeft");
            this.chkLeft.Name = "chkLeft";
            this.chkLeft.UseVisualStyleBackColor = true;
            // 
            // lblSpanNum
            // 
            resources.ApplyResources(this.lblSpanNum, "lblSpanNum");
            this.lblSpanNum.Name = "lblSpanNum";
            // 
            // numSpan
            // 
            resources.ApplyResources(this.numSpan, "numSpan");
            this.numSpan.Name = "numSpan";
            this.numSpan.ValueChanged += new System.EventHandler(this.numSpan_ValueChanged);
            // 
            // grpPullBar
            // 
            this.grpPullBar.Controls.Add(this.chkDrawPulledBars);
            resources.ApplyResources(this.grpPullBar, "grpPullBar");
            this.grpPullBar.Name = "grpPullBar";
            this.grpPullBar.TabStop = false;
            // 
            // chkDrawPulledBars
            // 
            resources.ApplyResources(this.chkDrawPulledBars, "chkDrawPulledBars");
            this.chkDrawPulledBars.Name = "chkDrawPulledBars";
            this.chkDrawPulledBars.UseVisualStyleBackColor = true;
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.grpPullBar);
            this.Controls.Add(this.grpSpan);
            this.Name = "UserControlGeomSolradexSection";
            this.grpSpan.ResumeLayout(false);
            this.grpSpan.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picSection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSpan)).EndInit();
            this.grpPullBar.ResumeLayout(false);
            this.grpPullBar.PerformLayout();
            this.ResumeLayout(false);

        }

        /// <summary>
        /// set value for dialog
        /// </summary>
        public void SetDialog()
        {
            // Cleared so that UpdateView does nothing inside ShowSpan below; the single redraw
            // happens after both flags are set.
            dialogReady = false;

            //set picture
            SetPicture();

            //Span NumberSpan
            SetSpanNumber(beamData.SpanGeometry.GeomNumberSpan);

            //パライ筋作成
            chkDrawPulledBars.Checked = beamData.BarIdent.AddPulledReinf;

            //set Span Number
            numSpan.Value = 1;
            // Setting the box to 1 raises ValueChanged, but the handler returns early while
            // dialogReady is false. So currentSpan is set here, by ShowSpan.
            ShowSpan(1, true);

            dialogReady = true;
            eventsEnabled = true;
            UpdateView();
        }
        /// <summary>
        /// set layout
        /// </summary>
        public void SetLayout()
        {
            ExtensionLauncher.ApplyLabels(extension, this);
        }
        /// <summary>
        /// set model data
        /// </summary>
        public void SetData()
        {
            //save dialog
            SaveSpan();

            //!パライ筋作成
            beamData.BarIdent.AddPulledReinf = chkDrawPulledBars.Checked;
        }

        public void SetSpanQuantity(int qnt) {
            // Only changes the box's upper bound; unlike SetSpanNumber, spanCount is left as it
            // was.
            numSpan.Maximum = qnt;
        }

        /// <summary>
        /// currentSpan is one-based; callers get a zero-based index.
        /// </summary>
        public int GetCurrentSpan() {
            return currentSpan - 1;
        }
        public void SetCurrentSpanOnViewer(int viewerSpanNum) {
            // The viewer counts spans from zero and the box counts from one, so viewer span 2 is
            // box value 3. The handler is disabled while Value is set, which stops a second save
            // and load. ShowSpan is passed false, so no redraw happens.
            if ((viewerSpanNum + 1) != currentSpan) {
                SaveSpan();
                eventsEnabled = false;
                numSpan.Value = viewerSpanNum + 1;
                eventsEnabled = true;
                ShowSpan(viewerSpanNum + 1, false);
            }
        }

        private void SetPicture()
        {
            //set picture from resouce
            picSection.Image = REX.DReinfBeam.Resources.Images.Images.BeamSections();

            //Span NumberSpan
            numSpan.Minimum = 1;

            // The pulled bar group is hidden when running in the "SOLRADEXFormwork" context.
            grpPullBar.Visible = ThisApplication.GetExtension().ExtensionContext.Control.RunContext != "SOLRADEXFormwork";
        }
        private void SetSpanNumber(int a)
        {
            //Set Number
            spanCount = a;

            //Max
            numSpan.Maximum = a;
        }
        private void ShowCurrentSpan(bool a)
        {
            ShowSpan((int)numSpan.Value, a);
        }
        /// <summary>
        /// Flags are stored three per span: for span a = 2, a1 = 1 and the indexes are 3, 4 and 5.
        /// </summary>
        private void ShowSpan(int a, bool b)
        {
            //Dialog Data
            int a1 = a - 1;
            chkLeft.Checked = beamData.CrossSection.SpanFlags[3 * a1];
            chkMiddle.Checked = beamData.CrossSection.SpanFlags[3 * a1 + 1];
            chkRight.Checked = beamData.CrossSection.SpanFlags[3 * a1 + 2];

            //span set
            currentSpan = a;

            //form3D update
            if (b) UpdateView();

        }
        /// <summary>
        /// Writes to the slots of currentSpan, so it must run before currentSpan is changed.
        /// </summary>
        private void SaveSpan()
        {
            int a1 = currentSpan - 1;
            beamData.CrossSection.SpanFlags[3 * a1] = chkLeft.Checked;
            beamData.CrossSection.SpanFlags[3 * a1 + 1] = chkMiddle.Checked;
            beamData.CrossSection.SpanFlags[3 * a1 + 2] = chkRight.Checked;
        }
        private void UpdateView()
        {
            if (dialogReady)
            {
                SectionDrawPanel a3 = extension.GetLayoutHost();
                a3.RebuildDrawing();
                // Passes the zero-based index of the shown span.
                a3.SetRegionValue(6, currentSpan - 1);
                a3.Update();
            }
        }

        private bool IsEventsSuppressed()
        {
            return !dialogReady || !eventsEnabled;
        }

        #region Event Handler

        /// <summary>
        /// When this runs, the box already shows the new value but currentSpan still holds the old
        /// span. SaveSpan therefore stores the old span's flags before the new span is loaded.
        /// </summary>
        private void numSpan_ValueChanged(object a, EventArgs b)
        {
            if (IsEventsSuppressed()) return;
            SaveSpan();
            ShowCurrentSpan(true);
        }

        #endregion
        

        #region component

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.GroupBox grpSpan;
        private System.Windows.Forms.Label lblSpanNum;
        private System.Windows.Forms.NumericUpDown numSpan;
        private System.Windows.Forms.GroupBox grpPullBar;
        private System.Windows.Forms.CheckBox chkDrawPulledBars;
        private System.Windows.Forms.CheckBox chkRight;
        private System.Windows.Forms.CheckBox chkMiddle;
        private System.Windows.Forms.CheckBox chkLeft;
        private Autodesk.REX.Controls.REXPictureBox picSection;

        #endregion



        private bool dialogReady;
        private bool eventsEnabled;

        /// <summary>
        /// DReinfBeam Extension
        /// </summary>
        private BeamReinforcementExtension extension;

        /// <summary>
        /// DReinfBeam Rebar Model
        /// </summary>
        private BeamDesignData beamData;

        private int spanCount;
        private int currentSpan;
    }
}
