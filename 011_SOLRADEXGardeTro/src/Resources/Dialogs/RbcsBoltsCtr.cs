/*
 * A Windows Forms user control for entering a bolt layout. It has six edge and centre distance
 * boxes, row and column counters, a reference picture and a group box with grade, diameter, bolt
 * data and a settings button, plus a hole diameter box. Clicking the settings button raises the
 * control's ButtonClick event, with the button as sender.
 */
namespace SOLRADEX.GardeTro.Resources.Dialogs
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Resources;
    using System.Runtime.CompilerServices;
    using System.Windows.Forms;
    using SOLRADEX.GardeTro.Resources.Strings;

    public class RbcsBoltsCtr : UserControl
    {
        private IContainer components;
        public TextBox txtLeft;
        public TextBox txtHCenter;
        public TextBox txtRight;
        public TextBox txtUp;
        public TextBox txtVCenter;
        public TextBox txtBot;
        public Label lblRow;
        public NumericUpDown nmRow;
        public Label lblColumn;
        public NumericUpDown nmColumn;
        public PictureBox picBox;
        public TabPage tpBolts;
        public TextBox txtBoltData;
        public ComboBox cboBoltDiam;
        public ComboBox cboGrade;
        public Button btnSettings;
        public Label lblGrade;
        public Label lblDiameter;
        public GroupBox gpbBolt;
        public Label lblHolDiam;
        public TextBox nmHoleDiam;
        /// <summary>
        /// Backing delegate for ButtonClick. btnSettings_Click copies it to a local before the null
        /// check, so a concurrent remove cannot null it between the check and the call.
        /// </summary>
        private EventHandler buttonClick;

        public RbcsBoltsCtr()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Passes the button's sender and arguments on unchanged to every ButtonClick subscriber,
        /// and does nothing when there are none.
        /// </summary>
        private void btnSettings_Click(object b, EventArgs d)
        {
            EventHandler handler = this.buttonClick;
            if (handler != null)
            {
                handler(b, d);
            }
        }

        private void cboBoltDiam_SelectedIndexChanged(object b, EventArgs d)
        {
        }

        private void nmColumn_ValueChanged(object b, EventArgs d)
        {
        }

        private void txtLeft_TextChanged(object b, EventArgs d)
        {
        }

        private void nmRow_ValueChanged(object b, EventArgs d)
        {
        }

        public event EventHandler ButtonClick
        {
            // Both accessors lock on this instance, so adds and removes from different threads run
            // one at a time; Combine and Remove build a new delegate each time.
            [MethodImpl(MethodImplOptions.Synchronized)]
            add
            {
                this.buttonClick = (EventHandler)Delegate.Combine(this.buttonClick, value);
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            remove
            {
                this.buttonClick = (EventHandler)Delegate.Remove(this.buttonClick, value);
            }
        }

        /// <summary>
        /// Disposes the components container only on explicit disposal, not from a finalizer, then
        /// lets the base class release the child controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// BeginInit and SuspendLayout defer validation and layout until all resources are applied.
        /// Both counters get Minimum and Value of 1 (a decimal built from bits with only the low
        /// word set), so rows and columns cannot drop below one. btnSettings.Text is assigned after
        /// ApplyResources, so the RbcsRes string wins over any resource text.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(RbcsBoltsCtr));
            this.txtLeft = new TextBox();
            this.txtHCenter = new TextBox();
            this.txtRight = new TextBox();
            this.txtUp = new TextBox();
            this.txtVCenter = new TextBox();
            this.txtBot = new TextBox();
            this.lblColumn = new Label();
            this.nmColumn = new NumericUpDown();
            this.lblRow = new Label();
            this.nmRow = new NumericUpDown();
            this.picBox = new PictureBox();
            this.gpbBolt = new GroupBox();
            this.btnSettings = new Button();
            this.lblGrade = new Label();
            this.lblDiameter = new Label();
            this.cboGrade = new ComboBox();
            this.cboBoltDiam = new ComboBox();
            this.txtBoltData = new TextBox();
            this.tpBolts = new TabPage();
            this.lblHolDiam = new Label();
            this.nmHoleDiam = new TextBox();
            this.nmColumn.BeginInit();
            this.nmRow.BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.picBox)).BeginInit();
            this.gpbBolt.SuspendLayout();
            base.SuspendLayout();
            this.txtLeft.BorderStyle = BorderStyle.FixedSingle;
            resources.ApplyResources(this.txtLeft, "txtLeft");
            this.txtLeft.Name = "txtLeft";
            this.txtLeft.TextChanged += new EventHandler(this.txtLeft_TextChanged);
            this.txtHCenter.BorderStyle = BorderStyle.FixedSingle;
            resources.ApplyResources(this.txtHCenter, "txtHCenter");
            this.txtHCenter.Name = "txtHCenter";
            this.txtRight.BorderStyle = BorderStyle.FixedSingle;
            resources.ApplyResources(this.txtRight, "txtRight");
            this.txtRight.Name = "txtRight";
            this.txtUp.BorderStyle = BorderStyle.FixedSingle;
            resources.ApplyResources(this.txtUp, "txtUp");
            this.txtUp.Name = "txtUp";
            this.txtVCenter.BorderStyle = BorderStyle.FixedSingle;
            resources.ApplyResources(this.txtVCenter, "txtVCenter");
            this.txtVCenter.Name = "txtVCenter";
            this.txtBot.BorderStyle = BorderStyle.FixedSingle;
            resources.ApplyResources(this.txtBot, "txtBot");
            this.txtBot.Name = "txtBot";
            resources.ApplyResources(this.lblColumn, "lblColumn");
            this.lblColumn.Name = "lblColumn";
            this.nmColumn.BorderStyle = BorderStyle.FixedSingle;
            resources.ApplyResources(this.nmColumn, "nmColumn");
            NumericUpDown nmColumn = this.nmColumn;
            int[] values = new int[4];
            values[0] = 1;
            nmColumn.Minimum = new decimal(values);
            this.nmColumn.Name = "nmColumn";
            NumericUpDown nmColumn2 = this.nmColumn;
            int[] numArray2 = new int[4];
            numArray2[0] = 1;
            nmColumn2.Value = new decimal(numArray2);
            this.nmColumn.ValueChanged += new EventHandler(this.nmColumn_ValueChanged);
            resources.ApplyResources(this.lblRow, "lblRow");
            this.lblRow.Name = "lblRow";
            this.nmRow.BorderStyle = BorderStyle.FixedSingle;
            resources.ApplyResources(this.nmRow, "nmRow");
            NumericUpDown nmRow = this.nmRow;
            int[] numArray3 = new int[4];
            numArray3[0] = 1;
            nmRow.Minimum = new decimal(numArray3);
            this.nmRow.Name = "nmRow";
            NumericUpDown nmRow2 = this.nmRow;
            int[] numArray4 = new int[4];
            numArray4[0] = 1;
            nmRow2.Value = new decimal(numArray4);
            this.nmRow.ValueChanged += new EventHandler(this.nmRow_ValueChanged);
            this.picBox.Image = RbcsRes.BoltsBitmap;
            resources.ApplyResources(this.picBox, "picBox");
            this.picBox.Name = "picBox";
            this.picBox.TabStop = false;
            this.gpbBolt.Controls.Add(this.btnSettings);
            this.gpbBolt.Controls.Add(this.lblGrade);
            this.gpbBolt.Controls.Add(this.lblDiameter);
            this.gpbBolt.Controls.Add(this.cboGrade);
            this.gpbBolt.Controls.Add(this.cboBoltDiam);
            this.gpbBolt.Controls.Add(this.txtBoltData);
            resources.ApplyResources(this.gpbBolt, "gpbBolt");
            this.gpbBolt.Name = "gpbBolt";
            this.gpbBolt.TabStop = false;
            resources.ApplyResources(this.btnSettings, "btnSettings");
            this.btnSettings.Name = "btnSettings";
            this.btnSettings.Text = RbcsRes.ButtonSettings;
            this.btnSettings.UseVisualStyleBackColor = true;
            this.btnSettings.Click += new EventHandler(this.btnSettings_Click);
            resources.ApplyResources(this.lblGrade, "lblGrade");
            this.lblGrade.Name = "lblGrade";
            resources.ApplyResources(this.lblDiameter, "lblDiameter");
            this.lblDiameter.Name = "lblDiameter";
            this.cboGrade.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cboGrade.FormattingEnabled = true;
            resources.ApplyResources(this.cboGrade, "cboGrade");
            this.cboGrade.Name = "cboGrade";
            this.cboBoltDiam.DropDownStyle = ComboBoxStyle.DropDownList;
            this.cboBoltDiam.FormattingEnabled = true;
            resources.ApplyResources(this.cboBoltDiam, "cboBoltDiam");
            this.cboBoltDiam.Name = "cboBoltDiam";
            this.cboBoltDiam.SelectedIndexChanged += new EventHandler(this.cboBoltDiam_SelectedIndexChanged);
            resources.ApplyResources(this.txtBoltData, "txtBoltData");
            this.txtBoltData.Name = "txtBoltData";
            resources.ApplyResources(this.tpBolts, "tpBolts");
            this.tpBolts.Name = "tpBolts";
            resources.ApplyResources(this.lblHolDiam, "lblHolDiam");
            this.lblHolDiam.Name = "lblHolDiam";
            this.nmHoleDiam.BorderStyle = BorderStyle.FixedSingle;
            resources.ApplyResources(this.nmHoleDiam, "nmHoleDiam");
            this.nmHoleDiam.Name = "nmHoleDiam";
            base.Controls.Add(this.nmHoleDiam);
            base.Controls.Add(this.lblHolDiam);
            base.Controls.Add(this.txtLeft);
            base.Controls.Add(this.txtHCenter);
            base.Controls.Add(this.txtRight);
            base.Controls.Add(this.txtUp);
            base.Controls.Add(this.txtVCenter);
            base.Controls.Add(this.txtBot);
            base.Controls.Add(this.lblColumn);
            base.Controls.Add(this.nmColumn);
            base.Controls.Add(this.lblRow);
            base.Controls.Add(this.nmRow);
            base.Controls.Add(this.picBox);
            base.Controls.Add(this.gpbBolt);
            base.Name = "RbcsBoltsCtr";
            resources.ApplyResources(this, "$this");
            this.nmColumn.EndInit();
            this.nmRow.EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.picBox)).EndInit();
            this.gpbBolt.ResumeLayout(false);
            this.gpbBolt.PerformLayout();
            base.ResumeLayout(false);
            base.PerformLayout();
        }
    }
}
