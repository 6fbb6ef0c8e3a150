/*
 * Shows five length boxes for a column section's h, b, tw, tf and r values and moves them to and
 * from the connection data. The calls need a fixed order: SetParameters stores the extension, then
 * SetLayout applies the layout and registers every box with the extension's DFM object. After
 * that, SetDialog fills the boxes from the column dimensions and SetData writes the boxes back.
 * SetDialog and SetData both use the dfm field that SetLayout assigns, so they fail with a null
 * reference if SetLayout has not run.
 */
using System.ComponentModel;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Common;
using REX.Common.Engine.Controls;
using SteelColumnConnections;

namespace REX.DSteelConnColumnC.Resources.Dialogs
{
    public class UsrCtrlDimensions : REXExtensionControl
    {
        #region My Fields
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private IContainer components;
        private REXEditBox rcEditBox;
        private REXEditBox tfcEditBox;
        private REXEditBox twcEditBox;
        private REXEditBox bfcEditBox;
        private REXEditBox hcEditBox;

        private Label RadiusLabel;
        private Label FlangeLabel;
        private Label WebLabel;
        private Label WidthLabel;
        private Label HeightLabel;
        private REXIndexLabel rcIndexLabel;
        private REXIndexLabel tfcIndexLabel;
        private REXIndexLabel twcIndexLabel;
        private REXIndexLabel bfcIndexLabel;
        private REXIndexLabel hcIndexLabel;

