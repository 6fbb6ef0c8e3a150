/*
 * A panel pairing two UsrCtrlBracket editors, bound to the upper and lower halves of one
 * BracketsParams record. Both editors share the extension, bitmap manager, combo image names, Data
 * and resource manager. SetLayout, SetDialog, SetData and EnableControls call the upper editor and
 * then the lower one. Whenever the panel's visibility changes, it asks the bitmap manager to
 * refresh the pictures, except while SetDialog is filling the children.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using REX.Common;
using REX.Common.Robot.Tools;
using REX.Common.Engine.Controls;
using REX.DSteelConnBeamData;

namespace REX.DSteelConnComponents
{
    public class UsrCtrlBrackets : REXExtensionControl, RassExtensionDialInterface
    {
        private System.ComponentModel.IContainer components;
        private UsrCtrlBracket usrCtrlBracketUpper;
        private UsrCtrlBracket usrCtrlBracketLower;

        private BitmapManagerBrackets BManager;
        /// <summary>
        /// This is set only for the duration of SetDialog, and it makes the VisibleChanged handler
        /// do nothing during that time.
        /// </summary>
        private bool blockEvents = false;

        public UsrCtrlBrackets(REXExtension Ext, BitmapManagerBrackets bMgr,
                               string[] combos, Data.BracketsParams bracket,
                               Data data, 
                               System.Resources.ResourceManager ResourceManager)
        {
            // This is stored before InitializeComponent so it can be passed to both children
            // below. InitializeComponent sets the children's ThisExtension to null, and
            // SetParameters then overwrites it.
            ThisExtension = Ext;
            InitializeComponent();
            this.BManager = bMgr;
            // The true and false arguments are the isUpper flag, which only chooses the u or d
            // subscripts in each child's labels.
            usrCtrlBracketUpper.SetParameters(ThisExtension, bMgr, combos, bracket.upper, true, data, ResourceManager);
            usrCtrlBracketLower.SetParameters(ThisExtension, bMgr, combos, bracket.lower, false, data, ResourceManager);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null) components.Dispose();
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlBrackets));
            this.usrCtrlBracketUpper = new REX.DSteelConnComponents.UsrCtrlBracket();
            this.usrCtrlBracketLower = new REX.DSteelConnComponents.UsrCtrlBracket();
            this.SuspendLayout();
            // 
            // usrCtrlBracketUpper
            // 
            resources.ApplyResources(this.usrCtrlBracketUpper, "usrCtrlBracketUpper");
            this.usrCtrlBracketUpper.Name = "usrCtrlBracketUpper";
            this.usrCtrlBracketUpper.ThisExtension = null;
            // 
            // usrCtrlBracketLower
            // 
            resources.ApplyResources(this.usrCtrlBracketLower, "usrCtrlBracketLower");
            this.usrCtrlBracketLower.Name = "usrCtrlBracketLower";
            this.usrCtrlBracketLower.ThisExtension = null;
            // 
            // UsrCtrlBrackets
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.usrCtrlBracketLower);
            this.Controls.Add(this.usrCtrlBracketUpper);
            this.Name = "UsrCtrlBrackets";
            this.VisibleChanged += new System.EventHandler(this.UsrCtrlBrackets_VisibleChanged);
            this.ResumeLayout(false);

        }
        #endregion

        public void SetLayout()
        {
            usrCtrlBracketUpper.SetLayout();
            usrCtrlBracketLower.SetLayout();
        }

        public void SetDialog()
        {
            blockEvents = true;
            usrCtrlBracketUpper.SetDialog();
            usrCtrlBracketLower.SetDialog();
            blockEvents = false;
        }

        public void SetData()
        {
            usrCtrlBracketUpper.SetData();
            usrCtrlBracketLower.SetData();
        }

        public void EnableControls(bool enable)
        {
            usrCtrlBracketUpper.EnableControls(enable);
            usrCtrlBracketLower.EnableControls(enable);
        }

        /// <summary>
        /// This runs both when the panel is shown and when it is hidden.
        /// </summary>
        private void UsrCtrlBrackets_VisibleChanged(object sender, EventArgs e)
        {
            if (blockEvents) return;
            BManager.ManageBitmaps();
        }
    }
}
