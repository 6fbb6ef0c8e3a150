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

    public partial class UsrCtrlWelds : REX.Common.REXExtensionControl
    {
        //--- Private fields ---
        private IContainer components;
        private REXPictureBox pictureBox;
        private GroupBox WeldsGroupBox;
        private REXEditBox a3EditBox;
        private Label label3;
        private REXEditBox a2EditBox;
        private Label label2;
        private Label DiagonalLeftLabel;
        private REXEditBox a1EditBox;
        private REXIndexLabel a1IndexLabel;
        private REXIndexLabel a3IndexLabel;
        private REXIndexLabel a2IndexLabel;

        //--------------
        Data sData;
        REX.Common.REXDFM dfm;

        public UsrCtrlWelds(REX.Common.REXExtension Ext)
            : base(Ext)
        {
            InitializeComponent();
        }

        static UsrCtrlWelds()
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
            ComponentResourceManager resources = new ComponentResourceManager(typeof(UsrCtrlWelds));
            this.pictureBox = new REXPictureBox();
            this.WeldsGroupBox = new GroupBox();
            this.a3IndexLabel = new REXIndexLabel();
            this.a2IndexLabel = new REXIndexLabel();
            this.a1IndexLabel = new REXIndexLabel();
            this.a3EditBox = new REXEditBox();
            this.label3 = new Label();
            this.a2EditBox = new REXEditBox();
            this.label2 = new Label();
            this.DiagonalLeftLabel = new Label();
            this.a1EditBox = new REXEditBox();
            ((ISupportInitialize)(this.pictureBox)).BeginInit();
            this.WeldsGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // pictureBox
            // 
            this.pictureBox.BackColor = Color.White;
            this.pictureBox.BorderStyle = BorderStyle.FixedSingle;
            resources.ApplyResources(this.pictureBox, "pictureBox");
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.TabStop = false;
            // 
            // WeldsGroupBox
            // 
            this.WeldsGroupBox.Controls.Add(this.a3IndexLabel);
            this.WeldsGroupBox.Controls.Add(this.a2IndexLabel);
            this.WeldsGroupBox.Controls.Add(this.a1IndexLabel);
            this.WeldsGroupBox.Controls.Add(this.a3EditBox);
            this.WeldsGroupBox.Controls.Add(this.label3);
            this.WeldsGroupBox.Controls.Add(this.a2EditBox);
            this.WeldsGroupBox.Controls.Add(this.label2);
            this.WeldsGroupBox.Controls.Add(this.DiagonalLeftLabel);
            this.WeldsGroupBox.Controls.Add(this.a1EditBox);
            resources.ApplyResources(this.WeldsGroupBox, "WeldsGroupBox");
            this.WeldsGroupBox.Name = "WeldsGroupBox";
            this.WeldsGroupBox.TabStop = false;
            // 
            // a3IndexLabel
            // 
            this.a3IndexLabel.IndexCoeff = 0.9;
            this.a3IndexLabel.LeftAlign = false;
            resources.ApplyResources(this.a3IndexLabel, "a3IndexLabel");
            this.a3IndexLabel.Name = "a3IndexLabel";
            // 
            // a2IndexLabel
            // 
            this.a2IndexLabel.IndexCoeff = 0.9;
            this.a2IndexLabel.LeftAlign = false;
            resources.ApplyResources(this.a2IndexLabel, "a2IndexLabel");
            this.a2IndexLabel.Name = "a2IndexLabel";
            // 
            // a1IndexLabel
            // 
            this.a1IndexLabel.IndexCoeff = 0.9;
            this.a1IndexLabel.LeftAlign = false;
            resources.ApplyResources(this.a1IndexLabel, "a1IndexLabel");
            this.a1IndexLabel.Name = "a1IndexLabel";
            // 
            // a3EditBox
            // 
            this.a3EditBox.BackColor = SystemColors.Window;
            this.a3EditBox.ColorBackgroundDisabled = Color.LightGray;
            this.a3EditBox.Complex = false;
            this.a3EditBox.ComplexSpaceSeparator = false;
            this.a3EditBox.ComplexUnitOnEnd = false;
            this.a3EditBox.CorrectValue = "";
            this.a3EditBox.DataType = EControlType.Double;
            this.a3EditBox.Epsilon = 0D;
            this.a3EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.a3EditBox, "a3EditBox");
            this.a3EditBox.MaxTokens = 0;
            this.a3EditBox.MinTokens = 0;
            this.a3EditBox.Name = "a3EditBox";
            this.a3EditBox.OnDisableAction = EOnDisable.ObReadOnly;
            this.a3EditBox.OriginalTextOnEnter = true;
            this.a3EditBox.RangeMax = 0D;
            this.a3EditBox.RangeMin = 0D;
            this.a3EditBox.RememberCorrect = true;
            this.a3EditBox.RoundingFractional = EFractialRound.None;
            this.a3EditBox.RoundingIncrement = 1E-08;
            this.a3EditBox.Separator = ".";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // a2EditBox
            // 
            this.a2EditBox.BackColor = SystemColors.Window;
            this.a2EditBox.ColorBackgroundDisabled = Color.LightGray;
            this.a2EditBox.Complex = false;
            this.a2EditBox.ComplexSpaceSeparator = false;
            this.a2EditBox.ComplexUnitOnEnd = false;
            this.a2EditBox.CorrectValue = "";
            this.a2EditBox.DataType = EControlType.Double;
            this.a2EditBox.Epsilon = 0D;
            this.a2EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.a2EditBox, "a2EditBox");
            this.a2EditBox.MaxTokens = 0;
            this.a2EditBox.MinTokens = 0;
            this.a2EditBox.Name = "a2EditBox";
            this.a2EditBox.OnDisableAction = EOnDisable.ObReadOnly;
            this.a2EditBox.OriginalTextOnEnter = true;
            this.a2EditBox.RangeMax = 0D;
            this.a2EditBox.RangeMin = 0D;
            this.a2EditBox.RememberCorrect = true;
            this.a2EditBox.RoundingFractional = EFractialRound.None;
            this.a2EditBox.RoundingIncrement = 1E-08;
            this.a2EditBox.Separator = ".";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // DiagonalLeftLabel
            // 
            resources.ApplyResources(this.DiagonalLeftLabel, "DiagonalLeftLabel");
            this.DiagonalLeftLabel.Name = "DiagonalLeftLabel";
            // 
            // a1EditBox
            // 
            this.a1EditBox.BackColor = SystemColors.Window;
            this.a1EditBox.ColorBackgroundDisabled = Color.LightGray;
            this.a1EditBox.Complex = false;
            this.a1EditBox.ComplexSpaceSeparator = false;
            this.a1EditBox.ComplexUnitOnEnd = false;
            this.a1EditBox.CorrectValue = "";
            this.a1EditBox.DataType = EControlType.Double;
            this.a1EditBox.Epsilon = 0D;
            this.a1EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.a1EditBox, "a1EditBox");
            this.a1EditBox.MaxTokens = 0;
            this.a1EditBox.MinTokens = 0;
            this.a1EditBox.Name = "a1EditBox";
            this.a1EditBox.OnDisableAction = EOnDisable.ObReadOnly;
            this.a1EditBox.OriginalTextOnEnter = true;
            this.a1EditBox.RangeMax = 0D;
            this.a1EditBox.RangeMin = 0D;
            this.a1EditBox.RememberCorrect = true;
            this.a1EditBox.RoundingFractional = EFractialRound.None;
            this.a1EditBox.RoundingIncrement = 1E-08;
            this.a1EditBox.Separator = ".";
            // 
            // UsrCtrlWelds
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.WeldsGroupBox);
            this.Controls.Add(this.pictureBox);
            this.Name = "UsrCtrlWelds";
            ((ISupportInitialize)(this.pictureBox)).EndInit();
            this.WeldsGroupBox.ResumeLayout(false);
            this.WeldsGroupBox.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
