/*
 * Shows two independent check boxes and OK and Cancel buttons, whose DialogResult values end a
 * modal showing with OK or Cancel; Enter and Esc map to them through AcceptButton and
 * CancelButton. The caller sets the starting ticks with the Check1 and Check2 setter overloads
 * before showing the form, and reads them with the getter overloads afterwards. Nothing is stored
 * beyond the check boxes.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using REX.Common;

namespace REX.DInventor2Robot.Resources.Dialogs
{
    /// <summary>
    /// The options of a merge into the analysis program, asked before the frame is merged: correct the
    /// model (Check1) and correct the Z axis (Check2). OK accepts, Cancel ends the transfer.
    /// </summary>
    public class ParamsForm : REXExtensionForm
    {
        private IContainer components;
        private CheckBox checkBox1;
        private CheckBox checkBox2;
        private Button ButtonOK;
        private Button ButtonCancel;

        public ParamsForm()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.checkBox1 = new System.Windows.Forms.CheckBox();
            this.checkBox2 = new System.Windows.Forms.CheckBox();
            this.ButtonOK = new System.Windows.Forms.Button();
            this.ButtonCancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // checkBox1
            // 
            this.checkBox1.AutoSize = true;
            this.checkBox1.Location = new System.Drawing.Point(12, 12);
            this.checkBox1.Name = "checkBox1";
            this.checkBox1.Text = "Correct the model";
            // 
            // checkBox2
            // 
            this.checkBox2.AutoSize = true;
            this.checkBox2.Location = new System.Drawing.Point(12, 36);
            this.checkBox2.Name = "checkBox2";
            this.checkBox2.Text = "Correct the Z axis";
            // 
            // ButtonOK
            // 
            this.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.ButtonOK.Location = new System.Drawing.Point(112, 68);
            this.ButtonOK.Name = "ButtonOK";
            this.ButtonOK.Size = new System.Drawing.Size(75, 23);
            this.ButtonOK.Text = "OK";
            this.ButtonOK.UseVisualStyleBackColor = true;
            // 
            // ButtonCancel
            // 
            this.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.ButtonCancel.Location = new System.Drawing.Point(193, 68);
            this.ButtonCancel.Name = "ButtonCancel";
            this.ButtonCancel.Size = new System.Drawing.Size(75, 23);
            this.ButtonCancel.Text = "Cancel";
            this.ButtonCancel.UseVisualStyleBackColor = true;
            // 
            // ParamsForm
            // 
            this.AcceptButton = this.ButtonOK;
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.ButtonCancel;
            this.ClientSize = new System.Drawing.Size(280, 100);
            this.Controls.Add(this.checkBox1);
            this.Controls.Add(this.checkBox2);
            this.Controls.Add(this.ButtonOK);
            this.Controls.Add(this.ButtonCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ParamsForm";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>Whether the model is to be corrected.</summary>
        public bool Check1()
        {
            return checkBox1.Checked;
        }

        /// <summary>
        /// This setter shares its name with the getter above; only the bool parameter tells the two
        /// apart.
        /// </summary>
        public void Check1(bool Value)
        {
            checkBox1.Checked = Value;
        }

        /// <summary>Whether the Z axis is to be corrected.</summary>
        public bool Check2()
        {
            return checkBox2.Checked;
        }

        public void Check2(bool Value)
        {
            checkBox2.Checked = Value;
        }
    }
}
