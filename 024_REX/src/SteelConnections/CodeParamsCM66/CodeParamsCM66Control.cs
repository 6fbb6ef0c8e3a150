/*
 * A settings panel that edits the CM66 parameters held in ThisData.CM66Params: a bolt force
 * distribution method, a column web verification method and a bolt friction coefficient.
 * SetDialog_Common copies the stored values into two radio button pairs and the edit box.
 * SetData_Common copies the controls back into the stored values. The Click handlers also write
 * each method choice as soon as it is clicked. The friction coefficient moves between the data and
 * the edit box only through the extension's DFM unit manager.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;
using ExtensionControls;

namespace SteelConnections.CodeParamsCM66
{
    internal class CodeParamsCM66Control : ExtensionControlBase
    {
        #region constructor
        public CodeParamsCM66Control(REX.Common.REXExtension Ext)
            : base(Ext)
        {
            InitializeComponent();
            // The edit box is registered with DFM as a dimensionless value, because SetData_Common
            // and SetDialog_Common read and write it only through DFM.
            ThisExtension.DFM.AddUnitObject(
                rexeditboxFricFactor,
                REX.Common.REXUnits.EnumUnits.NoDimension, 1);
            this.InitializeControl();
        }
        #endregion

        #region our methods
        /// <summary>
        /// # Common initializations which are necessary regardless of the rest of the dialog.
        /// </summary>
        protected override void InitializeControl_Common()
        {
        }

        /// <summary>
        /// # Other things which need updating during query.
        /// </summary>
        protected override object Query_Common(string s, params object[] param)
        {
            // The query string and its arguments are ignored, and the result is null on every
            // call.
            return null;
        }

        /// <summary>
        /// # Simply sets the necessary data.
        /// </summary>
        protected override void SetData_Common()
        {

            // Any state other than plastic being checked, including neither button being checked,
            // is stored as elastic. The web column choice below falls back to NF_CM66 in the same
            // way.
            if (rbtnPlastic.Checked)
            {
                ThisData.CM66Params.analBolts = REX.DSteelConnB2CEP.Data.ParamCM66.AnalisysBolts.bolts_plastic;
            }
            else
            {
                ThisData.CM66Params.analBolts = REX.DSteelConnB2CEP.Data.ParamCM66.AnalisysBolts.bolts_elastic;
            }

            if (rbtnCTICM.Checked)
            {
                ThisData.CM66Params.analWebColumn = REX.DSteelConnB2CEP.Data.ParamCM66.AnalisysWebColumn.CTICM;
            }
            else
            {
                ThisData.CM66Params.analWebColumn = REX.DSteelConnB2CEP.Data.ParamCM66.AnalisysWebColumn.NF_CM66;
            }

            // The value is read through DFM rather than from the box's Text, so it is handled as
            // the registered dimensionless unit.
            ThisData.CM66Params.coeff_friction = ThisExtension.DFM.GetDataBase(rexeditboxFricFactor);

        }

        /// <summary>
        /// # Simply sets the current dialog.
        /// </summary>
        protected override void SetDialog_Common()
        {
            // The second button of each pair is set to the negation of the first, so exactly one
            // is checked. For example, if analWebColumn is NF_CM66, rbtnCTICM becomes false and
            // rbtnNFCM66 becomes true.
            rbtnPlastic.Checked =
                REX.DSteelConnB2CEP.Data.ParamCM66.AnalisysBolts.bolts_plastic ==
                ThisData.CM66Params.analBolts;
            rbtnElastic.Checked = !rbtnPlastic.Checked;


            rbtnCTICM.Checked =
                REX.DSteelConnB2CEP.Data.ParamCM66.AnalisysWebColumn.CTICM ==
                ThisData.CM66Params.analWebColumn;
            rbtnNFCM66.Checked = !rbtnCTICM.Checked;

            ThisExtension.DFM.SetDataBase(rexeditboxFricFactor, ThisData.CM66Params.coeff_friction);
        }

        /// <summary>
        /// # Simply sets the text for controls in the appropriate language.
        /// </summary>
        protected override void SetLayout_Common()
        {
            // The cast throws InvalidCastException if ThisExtension is not a
            // SteelConnectionExtension.
            LayoutSupport.ControlStateUpdater.SetUserControlTexts((ExtensionAccessor.SteelConnectionExtension)ThisExtension, this);
        }

        /// <summary>
        /// These handlers are wired to Click rather than CheckedChanged. Setting Checked from code
        /// in SetDialog_Common therefore does not fire them and rewrite the data.
        /// </summary>
        private void rbtnPlastic_Click(object sender, EventArgs e)
        {
            ThisData.CM66Params.analBolts =
                REX.DSteelConnB2CEP.Data.ParamCM66.AnalisysBolts.bolts_plastic;
        }

        private void rbtnElastic_Click(object sender, EventArgs e)
        {
            ThisData.CM66Params.analBolts =
                REX.DSteelConnB2CEP.Data.ParamCM66.AnalisysBolts.bolts_elastic;
        }

        private void rbtnCTICM_Click(object sender, EventArgs e)
        {
            ThisData.CM66Params.analWebColumn =
                REX.DSteelConnB2CEP.Data.ParamCM66.AnalisysWebColumn.CTICM;
        }

        private void rbtnNFCM66_Click(object sender, EventArgs e)
        {
            ThisData.CM66Params.analWebColumn =
                REX.DSteelConnB2CEP.Data.ParamCM66.AnalisysWebColumn.NF_CM66;
        }
        #endregion

        #region Dispose
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
        #region Component Designer generated code
        private IContainer components;
        private GroupBox groupBoxMethodForceDistribution;
        private RadioButton rbtnElastic;
        private RadioButton rbtnPlastic;
        private GroupBox groupBoxMethodVerifColumnWeb;
        private RadioButton rbtnNFCM66;
        private RadioButton rbtnCTICM;
        private GroupBox groupBoxBoltsFrictionCoeff;
        private Label labelFricFactor;
        private Autodesk.REX.Controls.REXEditBox rexeditboxFricFactor;
        /// <summary>
        /// Text, size and position come from resources, keyed by the Name strings, which differ
        /// from the field names. The friction box accepts floats and rounds in steps of 0.01.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CodeParamsCM66Control));
            this.groupBoxMethodForceDistribution = new System.Windows.Forms.GroupBox();
            this.rbtnElastic = new System.Windows.Forms.RadioButton();
            this.rbtnPlastic = new System.Windows.Forms.RadioButton();
            this.groupBoxMethodVerifColumnWeb = new System.Windows.Forms.GroupBox();
            this.rbtnNFCM66 = new System.Windows.Forms.RadioButton();
            this.rbtnCTICM = new System.Windows.Forms.RadioButton();
            this.groupBoxBoltsFrictionCoeff = new System.Windows.Forms.GroupBox();
            this.labelFricFactor = new System.Windows.Forms.Label();
            this.rexeditboxFricFactor = new Autodesk.REX.Controls.REXEditBox();
            this.groupBoxMethodForceDistribution.SuspendLayout();
            this.groupBoxMethodVerifColumnWeb.SuspendLayout();
            this.groupBoxBoltsFrictionCoeff.SuspendLayout();
            this.SuspendLayout();
            // 
            // MethodForceDistribiutonGroupBox
            // 
            this.groupBoxMethodForceDistribution.Controls.Add(this.rbtnElastic);
            this.groupBoxMethodForceDistribution.Controls.Add(this.rbtnPlastic);
            this.groupBoxMethodForceDistribution.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.groupBoxMethodForceDistribution, "MethodForceDistribiutonGroupBox");
            this.groupBoxMethodForceDistribution.Name = "MethodForceDistribiutonGroupBox";
            this.groupBoxMethodForceDistribution.TabStop = false;
            // 
            // ElasticRadioButton
            // 
            resources.ApplyResources(this.rbtnElastic, "ElasticRadioButton");
            this.rbtnElastic.Name = "ElasticRadioButton";
            this.rbtnElastic.TabStop = true;
            this.rbtnElastic.UseVisualStyleBackColor = true;
            this.rbtnElastic.Click += new System.EventHandler(this.rbtnElastic_Click);
            // 
            // PlasticRadioButton
            // 
            resources.ApplyResources(this.rbtnPlastic, "PlasticRadioButton");
            this.rbtnPlastic.Name = "PlasticRadioButton";
            this.rbtnPlastic.TabStop = true;
            this.rbtnPlastic.UseVisualStyleBackColor = true;
            this.rbtnPlastic.Click += new System.EventHandler(this.rbtnPlastic_Click);
            // 
            // MethodVerifColumnWebGroupBox
            // 
            this.groupBoxMethodVerifColumnWeb.Controls.Add(this.rbtnNFCM66);
            this.groupBoxMethodVerifColumnWeb.Controls.Add(this.rbtnCTICM);
            this.groupBoxMethodVerifColumnWeb.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.groupBoxMethodVerifColumnWeb, "MethodVerifColumnWebGroupBox");
            this.groupBoxMethodVerifColumnWeb.Name = "MethodVerifColumnWebGroupBox";
            this.groupBoxMethodVerifColumnWeb.TabStop = false;
            // 
            // NFCM66RadioButton
            // 
            resources.ApplyResources(this.rbtnNFCM66, "NFCM66RadioButton");
            this.rbtnNFCM66.Name = "NFCM66RadioButton";
            this.rbtnNFCM66.TabStop = true;
            this.rbtnNFCM66.UseVisualStyleBackColor = true;
            this.rbtnNFCM66.Click += new System.EventHandler(this.rbtnNFCM66_Click);
            // 
            // CTICMRadioButton
            // 
            resources.ApplyResources(this.rbtnCTICM, "CTICMRadioButton");
            this.rbtnCTICM.Name = "CTICMRadioButton";
            this.rbtnCTICM.TabStop = true;
            this.rbtnCTICM.UseVisualStyleBackColor = true;
            this.rbtnCTICM.Click += new System.EventHandler(this.rbtnCTICM_Click);
            // 
            // BoltsFrictionCoeff
            // 
            this.groupBoxBoltsFrictionCoeff.Controls.Add(this.labelFricFactor);
            this.groupBoxBoltsFrictionCoeff.Controls.Add(this.rexeditboxFricFactor);
            this.groupBoxBoltsFrictionCoeff.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.groupBoxBoltsFrictionCoeff, "BoltsFrictionCoeff");
            this.groupBoxBoltsFrictionCoeff.Name = "BoltsFrictionCoeff";
            this.groupBoxBoltsFrictionCoeff.TabStop = false;
            // 
            // FricFactorLabel
            // 
            resources.ApplyResources(this.labelFricFactor, "FricFactorLabel");
            this.labelFricFactor.Name = "FricFactorLabel";
            // 
            // FricFactorTextBox
            // 
            this.rexeditboxFricFactor.BackColor = System.Drawing.Color.LightCoral;
            this.rexeditboxFricFactor.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.rexeditboxFricFactor.Complex = false;
            this.rexeditboxFricFactor.ComplexSeparator = "\u00A0";
            this.rexeditboxFricFactor.ComplexSpaceSeparator = false;
            this.rexeditboxFricFactor.ComplexUnitOnEnd = false;
            this.rexeditboxFricFactor.CorrectValue = "";
            this.rexeditboxFricFactor.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
            this.rexeditboxFricFactor.Epsilon = 0d;
            this.rexeditboxFricFactor.InvalidCharacters = "";
            resources.ApplyResources(this.rexeditboxFricFactor, "FricFactorTextBox");
            this.rexeditboxFricFactor.MaxTokens = 0;
            this.rexeditboxFricFactor.MinTokens = 0;
            this.rexeditboxFricFactor.Name = "FricFactorTextBox";
            this.rexeditboxFricFactor.OnDisableAction = default(Autodesk.REX.Controls.Common.EOnDisable);
            this.rexeditboxFricFactor.OriginalTextOnEnter = true;
            this.rexeditboxFricFactor.RangeMax = 0d;
            this.rexeditboxFricFactor.RangeMin = 0d;
            this.rexeditboxFricFactor.RememberCorrect = true;
            this.rexeditboxFricFactor.RoundingFractional = default(Autodesk.REX.Controls.Common.EFractialRound);
            this.rexeditboxFricFactor.RoundingIncrement = 0.01;
            this.rexeditboxFricFactor.Separator = ",";
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBoxBoltsFrictionCoeff);
            this.Controls.Add(this.groupBoxMethodVerifColumnWeb);
            this.Controls.Add(this.groupBoxMethodForceDistribution);
            this.Name = "UserControlCodeParamsCM66";
            this.groupBoxMethodForceDistribution.ResumeLayout(false);
            this.groupBoxMethodForceDistribution.PerformLayout();
            this.groupBoxMethodVerifColumnWeb.ResumeLayout(false);
            this.groupBoxMethodVerifColumnWeb.PerformLayout();
            this.groupBoxBoltsFrictionCoeff.ResumeLayout(false);
            this.groupBoxBoltsFrictionCoeff.PerformLayout();
            this.ResumeLayout(false);
        }
        #endregion
    }
}