        /// <summary>
        /// Fetched again on each SetDialog and SetData call, so it holds whatever object the
        /// extension returned most recently.
        /// </summary>
        private ConnectionModel.ConnectionData connectionData;
        /// <summary>
        /// Stays null until SetLayout runs.
        /// </summary>
        private REXDFM dfm;
        #endregion
        #region Constructors and Destructors
        public UsrCtrlDimensions()
        {
            InitializeComponent();
        }
        #endregion
        #region Methods
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            var resources = new ComponentResourceManager(typeof(UsrCtrlDimensions));
            rcIndexLabel = new REXIndexLabel();
            tfcIndexLabel = new REXIndexLabel();
            twcIndexLabel = new REXIndexLabel();
            bfcIndexLabel = new REXIndexLabel();
            hcIndexLabel = new REXIndexLabel();
            rcEditBox = new REXEditBox();
            tfcEditBox = new REXEditBox();
            twcEditBox = new REXEditBox();
            bfcEditBox = new REXEditBox();
            hcEditBox = new REXEditBox();
            RadiusLabel = new Label();
            FlangeLabel = new Label();
            WebLabel = new Label();
            WidthLabel = new Label();
            HeightLabel = new Label();
            SuspendLayout();
            //rcIndexLabel
            rcIndexLabel.IndexCoeff = 0.9;
            rcIndexLabel.LeftAlign = false;
            resources.ApplyResources(rcIndexLabel, "rcIndexLabel");
            rcIndexLabel.Name = "rcIndexLabel";
            //tfcIndexLabel
            tfcIndexLabel.IndexCoeff = 0.9;
            tfcIndexLabel.LeftAlign = false;
            resources.ApplyResources(tfcIndexLabel, "tfcIndexLabel");
            tfcIndexLabel.Name = "tfcIndexLabel";
            //twcIndexLabel
            twcIndexLabel.IndexCoeff = 0.9;
            twcIndexLabel.LeftAlign = false;
            resources.ApplyResources(twcIndexLabel, "twcIndexLabel");
            twcIndexLabel.Name = "twcIndexLabel";
            //bfcIndexLabel
            bfcIndexLabel.IndexCoeff = 0.9;
            bfcIndexLabel.LeftAlign = false;
            resources.ApplyResources(bfcIndexLabel, "bfcIndexLabel");
            bfcIndexLabel.Name = "bfcIndexLabel";
            //hcIndexLabel
            hcIndexLabel.IndexCoeff = 0.9;
            hcIndexLabel.LeftAlign = false;
            resources.ApplyResources(hcIndexLabel, "hcIndexLabel");
            hcIndexLabel.Name = "hcIndexLabel";
            //rcEditBox
            rcEditBox.BackColor = System.Drawing.SystemColors.Window;
            rcEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            rcEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            rcEditBox.Complex = false;
            rcEditBox.ComplexSpaceSeparator = false;
            rcEditBox.ComplexUnitOnEnd = false;
            rcEditBox.CorrectValue = "";
            rcEditBox.DataType = EControlType.Length;
            resources.ApplyResources(rcEditBox, "rcEditBox");
            rcEditBox.Epsilon = 0;
            rcEditBox.InvalidCharacters = "";
            rcEditBox.MaxTokens = 0;
            rcEditBox.MinTokens = 0;
            rcEditBox.Name = "rcEditBox";
            rcEditBox.OnDisableAction = EOnDisable.Empty;
            rcEditBox.OriginalTextOnEnter = true;
            rcEditBox.RangeMax = 0;
            rcEditBox.RangeMin = 0;
            rcEditBox.RememberCorrect = true;
            rcEditBox.RoundingFractional = EFractialRound.EFR_1_128_Inch;
            rcEditBox.RoundingIncrement = 1E-08;
            rcEditBox.Separator = ".";
            //tfcEditBox
            tfcEditBox.BackColor = System.Drawing.SystemColors.Window;
            tfcEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            tfcEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            tfcEditBox.Complex = false;
            tfcEditBox.ComplexSpaceSeparator = false;
            tfcEditBox.ComplexUnitOnEnd = false;
            tfcEditBox.CorrectValue = "";
            tfcEditBox.DataType = EControlType.Length;
            resources.ApplyResources(tfcEditBox, "tfcEditBox");
            tfcEditBox.Epsilon = 0;
            tfcEditBox.InvalidCharacters = "";
            tfcEditBox.MaxTokens = 0;
            tfcEditBox.MinTokens = 0;
            tfcEditBox.Name = "tfcEditBox";
            tfcEditBox.OnDisableAction = EOnDisable.Empty;
            tfcEditBox.OriginalTextOnEnter = true;
            tfcEditBox.RangeMax = 0;
            tfcEditBox.RangeMin = 0;
            tfcEditBox.RememberCorrect = true;
            tfcEditBox.RoundingFractional = EFractialRound.EFR_1_128_Inch;
            tfcEditBox.RoundingIncrement = 1E-08;
            tfcEditBox.Separator = ".";
            //twcEditBox
            twcEditBox.BackColor = System.Drawing.SystemColors.Window;
            twcEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            twcEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            twcEditBox.Complex = false;
            twcEditBox.ComplexSpaceSeparator = false;
            twcEditBox.ComplexUnitOnEnd = false;
            twcEditBox.CorrectValue = "";
            twcEditBox.DataType = EControlType.Length;
            resources.ApplyResources(twcEditBox, "twcEditbox");
            twcEditBox.Epsilon = 0;
            twcEditBox.InvalidCharacters = "";
            twcEditBox.MaxTokens = 0;
            twcEditBox.MinTokens = 0;
            twcEditBox.Name = "twcEditbox";
            twcEditBox.OnDisableAction = EOnDisable.Empty;
            twcEditBox.OriginalTextOnEnter = true;
            twcEditBox.RangeMax = 0;
            twcEditBox.RangeMin = 0;
            twcEditBox.RememberCorrect = true;
            twcEditBox.RoundingFractional = EFractialRound.EFR_1_128_Inch;
            twcEditBox.RoundingIncrement = 1E-08;
            twcEditBox.Separator = ".";
            //bfcEditBox
            bfcEditBox.BackColor = System.Drawing.SystemColors.Window;
            bfcEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            bfcEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            bfcEditBox.Complex = false;
            bfcEditBox.ComplexSpaceSeparator = false;
            bfcEditBox.ComplexUnitOnEnd = false;
            bfcEditBox.CorrectValue = "";
            bfcEditBox.DataType = EControlType.Length;
            resources.ApplyResources(bfcEditBox, "bfcEditBox");
            bfcEditBox.Epsilon = 0;
            bfcEditBox.InvalidCharacters = "";
            bfcEditBox.MaxTokens = 0;
            bfcEditBox.MinTokens = 0;
            bfcEditBox.Name = "bfcEditBox";
            bfcEditBox.OnDisableAction = EOnDisable.Empty;
            bfcEditBox.OriginalTextOnEnter = true;
            bfcEditBox.RangeMax = 0;
            bfcEditBox.RangeMin = 0;
            bfcEditBox.RememberCorrect = true;
            bfcEditBox.RoundingFractional = EFractialRound.EFR_1_128_Inch;
            bfcEditBox.RoundingIncrement = 1E-08;
            bfcEditBox.Separator = ".";
            //hcEditBox
            hcEditBox.BackColor = System.Drawing.SystemColors.Window;
            hcEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            hcEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            hcEditBox.Complex = false;
            hcEditBox.ComplexSpaceSeparator = false;
            hcEditBox.ComplexUnitOnEnd = false;
            hcEditBox.CorrectValue = "";
            hcEditBox.DataType = EControlType.Length;
            resources.ApplyResources(hcEditBox, "hcEditBox");
            hcEditBox.Epsilon = 0;
            hcEditBox.InvalidCharacters = "";
            hcEditBox.MaxTokens = 0;
            hcEditBox.MinTokens = 0;
            hcEditBox.Name = "hcEditBox";
            hcEditBox.OnDisableAction = EOnDisable.Empty;
            hcEditBox.OriginalTextOnEnter = true;
            hcEditBox.RangeMax = 0;
            hcEditBox.RangeMin = 0;
            hcEditBox.RememberCorrect = true;
            hcEditBox.RoundingFractional = EFractialRound.EFR_1_128_Inch;
            hcEditBox.RoundingIncrement = 1E-08;
            hcEditBox.Separator = ".";
            //RadiusLabel
            resources.ApplyResources(RadiusLabel, "RadiusLabel");
            RadiusLabel.Name = "RadiusLabel";
            //FlangeLabel
            resources.ApplyResources(FlangeLabel, "FlangeLabel");
            FlangeLabel.Name = "FlangeLabel";
            //WebLabel
            resources.ApplyResources(WebLabel, "WebLabel");
            WebLabel.Name = "WebLabel";
            //WidthLabel
            resources.ApplyResources(WidthLabel, "WidthLabel");
            WidthLabel.Name = "WidthLabel";
            //HeightLabel
            resources.ApplyResources(HeightLabel, "HeightLabel");
            HeightLabel.Name = "HeightLabel";
            //$this
            resources.ApplyResources(this, "$this");
            AutoScaleMode = AutoScaleMode.Font;
            Controls.Add(rcIndexLabel);
            Controls.Add(tfcIndexLabel);
            Controls.Add(twcIndexLabel);
            Controls.Add(bfcIndexLabel);
            Controls.Add(hcIndexLabel);
            Controls.Add(rcEditBox);
            Controls.Add(tfcEditBox);
            Controls.Add(twcEditBox);
            Controls.Add(bfcEditBox);
            Controls.Add(hcEditBox);
            Controls.Add(RadiusLabel);
            Controls.Add(FlangeLabel);
            Controls.Add(WebLabel);
            Controls.Add(WidthLabel);
            Controls.Add(HeightLabel);
            Name = "UsrCtrlDimensions";
            ResumeLayout(false);
            PerformLayout();
        }
        static UsrCtrlDimensions()
        {
        }
        #endregion

