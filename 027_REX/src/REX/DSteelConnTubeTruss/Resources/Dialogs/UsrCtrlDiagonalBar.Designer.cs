namespace REX.DSteelConnTubeTruss.Resources.Dialogs
{
    partial class UsrCtrlDiagonalBar
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlDiagonalBar));
            this.alphaIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.alphaEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.gEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.bEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.gIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.bIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.SuspendLayout();
            // 
            // alphaIndexLabel
            // 
            this.alphaIndexLabel.IndexCoeff = 0.9;
            this.alphaIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.alphaIndexLabel, "alphaIndexLabel");
            this.alphaIndexLabel.Name = "alphaIndexLabel";
            // 
            // alphaEditBox
            // 
            this.alphaEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.alphaEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.alphaEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.alphaEditBox.Complex = false;
            this.alphaEditBox.ComplexSeparator = ",";
            this.alphaEditBox.ComplexSpaceSeparator = false;
            this.alphaEditBox.ComplexUnitOnEnd = false;
            this.alphaEditBox.CorrectValue = "";
            this.alphaEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.alphaEditBox.Epsilon = 0D;
            this.alphaEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.alphaEditBox, "alphaEditBox");
            this.alphaEditBox.MaxTokens = 0;
            this.alphaEditBox.MinTokens = 0;
            this.alphaEditBox.Name = "alphaEditBox";
            this.alphaEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SetOriginalData;
            this.alphaEditBox.OriginalTextOnEnter = true;
            this.alphaEditBox.RangeMax = 0D;
            this.alphaEditBox.RangeMin = 0D;
            this.alphaEditBox.RememberCorrect = true;
            this.alphaEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Standard;
            this.alphaEditBox.RoundingIncrement = 1E-08;
            this.alphaEditBox.Separator = ".";
            this.alphaEditBox.Leave += new System.EventHandler(this.alpha_LostFocus);
            // 
            // gEditBox
            // 
            this.gEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.gEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.gEditBox.Complex = false;
            this.gEditBox.ComplexSeparator = ",";
            this.gEditBox.ComplexSpaceSeparator = false;
            this.gEditBox.ComplexUnitOnEnd = false;
            this.gEditBox.CorrectValue = "";
            this.gEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.gEditBox.Epsilon = 0D;
            this.gEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.gEditBox, "gEditBox");
            this.gEditBox.MaxTokens = 0;
            this.gEditBox.MinTokens = 0;
            this.gEditBox.Name = "gEditBox";
            this.gEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SetOriginalData;
            this.gEditBox.OriginalTextOnEnter = true;
            this.gEditBox.RangeMax = 0D;
            this.gEditBox.RangeMin = 0D;
            this.gEditBox.RememberCorrect = true;
            this.gEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Standard;
            this.gEditBox.RoundingIncrement = 1E-08;
            this.gEditBox.Separator = ".";
            this.gEditBox.Leave += new System.EventHandler(this.g_LostFocus);
            // 
            // bEditBox
            // 
            this.bEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.bEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.bEditBox.Complex = false;
            this.bEditBox.ComplexSeparator = ",";
            this.bEditBox.ComplexSpaceSeparator = false;
            this.bEditBox.ComplexUnitOnEnd = false;
            this.bEditBox.CorrectValue = "";
            this.bEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.bEditBox.Epsilon = 0D;
            this.bEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.bEditBox, "bEditBox");
            this.bEditBox.MaxTokens = 0;
            this.bEditBox.MinTokens = 0;
            this.bEditBox.Name = "bEditBox";
            this.bEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SetOriginalData;
            this.bEditBox.OriginalTextOnEnter = true;
            this.bEditBox.RangeMax = 0D;
            this.bEditBox.RangeMin = 0D;
            this.bEditBox.RememberCorrect = true;
            this.bEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Standard;
            this.bEditBox.RoundingIncrement = 1E-08;
            this.bEditBox.Separator = ".";
            // 
            // gIndexLabel
            // 
            this.gIndexLabel.IndexCoeff = 0.9;
            this.gIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.gIndexLabel, "gIndexLabel");
            this.gIndexLabel.Name = "gIndexLabel";
            // 
            // bIndexLabel
            // 
            this.bIndexLabel.IndexCoeff = 0.9;
            this.bIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.bIndexLabel, "bIndexLabel");
            this.bIndexLabel.Name = "bIndexLabel";
            // 
            // UsrCtrlDiagonalBar
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.gIndexLabel);
            this.Controls.Add(this.alphaIndexLabel);
            this.Controls.Add(this.alphaEditBox);
            this.Controls.Add(this.gEditBox);
            this.Controls.Add(this.bEditBox);
            this.Controls.Add(this.bIndexLabel);
            this.Name = "UsrCtrlDiagonalBar";
            this.Controls.SetChildIndex(this.bIndexLabel, 0);
            this.Controls.SetChildIndex(this.bEditBox, 0);
            this.Controls.SetChildIndex(this.gEditBox, 0);
            this.Controls.SetChildIndex(this.alphaEditBox, 0);
            this.Controls.SetChildIndex(this.alphaIndexLabel, 0);
            this.Controls.SetChildIndex(this.gIndexLabel, 0);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private REX.Common.Engine.Controls.REXIndexLabel alphaIndexLabel;
        private Autodesk.REX.Controls.REXEditBox alphaEditBox;
        private Autodesk.REX.Controls.REXEditBox gEditBox;
        private Autodesk.REX.Controls.REXEditBox bEditBox;
        private REX.Common.Engine.Controls.REXIndexLabel gIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel bIndexLabel;
    }
}
