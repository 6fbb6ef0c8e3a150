namespace REX.DSteelConnTubeTruss.Resources.Dialogs
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Drawing.Drawing2D;
    using System.Windows.Forms;
    using REX.Common.Engine.Controls;
    using Autodesk.REX.Controls;
    using Autodesk.REX.Controls.Common;
    using static REX.Common.REXUnits;
    using REX.DSteelConnTubeTruss.Resources.Strings;
    using REX.DSteelConnTubeTruss.Resources.Other;

    public partial class UsrCtrlPlate : REX.Common.REXExtensionControl
    {
        //--- Nested types ---
        public enum Types { HPlate, VPlate }

        //--- Private fields ---
        private IContainer   components;        
        private REXEditBox    bpEditBox;
        private REXEditBox    lpEditBox;
        private REXEditBox    tpEditBox;
        private ComboBox      MaterialComboBox;
        private Label         HeightLabel;
        private Label         LengthLabel;
        private Label         ThickLabel;
        private Label         MaterialLabel;
        private REXIndexLabel bpIndexLabel;
        private REXIndexLabel lpIndexLabel;
        private REXIndexLabel tpIndexLabel;
        
        private Data      sData;
        private Data.Plate   plate;
    
        private REX.Common.REXDFM dfm;

        private Types plateType;

        public UsrCtrlPlate()
        {
            InitializeComponent();
        }

        static UsrCtrlPlate()
        {
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(UsrCtrlPlate));
            this.bpEditBox = new REXEditBox();
            this.lpEditBox = new REXEditBox();
            this.tpEditBox = new REXEditBox();
            this.MaterialComboBox = new ComboBox();
            this.HeightLabel = new Label();
            this.LengthLabel = new Label();
            this.ThickLabel = new Label();
            this.MaterialLabel = new Label();
            this.bpIndexLabel = new REXIndexLabel();
            this.lpIndexLabel = new REXIndexLabel();
            this.tpIndexLabel = new REXIndexLabel();
            this.SuspendLayout();
            // 
            // bpEditBox
            // 
            this.bpEditBox.BackColor = SystemColors.Window;
            this.bpEditBox.ColorBackgroundDisabled = Color.LightGray;
            this.bpEditBox.ColorBackgroundStandard = SystemColors.Control;
            this.bpEditBox.Complex = false;
            this.bpEditBox.ComplexSeparator = ",";
            this.bpEditBox.ComplexSpaceSeparator = false;
            this.bpEditBox.ComplexUnitOnEnd = false;
            this.bpEditBox.CorrectValue = "";
            this.bpEditBox.DataType = EControlType.Double;
            this.bpEditBox.Epsilon = 0D;
            this.bpEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.bpEditBox, "bpEditBox");
            this.bpEditBox.MaxTokens = 0;
            this.bpEditBox.MinTokens = 0;
            this.bpEditBox.Name = "bpEditBox";
            this.bpEditBox.OnDisableAction = EOnDisable.ObReadOnly;
            this.bpEditBox.OriginalTextOnEnter = true;
            this.bpEditBox.RangeMax = 0D;
            this.bpEditBox.RangeMin = 0D;
            this.bpEditBox.RememberCorrect = true;
            this.bpEditBox.RoundingFractional = EFractialRound.None;
            this.bpEditBox.RoundingIncrement = 1E-08;
            this.bpEditBox.Separator = ".";
            // 
            // lpEditBox
            // 
            this.lpEditBox.BackColor = SystemColors.Window;
            this.lpEditBox.ColorBackgroundDisabled = Color.LightGray;
            this.lpEditBox.ColorBackgroundStandard = SystemColors.Control;
            this.lpEditBox.Complex = false;
            this.lpEditBox.ComplexSeparator = ",";
            this.lpEditBox.ComplexSpaceSeparator = false;
            this.lpEditBox.ComplexUnitOnEnd = false;
            this.lpEditBox.CorrectValue = "";
            this.lpEditBox.DataType = EControlType.Double;
            this.lpEditBox.Epsilon = 0D;
            this.lpEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.lpEditBox, "lpEditBox");
            this.lpEditBox.MaxTokens = 0;
            this.lpEditBox.MinTokens = 0;
            this.lpEditBox.Name = "lpEditBox";
            this.lpEditBox.OnDisableAction = EOnDisable.ObReadOnly;
            this.lpEditBox.OriginalTextOnEnter = true;
            this.lpEditBox.RangeMax = 0D;
            this.lpEditBox.RangeMin = 0D;
            this.lpEditBox.RememberCorrect = true;
            this.lpEditBox.RoundingFractional = EFractialRound.None;
            this.lpEditBox.RoundingIncrement = 1E-08;
            this.lpEditBox.Separator = ".";
            // 
            // tpEditBox
            // 
            this.tpEditBox.BackColor = SystemColors.Window;
            this.tpEditBox.ColorBackgroundDisabled = Color.LightGray;
            this.tpEditBox.ColorBackgroundStandard = SystemColors.Control;
            this.tpEditBox.Complex = false;
            this.tpEditBox.ComplexSeparator = ",";
            this.tpEditBox.ComplexSpaceSeparator = false;
            this.tpEditBox.ComplexUnitOnEnd = false;
            this.tpEditBox.CorrectValue = "";
            this.tpEditBox.DataType = EControlType.Double;
            this.tpEditBox.Epsilon = 0D;
            this.tpEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.tpEditBox, "tpEditBox");
            this.tpEditBox.MaxTokens = 0;
            this.tpEditBox.MinTokens = 0;
            this.tpEditBox.Name = "tpEditBox";
            this.tpEditBox.OnDisableAction = EOnDisable.ObReadOnly;
            this.tpEditBox.OriginalTextOnEnter = true;
            this.tpEditBox.RangeMax = 0D;
            this.tpEditBox.RangeMin = 0D;
            this.tpEditBox.RememberCorrect = true;
            this.tpEditBox.RoundingFractional = EFractialRound.None;
            this.tpEditBox.RoundingIncrement = 1E-08;
            this.tpEditBox.Separator = ".";
            // 
            // MaterialComboBox
            // 
            this.MaterialComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.MaterialComboBox, "MaterialComboBox");
            this.MaterialComboBox.Name = "MaterialComboBox";
            // 
            // HeightLabel
            // 
            resources.ApplyResources(this.HeightLabel, "HeightLabel");
            this.HeightLabel.Name = "HeightLabel";
            // 
            // LengthLabel
            // 
            resources.ApplyResources(this.LengthLabel, "LengthLabel");
            this.LengthLabel.Name = "LengthLabel";
            // 
            // ThickLabel
            // 
            resources.ApplyResources(this.ThickLabel, "ThickLabel");
            this.ThickLabel.Name = "ThickLabel";
            // 
            // MaterialLabel
            // 
            resources.ApplyResources(this.MaterialLabel, "MaterialLabel");
            this.MaterialLabel.Name = "MaterialLabel";
            // 
            // bpIndexLabel
            // 
            this.bpIndexLabel.IndexCoeff = 0.9;
            this.bpIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.bpIndexLabel, "bpIndexLabel");
            this.bpIndexLabel.Name = "bpIndexLabel";
            // 
            // lpIndexLabel
            // 
            this.lpIndexLabel.IndexCoeff = 0.9;
            this.lpIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.lpIndexLabel, "lpIndexLabel");
            this.lpIndexLabel.Name = "lpIndexLabel";
            // 
            // tpIndexLabel
            // 
            this.tpIndexLabel.IndexCoeff = 0.9;
            this.tpIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.tpIndexLabel, "tpIndexLabel");
            this.tpIndexLabel.Name = "tpIndexLabel";
            // 
            // UsrCtrlPlate
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.tpIndexLabel);
            this.Controls.Add(this.lpIndexLabel);
            this.Controls.Add(this.bpIndexLabel);
            this.Controls.Add(this.MaterialLabel);
            this.Controls.Add(this.ThickLabel);
            this.Controls.Add(this.LengthLabel);
            this.Controls.Add(this.HeightLabel);
            this.Controls.Add(this.MaterialComboBox);
            this.Controls.Add(this.tpEditBox);
            this.Controls.Add(this.lpEditBox);
            this.Controls.Add(this.bpEditBox);
            this.Name = "UsrCtrlPlate";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