        public void SetParameters(REXExtension ext)
        {
            // Every other method casts ThisExtension to SteelConnectionExtension, so any other
            // extension type makes those calls throw InvalidCastException.
            ThisExtension = ext;

        }


        public void SetLayout()
        {
            LayoutHelper.Instance.ApplyLayout((SteelConnectionExtension)ThisExtension, this);
            // All five boxes share this one unit kind and scale factor 1, so they display the same
            // unit.
            REXUnits.EnumUnits eUnits = REXUnits.EnumUnits.Dimensions_ConnectionDim;
            dfm = ((SteelConnectionExtension)ThisExtension).DFM;
            dfm.AddUnitObject(hcEditBox, eUnits, 1);
            dfm.AddUnitObject(bfcEditBox, eUnits, 1);
            dfm.AddUnitObject(twcEditBox, eUnits, 1);
            dfm.AddUnitObject(tfcEditBox, eUnits, 1);
            dfm.AddUnitObject(rcEditBox, eUnits, 1);
            // Each box gets the same base minimum of 1E-12 through dfm.
            dfm.SetBaseMinValue(hcEditBox, true, 1E-12);
            dfm.SetBaseMinValue(bfcEditBox, true, 1E-12);
            dfm.SetBaseMinValue(twcEditBox, true, 1E-12);
            dfm.SetBaseMinValue(tfcEditBox, true, 1E-12);
            dfm.SetBaseMinValue(rcEditBox, true, 1E-12);
        }

        public void SetDialog()
        {
            connectionData = ((SteelConnectionExtension)ThisExtension).GetConnectionData();
            // Values are passed through dfm rather than written to the box text, so the unit
            // registered in SetLayout applies to what is shown.
            dfm.SetDataBase(hcEditBox, connectionData.Column.Dimens.h);
            dfm.SetDataBase(bfcEditBox, connectionData.Column.Dimens.b);
            dfm.SetDataBase(twcEditBox, connectionData.Column.Dimens.tw);
            dfm.SetDataBase(tfcEditBox, connectionData.Column.Dimens.tf);
            dfm.SetDataBase(rcEditBox, connectionData.Column.Dimens.r);
        }

        public void SetData()
        {
            connectionData = ((SteelConnectionExtension)ThisExtension).GetConnectionData();
            // Mirrors SetDialog field for field, reading each box back through dfm into the object
            // that GetConnectionData returns.
            connectionData.Column.Dimens.h = dfm.GetDataBase(hcEditBox);
            connectionData.Column.Dimens.b = dfm.GetDataBase(bfcEditBox);
            connectionData.Column.Dimens.tw = dfm.GetDataBase(twcEditBox);
            connectionData.Column.Dimens.tf = dfm.GetDataBase(tfcEditBox);
            connectionData.Column.Dimens.r = dfm.GetDataBase(rcEditBox);
        }
    }
}
