using Autodesk.REX.Controls;
namespace REX.DSteelConnComponents
{
    partial class UsrCtrlBolts
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        public System.Windows.Forms.GroupBox TittleGroupBox;
        public System.Windows.Forms.Label SpacingHLabel;
        public System.Windows.Forms.Label e2DistanceLabel;
        public System.Windows.Forms.Label e1DistanceLabel;
        public System.Windows.Forms.Label RowsLabel;
        public System.Windows.Forms.Label ColsLabel;
        public System.Windows.Forms.ComboBox DiameterComboBox;
        public System.Windows.Forms.ComboBox ClassComboBox;
        public System.Windows.Forms.Label DiameterLabel;
        public System.Windows.Forms.Label ClassLabel;
        public REX.Common.Engine.Controls.REXIndexLabel e2IndexLabel;
        public REX.Common.Engine.Controls.REXIndexLabel e1IndexLabel;
        public REX.Common.Engine.Controls.REXIndexLabel pIndexLabel;
        public REX.Common.Engine.Controls.REXIndexLabel p2IndexLabel;
        public System.Windows.Forms.Label SpacingVLabel;
        public System.Windows.Forms.Label wLabel;
        public System.Windows.Forms.Label kLabel;
        public REXEditBox pEditBox;
        public REXEditBox p2EditBox;
        public REXEditBox e2EditBox;
        public REXEditBox e1EditBox;
        public REXEditBox wEditBox;
        public REXEditBox kEditBox;
        public System.Windows.Forms.CheckBox CenterCheckBox;
        private System.Windows.Forms.Label label1;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(REX.DSteelConnComponents.UsrCtrlBolts));
            this.TittleGroupBox = new System.Windows.Forms.GroupBox();
            this.label1 = new System.Windows.Forms.Label();
            this.CenterCheckBox = new System.Windows.Forms.CheckBox();
            this.wLabel = new System.Windows.Forms.Label();
            this.kLabel = new System.Windows.Forms.Label();
            this.pEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.p2EditBox = new Autodesk.REX.Controls.REXEditBox();
            this.e2EditBox = new Autodesk.REX.Controls.REXEditBox();
            this.e1EditBox = new Autodesk.REX.Controls.REXEditBox();
            this.wEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.kEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.pIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.p2IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.SpacingVLabel = new System.Windows.Forms.Label();
            this.SpacingHLabel = new System.Windows.Forms.Label();
            this.e2DistanceLabel = new System.Windows.Forms.Label();
            this.e1DistanceLabel = new System.Windows.Forms.Label();
            this.RowsLabel = new System.Windows.Forms.Label();
            this.ColsLabel = new System.Windows.Forms.Label();
            this.DiameterComboBox = new System.Windows.Forms.ComboBox();
            this.ClassComboBox = new System.Windows.Forms.ComboBox();
            this.DiameterLabel = new System.Windows.Forms.Label();
            this.ClassLabel = new System.Windows.Forms.Label();
            this.e2IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.e1IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.TittleGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // TittleGroupBox
            // 
            this.TittleGroupBox.Controls.Add(this.label1);
            this.TittleGroupBox.Controls.Add(this.CenterCheckBox);
            this.TittleGroupBox.Controls.Add(this.wLabel);
            this.TittleGroupBox.Controls.Add(this.kLabel);
            this.TittleGroupBox.Controls.Add(this.pEditBox);
            this.TittleGroupBox.Controls.Add(this.p2EditBox);
            this.TittleGroupBox.Controls.Add(this.e2EditBox);
            this.TittleGroupBox.Controls.Add(this.e1EditBox);
            this.TittleGroupBox.Controls.Add(this.wEditBox);
            this.TittleGroupBox.Controls.Add(this.kEditBox);
            this.TittleGroupBox.Controls.Add(this.pIndexLabel);
            this.TittleGroupBox.Controls.Add(this.p2IndexLabel);
            this.TittleGroupBox.Controls.Add(this.SpacingVLabel);
            this.TittleGroupBox.Controls.Add(this.SpacingHLabel);
            this.TittleGroupBox.Controls.Add(this.e2DistanceLabel);
            this.TittleGroupBox.Controls.Add(this.e1DistanceLabel);
            this.TittleGroupBox.Controls.Add(this.RowsLabel);
            this.TittleGroupBox.Controls.Add(this.ColsLabel);
            this.TittleGroupBox.Controls.Add(this.DiameterComboBox);
            this.TittleGroupBox.Controls.Add(this.ClassComboBox);
            this.TittleGroupBox.Controls.Add(this.DiameterLabel);
            this.TittleGroupBox.Controls.Add(this.ClassLabel);
            this.TittleGroupBox.Controls.Add(this.e2IndexLabel);
            this.TittleGroupBox.Controls.Add(this.e1IndexLabel);
            resources.ApplyResources(this.TittleGroupBox, "TittleGroupBox");
            this.TittleGroupBox.Name = "TittleGroupBox";
            this.TittleGroupBox.TabStop = false;
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // CenterCheckBox
            // 
            resources.ApplyResources(this.CenterCheckBox, "CenterCheckBox");
            this.CenterCheckBox.Name = "CenterCheckBox";
            this.CenterCheckBox.UseVisualStyleBackColor = true;
            this.CenterCheckBox.CheckedChanged += new System.EventHandler(this.CenterCheckBox_CheckedChanged);
            // 
            // wLabel
            // 
            resources.ApplyResources(this.wLabel, "wLabel");
            this.wLabel.Name = "wLabel";
            // 
            // kLabel
            // 
            resources.ApplyResources(this.kLabel, "kLabel");
            this.kLabel.Name = "kLabel";
            // 
            // pEditBox
            // 
            this.pEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.pEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.pEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.pEditBox.Complex = false;
            this.pEditBox.ComplexSeparator = ",";
            this.pEditBox.ComplexSpaceSeparator = false;
            this.pEditBox.ComplexUnitOnEnd = false;
            this.pEditBox.CorrectValue = "";
            this.pEditBox.DataType = (Autodesk.REX.Controls.Common.EControlType)(3);
            this.pEditBox.Epsilon = 0;
            this.pEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.pEditBox, "pEditBox");
            this.pEditBox.MaxTokens = 0;
            this.pEditBox.MinTokens = 0;
            this.pEditBox.Name = "pEditBox";
            this.pEditBox.OnDisableAction = (Autodesk.REX.Controls.Common.EOnDisable)(0);
            this.pEditBox.OriginalTextOnEnter = true;
            this.pEditBox.RangeMax = 0;
            this.pEditBox.RangeMin = 0;
            this.pEditBox.RememberCorrect = true;
            this.pEditBox.RoundingFractional = (Autodesk.REX.Controls.Common.EFractialRound)(0);
            this.pEditBox.RoundingIncrement = 1E-08;
            this.pEditBox.Separator = ".";
            this.pEditBox.Leave += new System.EventHandler(this.pEditBox_Leave);
            // 
            // p2EditBox
            // 
            this.p2EditBox.BackColor = System.Drawing.SystemColors.Window;
            this.p2EditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.p2EditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.p2EditBox.Complex = false;
            this.p2EditBox.ComplexSeparator = ",";
            this.p2EditBox.ComplexSpaceSeparator = false;
            this.p2EditBox.ComplexUnitOnEnd = false;
            this.p2EditBox.CorrectValue = "";
            this.p2EditBox.DataType = (Autodesk.REX.Controls.Common.EControlType)(3);
            this.p2EditBox.Epsilon = 0;
            this.p2EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.p2EditBox, "p2EditBox");
            this.p2EditBox.MaxTokens = 0;
            this.p2EditBox.MinTokens = 0;
            this.p2EditBox.Name = "p2EditBox";
            this.p2EditBox.OnDisableAction = (Autodesk.REX.Controls.Common.EOnDisable)(0);
            this.p2EditBox.OriginalTextOnEnter = true;
            this.p2EditBox.RangeMax = 0;
            this.p2EditBox.RangeMin = 0;
            this.p2EditBox.RememberCorrect = true;
            this.p2EditBox.RoundingFractional = (Autodesk.REX.Controls.Common.EFractialRound)(0);
            this.p2EditBox.RoundingIncrement = 1E-08;
            this.p2EditBox.Separator = ".";
            // 
            // e2EditBox
            // 
            this.e2EditBox.BackColor = System.Drawing.SystemColors.Window;
            this.e2EditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.e2EditBox.Complex = false;
            this.e2EditBox.ComplexSeparator = ",";
            this.e2EditBox.ComplexSpaceSeparator = false;
            this.e2EditBox.ComplexUnitOnEnd = false;
            this.e2EditBox.CorrectValue = "";
            this.e2EditBox.DataType = (Autodesk.REX.Controls.Common.EControlType)(3);
            this.e2EditBox.Epsilon = 0;
            this.e2EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.e2EditBox, "e2EditBox");
            this.e2EditBox.MaxTokens = 0;
            this.e2EditBox.MinTokens = 0;
            this.e2EditBox.Name = "e2EditBox";
            this.e2EditBox.OnDisableAction = (Autodesk.REX.Controls.Common.EOnDisable)(0);
            this.e2EditBox.OriginalTextOnEnter = true;
            this.e2EditBox.RangeMax = 0;
            this.e2EditBox.RangeMin = 0;
            this.e2EditBox.RememberCorrect = true;
            this.e2EditBox.RoundingFractional = (Autodesk.REX.Controls.Common.EFractialRound)(0);
            this.e2EditBox.RoundingIncrement = 1E-08;
            this.e2EditBox.Separator = ".";
            // 
            // e1EditBox
            // 
            this.e1EditBox.BackColor = System.Drawing.SystemColors.Window;
            this.e1EditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.e1EditBox.Complex = false;
            this.e1EditBox.ComplexSeparator = ",";
            this.e1EditBox.ComplexSpaceSeparator = false;
            this.e1EditBox.ComplexUnitOnEnd = false;
            this.e1EditBox.CorrectValue = "";
            this.e1EditBox.DataType = (Autodesk.REX.Controls.Common.EControlType)(3);
            this.e1EditBox.Epsilon = 0;
            this.e1EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.e1EditBox, "e1EditBox");
            this.e1EditBox.MaxTokens = 0;
            this.e1EditBox.MinTokens = 0;
            this.e1EditBox.Name = "e1EditBox";
            this.e1EditBox.OnDisableAction = (Autodesk.REX.Controls.Common.EOnDisable)(0);
            this.e1EditBox.OriginalTextOnEnter = true;
            this.e1EditBox.RangeMax = 0;
            this.e1EditBox.RangeMin = 0;
            this.e1EditBox.RememberCorrect = true;
            this.e1EditBox.RoundingFractional = (Autodesk.REX.Controls.Common.EFractialRound)(0);
            this.e1EditBox.RoundingIncrement = 1E-08;
            this.e1EditBox.Separator = ".";
            // 
            // wEditBox
            // 
            this.wEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.wEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.wEditBox.Complex = false;
            this.wEditBox.ComplexSeparator = ",";
            this.wEditBox.ComplexSpaceSeparator = false;
            this.wEditBox.ComplexUnitOnEnd = false;
            this.wEditBox.CorrectValue = "";
            this.wEditBox.DataType = (Autodesk.REX.Controls.Common.EControlType)(3);
            this.wEditBox.Epsilon = 0;
            this.wEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.wEditBox, "wEditBox");
            this.wEditBox.MaxTokens = 0;
            this.wEditBox.MinTokens = 0;
            this.wEditBox.Name = "wEditBox";
            this.wEditBox.OnDisableAction = (Autodesk.REX.Controls.Common.EOnDisable)(0);
            this.wEditBox.OriginalTextOnEnter = true;
            this.wEditBox.RangeMax = 0;
            this.wEditBox.RangeMin = 0;
            this.wEditBox.RememberCorrect = true;
            this.wEditBox.RoundingFractional = (Autodesk.REX.Controls.Common.EFractialRound)(0);
            this.wEditBox.RoundingIncrement = 1E-08;
            this.wEditBox.Separator = ".";
            this.wEditBox.Leave += new System.EventHandler(this.wEditBox_Leave);
            // 
            // kEditBox
            // 
            this.kEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.kEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.kEditBox.Complex = false;
            this.kEditBox.ComplexSeparator = ",";
            this.kEditBox.ComplexSpaceSeparator = false;
            this.kEditBox.ComplexUnitOnEnd = false;
            this.kEditBox.CorrectValue = "";
            this.kEditBox.DataType = (Autodesk.REX.Controls.Common.EControlType)(3);
            this.kEditBox.Epsilon = 0;
            this.kEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.kEditBox, "kEditBox");
            this.kEditBox.MaxTokens = 0;
            this.kEditBox.MinTokens = 0;
            this.kEditBox.Name = "kEditBox";
            this.kEditBox.OnDisableAction = (Autodesk.REX.Controls.Common.EOnDisable)(0);
            this.kEditBox.OriginalTextOnEnter = true;
            this.kEditBox.RangeMax = 0;
            this.kEditBox.RangeMin = 0;
            this.kEditBox.RememberCorrect = true;
            this.kEditBox.RoundingFractional = (Autodesk.REX.Controls.Common.EFractialRound)(0);
            this.kEditBox.RoundingIncrement = 1E-08;
            this.kEditBox.Separator = ".";
            this.kEditBox.Leave += new System.EventHandler(this.kEditBox_Leave);
            // 
            // pIndexLabel
            // 
            this.pIndexLabel.IndexCoeff = 0.9;
            this.pIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.pIndexLabel, "pIndexLabel");
            this.pIndexLabel.Name = "pIndexLabel";
            // 
            // p2IndexLabel
            // 
            this.p2IndexLabel.IndexCoeff = 0.9;
            this.p2IndexLabel.LeftAlign = false;
            resources.ApplyResources(this.p2IndexLabel, "p2IndexLabel");
            this.p2IndexLabel.Name = "p2IndexLabel";
            // 
            // SpacingVLabel
            // 
            resources.ApplyResources(this.SpacingVLabel, "SpacingVLabel");
            this.SpacingVLabel.Name = "SpacingVLabel";
            // 
            // SpacingHLabel
            // 
            resources.ApplyResources(this.SpacingHLabel, "SpacingHLabel");
            this.SpacingHLabel.Name = "SpacingHLabel";
            // 
            // e2DistanceLabel
            // 
            resources.ApplyResources(this.e2DistanceLabel, "e2DistanceLabel");
            this.e2DistanceLabel.Name = "e2DistanceLabel";
            // 
            // e1DistanceLabel
            // 
            resources.ApplyResources(this.e1DistanceLabel, "e1DistanceLabel");
            this.e1DistanceLabel.Name = "e1DistanceLabel";
            // 
            // RowsLabel
            // 
            resources.ApplyResources(this.RowsLabel, "RowsLabel");
            this.RowsLabel.Name = "RowsLabel";
            // 
            // ColsLabel
            // 
            resources.ApplyResources(this.ColsLabel, "ColsLabel");
            this.ColsLabel.Name = "ColsLabel";
            // 
            // DiameterComboBox
            // 
            this.DiameterComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.DiameterComboBox, "DiameterComboBox");
            this.DiameterComboBox.Name = "DiameterComboBox";
            // 
            // ClassComboBox
            // 
            this.ClassComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.ClassComboBox, "ClassComboBox");
            this.ClassComboBox.Name = "ClassComboBox";
            // 
            // DiameterLabel
            // 
            resources.ApplyResources(this.DiameterLabel, "DiameterLabel");
            this.DiameterLabel.Name = "DiameterLabel";
            // 
            // ClassLabel
            // 
            resources.ApplyResources(this.ClassLabel, "ClassLabel");
            this.ClassLabel.Name = "ClassLabel";
            // 
            // e2IndexLabel
            // 
            this.e2IndexLabel.IndexCoeff = 0.9;
            this.e2IndexLabel.LeftAlign = false;
            resources.ApplyResources(this.e2IndexLabel, "e2IndexLabel");
            this.e2IndexLabel.Name = "e2IndexLabel";
            // 
            // e1IndexLabel
            // 
            this.e1IndexLabel.IndexCoeff = 0.9;
            this.e1IndexLabel.LeftAlign = false;
            resources.ApplyResources(this.e1IndexLabel, "e1IndexLabel");
            this.e1IndexLabel.Name = "e1IndexLabel";
            // 
            // UsrCtrlBolts
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.TittleGroupBox);
            this.Name = "UsrCtrlBolts";
            this.VisibleChanged += new System.EventHandler(this.UsrCtrlBolts_VisibleChanged);
            this.TittleGroupBox.ResumeLayout(false);
            this.TittleGroupBox.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
