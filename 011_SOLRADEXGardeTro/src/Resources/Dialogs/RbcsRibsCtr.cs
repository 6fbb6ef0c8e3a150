/*
 * A Windows Forms user control for rib settings: a Fit to object check, two rib type options, a
 * Flat check with a section combo and button, and clearance and chamfer text boxes, all inside one
 * group box. Each control's change handler copies its state into a private field, and each public
 * property writes that field and pushes the value back to the control. The control's own handler
 * then stores the same value again. The dimension boxes are parsed into doubles, with NaN for text
 * that does not convert. A Flat button click is forwarded as ButtonClick, the designer's default
 * event.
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

    [DefaultEvent("ButtonClick")]
    public class RbcsRibsCtr : UserControl
    {
        private bool flatChecked = false;
        private bool ribType2Checked = false;
        private double clearanceDim;
        private double chamferDimSet;
        private double chamferDimExp;
        /// <summary>
        /// Written only by the ExpectedChamfering setter; typing or parsing in txtChamferDimExp
        /// updates chamferDimExp, not this field.
        /// </summary>
        private double expectedChamfering = 0.0;
        private EventHandler buttonClick;
        private IContainer components;
        /// <summary>
        /// Starts true to match the constructor, which checks chkFitToObj.
        /// </summary>
        private bool fitToObjChecked = true;
        private bool ribType1Checked = true;
        /// <summary>
        /// Mirrors gpRibs.Text once gpRibs_TextChanged is attached; RibText reads it.
        /// </summary>
        private string ribText = "Ribs";
        public RadioButton optRibTipe2;
        public RadioButton optRibTipe1;
        public Button btnFlat;
        public CheckBox chkFlat;
        public ComboBox cboSecFlat;
        public CheckBox chkFitToObj;
        public Label lblClearance;
        public Label lblChamferDim;
        public Label lblChamferDimExp;
        public Label lblChamferDimSet;
        public TextBox txtChamferDim;
        public TextBox txtChamferDimExp;
        public TextBox txtClearance;
        public Label lblb2;
        public Label lblb1;
        public GroupBox gpRibs;
        public PictureBox picRibTipe;

        public RbcsRibsCtr()
        {
            this.InitializeComponent();
            // If this changes the check state, chkFitToObj_CheckedChanged runs and locks the rib
            // type options and chamfer boxes.
            this.chkFitToObj.Checked = true;
            // Both radio buttons sit in gpRibs, so checking type 1 clears type 2, and each handler
            // updates its own field.
            this.optRibTipe1.Checked = true;
            // The Flat checkbox starts unchecked, so its handler is called directly to apply the
            // enabled state of the flat section combo and its button.
            this.chkFlat_CheckedChanged(this.chkFlat, EventArgs.Empty);
        }

        /// <summary>
        /// Copies the check into fitToObjChecked. While it is on, both rib type options and both
        /// chamfer boxes are disabled. txtClearance stays editable in either state.
        /// </summary>
        private void chkFitToObj_CheckedChanged(object b, EventArgs d)
        {
            this.fitToObjChecked = this.chkFitToObj.Checked;
            if (this.chkFitToObj.Checked)
            {
                this.optRibTipe1.Enabled = false;
                this.optRibTipe2.Enabled = false;
                this.txtChamferDim.Enabled = false;
                this.txtChamferDimExp.Enabled = false;
            }
            else
            {
                this.optRibTipe1.Enabled = true;
                this.optRibTipe2.Enabled = true;
                this.txtChamferDim.Enabled = true;
                this.txtChamferDimExp.Enabled = true;
            }
        }

        /// <summary>
        /// Runs both when type 1 gains and when it loses the check, so ribType1Checked follows the
        /// button either way.
        /// </summary>
        private void optRibTipe1_CheckedChanged(object b, EventArgs d)
        {
            this.ribType1Checked = this.optRibTipe1.Checked;
        }

        private void optRibTipe2_CheckedChanged(object b, EventArgs d)
        {
            this.ribType2Checked = this.optRibTipe2.Checked;
        }

        /// <summary>
        /// The section combo and the Flat button are enabled only while Flat is checked. The
        /// constructor also calls this directly to set the initial state.
        /// </summary>
        private void chkFlat_CheckedChanged(object b, EventArgs d)
        {
            this.flatChecked = this.chkFlat.Checked;
            if (this.chkFlat.Checked)
            {
                this.cboSecFlat.Enabled = true;
                this.btnFlat.Enabled = true;
            }
            else
            {
                this.cboSecFlat.Enabled = false;
                this.btnFlat.Enabled = false;
            }
        }

        /// <summary>
        /// The setter writes the field, then the checkbox. If that changes Checked, the handler
        /// stores the same value and updates the enabled states.
        /// </summary>
        [Category("Rbcs"), DefaultValue(true), Description("Determine \"Fit to object\" flag state")]
        public bool FitToObjChecked
        {
            get
            {
                return this.fitToObjChecked;
            }
            set
            {
                this.fitToObjChecked = value;
                this.chkFitToObj.Checked = this.fitToObjChecked;
            }
        }

        [DefaultValue(false), Description("Determine \"Flat\" flag state"), Category("Rbcs")]
        public bool FlatChecked
        {
            get
            {
                return this.flatChecked;
            }
            set
            {
                this.flatChecked = value;
                this.chkFlat.Checked = this.flatChecked;
            }
        }

        /// <summary>
        /// Setting false unchecks type 1 without checking type 2, which leaves both RibTipe flags
        /// false.
        /// </summary>
        [Description("Determine \"Determine checked state rib1 tipe\" flag state"), Category("Rbcs"), DefaultValue(true)]
        public bool RibTipe1Checked
        {
            get
            {
                return this.ribType1Checked;
            }
            set
            {
                this.ribType1Checked = value;
                this.optRibTipe1.Checked = this.ribType1Checked;
            }
        }

        [Description("Determine \"Determine checked state rib2 tipe\" flag state"), Category("Rbcs"), DefaultValue(false)]
        public bool RibTipe2Checked
        {
            get
            {
                return this.ribType2Checked;
            }
            set
            {
                this.ribType2Checked = value;
                this.optRibTipe2.Checked = this.ribType2Checked;
            }
        }

        /// <summary>
        /// The protected setter formats the value into txtClearance, and the TextChanged handler
        /// parses it back. For example, 2.5 becomes "2.5" under a period-decimal culture and
        /// returns as 2.5.
        /// </summary>
        [DefaultValue(0), Category("Rbcs"), Description("Dimension fo clearance")]
        public double ClearanceDim
        {
            get
            {
                return this.clearanceDim;
            }
            protected set
            {
                this.clearanceDim = value;
                this.txtClearance.Text = Convert.ToString(this.clearanceDim);
            }
        }

        /// <summary>
        /// Same round trip as ClearanceDim, through txtChamferDim and chamferDimSet.
        /// </summary>
        [DefaultValue(0), Description("Dimension fo chamfer to set"), Category("Rbcs")]
        public double ChamfDimSet
        {
            get
            {
                return this.chamferDimSet;
            }
            protected set
            {
                this.chamferDimSet = value;
                this.txtChamferDim.Text = Convert.ToString(this.chamferDimSet);
            }
        }

        /// <summary>
        /// Same round trip through txtChamferDimExp. Outside code has to use ExpectedChamfering,
        /// because this setter is protected.
        /// </summary>
        [Category("Rbcs"), DefaultValue(0), Description("Expected dimmension fo chamfer")]
        public double ChamfDimExp
        {
            get
            {
                return this.chamferDimExp;
            }
            protected set
            {
                this.chamferDimExp = value;
                this.txtChamferDimExp.Text = Convert.ToString(this.chamferDimExp);
            }
        }

        /// <summary>
        /// Setting the group box caption makes gpRibs_TextChanged write the same string back into
        /// ribText.
        /// </summary>
        [Category("Rbcs"), DefaultValue("Ribs"), Description("Text on the ribs group box.")]
        public string RibText
        {
            get
            {
                return this.ribText;
            }
            set
            {
                this.ribText = value;
                this.gpRibs.Text = this.ribText;
            }
        }

        /// <summary>
        /// Sets expectedChamfering and chamferDimExp, then shows the value in the read-only
        /// txtChamferDimExp. The text change reparses it into chamferDimExp, so ChamfDimExp follows
        /// this value.
        /// </summary>
        [DefaultValue(0), Description("Expected dimmension fo chamfer"), Category("Rbcs")]
        public double ExpectedChamfering
        {
            get
            {
                return this.expectedChamfering;
            }
            set
            {
                this.expectedChamfering = value;
                this.chamferDimExp = this.expectedChamfering;
                this.txtChamferDimExp.Text = Convert.ToString(this.expectedChamfering);
            }
        }

        /// <summary>
        /// Passes the Flat button's sender and arguments on unchanged to ButtonClick subscribers.
        /// </summary>
        private void btnFlat_Click(object b, EventArgs d)
        {
            EventHandler handler = this.buttonClick;
            if (handler != null)
            {
                handler(b, d);
            }
        }

        private void txtClearance_TextChanged(object b, EventArgs d)
        {
            try
            {
                this.clearanceDim = Convert.ToDouble(this.txtClearance.Text);
            }
            catch
            {
                this.clearanceDim = double.NaN;
            }
        }

        /// <summary>
        /// Since the box is read-only, this handler runs only when code sets its text, as
        /// ExpectedChamfering and ChamfDimExp do.
        /// </summary>
        private void txtChamferDimExp_TextChanged(object b, EventArgs d)
        {
            try
            {
                this.chamferDimExp = Convert.ToDouble(this.txtChamferDimExp.Text);
            }
            catch
            {
                this.chamferDimExp = double.NaN;
            }
        }

        /// <summary>
        /// Parses the user-entered chamfer dimension into chamferDimSet, storing NaN when
        /// conversion fails.
        /// </summary>
        private void txtChamferDim_TextChanged(object b, EventArgs d)
        {
            try
            {
                this.chamferDimSet = Convert.ToDouble(this.txtChamferDim.Text);
            }
            catch
            {
                this.chamferDimSet = double.NaN;
            }
        }

        /// <summary>
        /// Copies any later change of the group box caption into ribText.
        /// </summary>
        private void gpRibs_TextChanged(object b, EventArgs d)
        {
            this.ribText = this.gpRibs.Text;
        }

        /// <summary>
        /// Reapplies the same enabled state that chkFlat_CheckedChanged sets, driven by chkFlat.
        /// flatChecked is left unchanged.
        /// </summary>
        private void cboSecFlat_SelectedIndexChanged(object b, EventArgs d)
        {
            if (this.chkFlat.Checked)
            {
                this.cboSecFlat.Enabled = true;
                this.btnFlat.Enabled = true;
            }
            else
            {
                this.cboSecFlat.Enabled = false;
                this.btnFlat.Enabled = false;
            }
        }

        /// <summary>
        /// This is the designer's default event, so double-clicking the control wires a handler
        /// here. Both accessors lock on the instance.
        /// </summary>
        public event EventHandler ButtonClick
        {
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
        /// Disposes the components container only on explicit disposal, then defers to the base
        /// class.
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
        /// Each handler is attached after its control's resources are applied, so values loaded
        /// from resources do not run it. chkFlat and chkFitToObj get their text from RbcsRes after
        /// ApplyResources, so those strings win.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(RbcsRibsCtr));
            this.lblb2 = new Label();
            this.lblb1 = new Label();
            this.txtChamferDim = new TextBox();
            this.txtChamferDimExp = new TextBox();
            this.txtClearance = new TextBox();
            this.lblClearance = new Label();
            this.lblChamferDim = new Label();
            this.lblChamferDimExp = new Label();
            this.lblChamferDimSet = new Label();
            this.picRibTipe = new PictureBox();
            this.optRibTipe2 = new RadioButton();
            this.optRibTipe1 = new RadioButton();
            this.btnFlat = new Button();
            this.chkFlat = new CheckBox();
            this.cboSecFlat = new ComboBox();
            this.chkFitToObj = new CheckBox();
            this.gpRibs = new GroupBox();
            ((System.ComponentModel.ISupportInitialize)(this.picRibTipe)).BeginInit();
            this.gpRibs.SuspendLayout();
            base.SuspendLayout();
            resources.ApplyResources(this.lblb2, "lblb2");
            this.lblb2.Name = "lblb2";
            resources.ApplyResources(this.lblb1, "lblb1");
            this.lblb1.Name = "lblb1";
            this.txtChamferDim.BorderStyle = BorderStyle.FixedSingle;
            resources.ApplyResources(this.txtChamferDim, "txtChamferDim");
            this.txtChamferDim.Name = "txtChamferDim";
            this.txtChamferDim.TextChanged += new EventHandler(this.txtChamferDim_TextChanged);
            this.txtChamferDimExp.BorderStyle = BorderStyle.FixedSingle;
            resources.ApplyResources(this.txtChamferDimExp, "txtChamferDimExp");
            this.txtChamferDimExp.Name = "txtChamferDimExp";
            this.txtChamferDimExp.ReadOnly = true;
            this.txtChamferDimExp.TextChanged += new EventHandler(this.txtChamferDimExp_TextChanged);
            this.txtClearance.BorderStyle = BorderStyle.FixedSingle;
            resources.ApplyResources(this.txtClearance, "txtClearance");
            this.txtClearance.Name = "txtClearance";
            this.txtClearance.TextChanged += new EventHandler(this.txtClearance_TextChanged);
            resources.ApplyResources(this.lblClearance, "lblClearance");
            this.lblClearance.Name = "lblClearance";
            resources.ApplyResources(this.lblChamferDim, "lblChamferDim");
            this.lblChamferDim.Name = "lblChamferDim";
            resources.ApplyResources(this.lblChamferDimExp, "lblChamferDimExp");
            this.lblChamferDimExp.Name = "lblChamferDimExp";
            resources.ApplyResources(this.lblChamferDimSet, "lblChamferDimSet");
            this.lblChamferDimSet.Name = "lblChamferDimSet";
            this.picRibTipe.ErrorImage = null;
            this.picRibTipe.Image = RbcsRes.RibBitmap;
            resources.ApplyResources(this.picRibTipe, "picRibTipe");
            this.picRibTipe.Name = "picRibTipe";
            this.picRibTipe.TabStop = false;
            resources.ApplyResources(this.optRibTipe2, "optRibTipe2");
            this.optRibTipe2.Name = "optRibTipe2";
            this.optRibTipe2.TabStop = true;
            this.optRibTipe2.UseVisualStyleBackColor = true;
            this.optRibTipe2.CheckedChanged += new EventHandler(this.optRibTipe2_CheckedChanged);
            resources.ApplyResources(this.optRibTipe1, "optRibTipe1");
            this.optRibTipe1.Name = "optRibTipe1";
            this.optRibTipe1.TabStop = true;
            this.optRibTipe1.UseVisualStyleBackColor = true;
            this.optRibTipe1.CheckedChanged += new EventHandler(this.optRibTipe1_CheckedChanged);
            resources.ApplyResources(this.btnFlat, "btnFlat");
            this.btnFlat.Name = "btnFlat";
            this.btnFlat.UseVisualStyleBackColor = true;
            this.btnFlat.Click += new EventHandler(this.btnFlat_Click);
            resources.ApplyResources(this.chkFlat, "chkFlat");
            this.chkFlat.Name = "chkFlat";
            this.chkFlat.Text = RbcsRes.CheckFlat;
            this.chkFlat.UseVisualStyleBackColor = true;
            this.chkFlat.CheckedChanged += new EventHandler(this.chkFlat_CheckedChanged);
            this.cboSecFlat.DropDownStyle = ComboBoxStyle.DropDownList;
            resources.ApplyResources(this.cboSecFlat, "cboSecFlat");
            this.cboSecFlat.FormattingEnabled = true;
            this.cboSecFlat.Name = "cboSecFlat";
            this.cboSecFlat.SelectedIndexChanged += new EventHandler(this.cboSecFlat_SelectedIndexChanged);
            resources.ApplyResources(this.chkFitToObj, "chkFitToObj");
            this.chkFitToObj.Name = "chkFitToObj";
            this.chkFitToObj.Text = RbcsRes.CheckFitToObject;
            this.chkFitToObj.UseVisualStyleBackColor = true;
            this.chkFitToObj.CheckedChanged += new EventHandler(this.chkFitToObj_CheckedChanged);
            this.gpRibs.Controls.Add(this.lblb2);
            this.gpRibs.Controls.Add(this.lblb1);
            this.gpRibs.Controls.Add(this.txtChamferDim);
            this.gpRibs.Controls.Add(this.txtChamferDimExp);
            this.gpRibs.Controls.Add(this.txtClearance);
            this.gpRibs.Controls.Add(this.lblClearance);
            this.gpRibs.Controls.Add(this.lblChamferDim);
            this.gpRibs.Controls.Add(this.lblChamferDimExp);
            this.gpRibs.Controls.Add(this.lblChamferDimSet);
            this.gpRibs.Controls.Add(this.picRibTipe);
            this.gpRibs.Controls.Add(this.optRibTipe2);
            this.gpRibs.Controls.Add(this.optRibTipe1);
            this.gpRibs.Controls.Add(this.btnFlat);
            this.gpRibs.Controls.Add(this.chkFlat);
            this.gpRibs.Controls.Add(this.cboSecFlat);
            this.gpRibs.Controls.Add(this.chkFitToObj);
            resources.ApplyResources(this.gpRibs, "gpRibs");
            this.gpRibs.Name = "gpRibs";
            this.gpRibs.TabStop = false;
            this.gpRibs.TextChanged += new EventHandler(this.gpRibs_TextChanged);
            base.Controls.Add(this.gpRibs);
            base.Name = "RbcsRibsCtr";
            resources.ApplyResources(this, "$this");
            ((System.ComponentModel.ISupportInitialize)(this.picRibTipe)).EndInit();
            this.gpRibs.ResumeLayout(false);
            this.gpRibs.PerformLayout();
            base.ResumeLayout(false);
        }
    }
}
