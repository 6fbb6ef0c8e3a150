/*
 * A WinForms panel for editing the chamfer sizes of stiffeners and ribs and the rib chamfer shape,
 * with a picture alongside. InitializeComponent builds the controls. InitializeControl_Common
 * attaches the three chamfer edits to the extension's DFM unit handling. SetDialog_Common copies
 * the values from StiffenerDetails into the controls, and SetData_Common copies them back. After
 * each dialog load, UpdateEnabledStates enables or hides each edit from the bracket and stiffener
 * settings in ThisData.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.Revit.UI;
using Autodesk.Revit.DB;
using REX.Common;
using REX.Common.Revit;
using static REX.Common.REXUnits;
using REX.Common.Steel.Connections;
using ExtensionControls;
using M = Autodesk.REX.Controls.Common;

namespace SteelConnectionStiffeners
{
    internal class StiffenerDetailsControl : ExtensionControlBase
    {
        /// <summary>
        /// Holds the image list so Dispose can release it along with the control.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private Autodesk.REX.Controls.REXPictureBox pictureBox;
        private System.Windows.Forms.ImageList addWebStiffTypeImageList;
        private System.Windows.Forms.CheckBox verColStiffCheck;
        private System.Windows.Forms.Label verColStiffUpThickLabel;
        private System.Windows.Forms.Label verColStiffUpThickLabel2;
        private System.Windows.Forms.Label verColStiffUpThickLabel3;
        private Autodesk.REX.Controls.REXEditBox verColStiffUpThickEdit;
        private System.Windows.Forms.Label verColStiffDownThickLabel;
        private System.Windows.Forms.Label verColStiffDownThickLabel2;
        private System.Windows.Forms.Label verColStiffDownThickLabel3;
        private Autodesk.REX.Controls.REXEditBox verColStiffDownThickEdit;
        private REX.Common.Engine.Controls.REXIndexLabel bsIndexLabel;
        private Autodesk.REX.Controls.REXEditBox bsEdit;
        private System.Windows.Forms.Label bsTextLabel;
        private System.Windows.Forms.GroupBox stiffenerGroup;
        private System.Windows.Forms.GroupBox ribGroup;
        private System.Windows.Forms.GroupBox chamfTypeGroup;
        private System.Windows.Forms.RadioButton roundRadio;
        private System.Windows.Forms.RadioButton straightRadio;
        private REX.Common.Engine.Controls.REXIndexLabel bbrIndexLabel;
        private Autodesk.REX.Controls.REXEditBox bbrEdit;
        private System.Windows.Forms.Label bbrTextLabel;
        private REX.Common.Engine.Controls.REXIndexLabel bcrIndexLabel;
        private Autodesk.REX.Controls.REXEditBox bcrEdit;
        private System.Windows.Forms.Label bcrTextLabel;

        public StiffenerDetailsControl(REX.Common.REXExtension Ext)
            : base(Ext)
        {
            // Runs before base.InitializeControl so every control field exists before the base
            // initialization runs.
            InitializeComponent();
            base.InitializeControl();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Layout, text and positions come from the resource file. Layout stays suspended on the
        /// form and its three groups until every child has been added.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StiffenerDetailsControl));
            this.addWebStiffTypeImageList = new System.Windows.Forms.ImageList(this.components);
            this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
            this.verColStiffCheck = new System.Windows.Forms.CheckBox();
            this.verColStiffUpThickLabel = new System.Windows.Forms.Label();
            this.verColStiffUpThickLabel2 = new System.Windows.Forms.Label();
            this.verColStiffUpThickLabel3 = new System.Windows.Forms.Label();
            this.verColStiffUpThickEdit = new Autodesk.REX.Controls.REXEditBox();
            this.verColStiffDownThickLabel = new System.Windows.Forms.Label();
            this.verColStiffDownThickLabel2 = new System.Windows.Forms.Label();
            this.verColStiffDownThickLabel3 = new System.Windows.Forms.Label();
            this.verColStiffDownThickEdit = new Autodesk.REX.Controls.REXEditBox();
            this.bsIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.bsEdit = new Autodesk.REX.Controls.REXEditBox();
            this.bsTextLabel = new System.Windows.Forms.Label();
            this.stiffenerGroup = new System.Windows.Forms.GroupBox();
            this.ribGroup = new System.Windows.Forms.GroupBox();
            this.chamfTypeGroup = new System.Windows.Forms.GroupBox();
            this.roundRadio = new System.Windows.Forms.RadioButton();
            this.straightRadio = new System.Windows.Forms.RadioButton();
            this.bbrIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.bbrEdit = new Autodesk.REX.Controls.REXEditBox();
            this.bbrTextLabel = new System.Windows.Forms.Label();
            this.bcrIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.bcrEdit = new Autodesk.REX.Controls.REXEditBox();
            this.bcrTextLabel = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.stiffenerGroup.SuspendLayout();
            this.ribGroup.SuspendLayout();
            this.chamfTypeGroup.SuspendLayout();
            this.SuspendLayout();
            // 
            // addWebStiffTypeImageList
            // 
            this.addWebStiffTypeImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
            resources.ApplyResources(this.addWebStiffTypeImageList, "addWebStiffTypeImageList");
            this.addWebStiffTypeImageList.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // pictureBox
            // 
            this.pictureBox.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.pictureBox, "pictureBox");
            this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBox.InitialImage = null;
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.TabStop = false;
            // 
            // verColStiffCheck
            // 
            resources.ApplyResources(this.verColStiffCheck, "verColStiffCheck");
            this.verColStiffCheck.Name = "verColStiffCheck";
            // 
            // verColStiffUpThickLabel
            // 
            resources.ApplyResources(this.verColStiffUpThickLabel, "verColStiffUpThickLabel");
            this.verColStiffUpThickLabel.Name = "verColStiffUpThickLabel";
            // 
            // verColStiffUpThickLabel2
            // 
            resources.ApplyResources(this.verColStiffUpThickLabel2, "verColStiffUpThickLabel2");
            this.verColStiffUpThickLabel2.Name = "verColStiffUpThickLabel2";
            // 
            // verColStiffUpThickLabel3
            // 
            resources.ApplyResources(this.verColStiffUpThickLabel3, "verColStiffUpThickLabel3");
            this.verColStiffUpThickLabel3.Name = "verColStiffUpThickLabel3";
            // 
            // verColStiffUpThickEdit
            // 
            this.verColStiffUpThickEdit.BackColor = System.Drawing.Color.LightCoral;
            this.verColStiffUpThickEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.verColStiffUpThickEdit.Complex = false;
            this.verColStiffUpThickEdit.ComplexSeparator = "\u00A0";
            this.verColStiffUpThickEdit.ComplexSpaceSeparator = false;
            this.verColStiffUpThickEdit.ComplexUnitOnEnd = false;
            this.verColStiffUpThickEdit.CorrectValue = "";
            this.verColStiffUpThickEdit.DataType = M.EControlType.Double;
            this.verColStiffUpThickEdit.Epsilon = 0D;
            this.verColStiffUpThickEdit.InvalidCharacters = "";
            resources.ApplyResources(this.verColStiffUpThickEdit, "verColStiffUpThickEdit");
            this.verColStiffUpThickEdit.MaxTokens = 0;
            this.verColStiffUpThickEdit.MinTokens = 0;
            this.verColStiffUpThickEdit.Name = "verColStiffUpThickEdit";
            this.verColStiffUpThickEdit.OnDisableAction = M.EOnDisable.Disable;
            this.verColStiffUpThickEdit.OriginalTextOnEnter = true;
            this.verColStiffUpThickEdit.RangeMax = 0D;
            this.verColStiffUpThickEdit.RangeMin = 0D;
            this.verColStiffUpThickEdit.RememberCorrect = true;
            this.verColStiffUpThickEdit.RoundingFractional = M.EFractialRound.None;
            this.verColStiffUpThickEdit.RoundingIncrement = 0.01D;
            this.verColStiffUpThickEdit.Separator = ",";
            this.verColStiffUpThickEdit.Tag = "UC_SectionDim";
            // 
            // verColStiffDownThickLabel
            // 
            resources.ApplyResources(this.verColStiffDownThickLabel, "verColStiffDownThickLabel");
            this.verColStiffDownThickLabel.Name = "verColStiffDownThickLabel";
            // 
            // verColStiffDownThickLabel2
            // 
            resources.ApplyResources(this.verColStiffDownThickLabel2, "verColStiffDownThickLabel2");
            this.verColStiffDownThickLabel2.Name = "verColStiffDownThickLabel2";
            // 
            // verColStiffDownThickLabel3
            // 
            resources.ApplyResources(this.verColStiffDownThickLabel3, "verColStiffDownThickLabel3");
            this.verColStiffDownThickLabel3.Name = "verColStiffDownThickLabel3";
            // 
            // verColStiffDownThickEdit
            // 
            this.verColStiffDownThickEdit.BackColor = System.Drawing.Color.LightCoral;
            this.verColStiffDownThickEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.verColStiffDownThickEdit.Complex = false;
            this.verColStiffDownThickEdit.ComplexSeparator = "\u00A0";
            this.verColStiffDownThickEdit.ComplexSpaceSeparator = false;
            this.verColStiffDownThickEdit.ComplexUnitOnEnd = false;
            this.verColStiffDownThickEdit.CorrectValue = "";
            this.verColStiffDownThickEdit.DataType = M.EControlType.Double;
            this.verColStiffDownThickEdit.Epsilon = 0D;
            this.verColStiffDownThickEdit.InvalidCharacters = "";
            resources.ApplyResources(this.verColStiffDownThickEdit, "verColStiffDownThickEdit");
            this.verColStiffDownThickEdit.MaxTokens = 0;
            this.verColStiffDownThickEdit.MinTokens = 0;
            this.verColStiffDownThickEdit.Name = "verColStiffDownThickEdit";
            this.verColStiffDownThickEdit.OnDisableAction = M.EOnDisable.Disable;
            this.verColStiffDownThickEdit.OriginalTextOnEnter = true;
            this.verColStiffDownThickEdit.RangeMax = 0D;
            this.verColStiffDownThickEdit.RangeMin = 0D;
            this.verColStiffDownThickEdit.RememberCorrect = true;
            this.verColStiffDownThickEdit.RoundingFractional = M.EFractialRound.None;
            this.verColStiffDownThickEdit.RoundingIncrement = 0.01D;
            this.verColStiffDownThickEdit.Separator = ",";
            this.verColStiffDownThickEdit.Tag = "UC_SectionDim";
            // 
            // bsIndexLabel
            // 
            resources.ApplyResources(this.bsIndexLabel, "bsIndexLabel");
            this.bsIndexLabel.IndexCoeff = 0.9D;
            this.bsIndexLabel.LeftAlign = false;
            this.bsIndexLabel.Name = "bsIndexLabel";
            // 
            // bsEdit
            // 
            this.bsEdit.BackColor = System.Drawing.Color.LightCoral;
            this.bsEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.bsEdit.Complex = false;
            this.bsEdit.ComplexSeparator = "\u00A0";
            this.bsEdit.ComplexSpaceSeparator = false;
            this.bsEdit.ComplexUnitOnEnd = false;
            this.bsEdit.CorrectValue = "";
            this.bsEdit.DataType = M.EControlType.Double;
            this.bsEdit.Epsilon = 0D;
            this.bsEdit.InvalidCharacters = "";
            resources.ApplyResources(this.bsEdit, "bsEdit");
            this.bsEdit.MaxTokens = 0;
            this.bsEdit.MinTokens = 0;
            this.bsEdit.Name = "bsEdit";
            this.bsEdit.OnDisableAction = M.EOnDisable.Disable;
            this.bsEdit.OriginalTextOnEnter = true;
            this.bsEdit.RangeMax = 0D;
            this.bsEdit.RangeMin = 0D;
            this.bsEdit.RememberCorrect = true;
            this.bsEdit.RoundingFractional = M.EFractialRound.None;
            this.bsEdit.RoundingIncrement = 0.01D;
            this.bsEdit.Separator = ",";
            this.bsEdit.Tag = "UC_SectionDim";
            // 
            // bsTextLabel
            // 
            resources.ApplyResources(this.bsTextLabel, "bsTextLabel");
            this.bsTextLabel.Name = "bsTextLabel";
            // 
            // stiffenerGroup
            // 
            this.stiffenerGroup.Controls.Add(this.bsIndexLabel);
            this.stiffenerGroup.Controls.Add(this.bsEdit);
            this.stiffenerGroup.Controls.Add(this.bsTextLabel);
            this.stiffenerGroup.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.stiffenerGroup, "stiffenerGroup");
            this.stiffenerGroup.Name = "stiffenerGroup";
            this.stiffenerGroup.TabStop = false;
            // 
            // ribGroup
            // 
            this.ribGroup.Controls.Add(this.bcrIndexLabel);
            this.ribGroup.Controls.Add(this.bcrEdit);
            this.ribGroup.Controls.Add(this.bcrTextLabel);
            this.ribGroup.Controls.Add(this.chamfTypeGroup);
            this.ribGroup.Controls.Add(this.bbrIndexLabel);
            this.ribGroup.Controls.Add(this.bbrEdit);
            this.ribGroup.Controls.Add(this.bbrTextLabel);
            this.ribGroup.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.ribGroup, "ribGroup");
            this.ribGroup.Name = "ribGroup";
            this.ribGroup.TabStop = false;
            // 
            // chamfTypeGroup
            // 
            this.chamfTypeGroup.Controls.Add(this.roundRadio);
            this.chamfTypeGroup.Controls.Add(this.straightRadio);
            this.chamfTypeGroup.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.chamfTypeGroup, "chamfTypeGroup");
            this.chamfTypeGroup.Name = "chamfTypeGroup";
            this.chamfTypeGroup.TabStop = false;
            // 
            // roundRadio
            // 
            resources.ApplyResources(this.roundRadio, "roundRadio");
            this.roundRadio.Name = "roundRadio";
            this.roundRadio.TabStop = true;
            this.roundRadio.UseVisualStyleBackColor = true;
            // 
            // straightRadio
            // 
            resources.ApplyResources(this.straightRadio, "straightRadio");
            this.straightRadio.Name = "straightRadio";
            this.straightRadio.TabStop = true;
            this.straightRadio.UseVisualStyleBackColor = true;
            // 
            // bbrIndexLabel
            // 
            resources.ApplyResources(this.bbrIndexLabel, "bbrIndexLabel");
            this.bbrIndexLabel.IndexCoeff = 0.9D;
            this.bbrIndexLabel.LeftAlign = false;
            this.bbrIndexLabel.Name = "bbrIndexLabel";
            // 
            // bbrEdit
            // 
            this.bbrEdit.BackColor = System.Drawing.Color.LightCoral;
            this.bbrEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.bbrEdit.Complex = false;
            this.bbrEdit.ComplexSeparator = "\u00A0";
            this.bbrEdit.ComplexSpaceSeparator = false;
            this.bbrEdit.ComplexUnitOnEnd = false;
            this.bbrEdit.CorrectValue = "";
            this.bbrEdit.DataType = M.EControlType.Double;
            this.bbrEdit.Epsilon = 0D;
            this.bbrEdit.InvalidCharacters = "";
            resources.ApplyResources(this.bbrEdit, "bbrEdit");
            this.bbrEdit.MaxTokens = 0;
            this.bbrEdit.MinTokens = 0;
            this.bbrEdit.Name = "bbrEdit";
            this.bbrEdit.OnDisableAction = M.EOnDisable.Disable;
            this.bbrEdit.OriginalTextOnEnter = true;
            this.bbrEdit.RangeMax = 0D;
            this.bbrEdit.RangeMin = 0D;
            this.bbrEdit.RememberCorrect = true;
            this.bbrEdit.RoundingFractional = M.EFractialRound.None;
            this.bbrEdit.RoundingIncrement = 0.01D;
            this.bbrEdit.Separator = ",";
            this.bbrEdit.Tag = "UC_SectionDim";
            // 
            // bbrTextLabel
            // 
            resources.ApplyResources(this.bbrTextLabel, "bbrTextLabel");
            this.bbrTextLabel.Name = "bbrTextLabel";
            // 
            // bcrIndexLabel
            // 
            resources.ApplyResources(this.bcrIndexLabel, "bcrIndexLabel");
            this.bcrIndexLabel.IndexCoeff = 0.9D;
            this.bcrIndexLabel.LeftAlign = false;
            this.bcrIndexLabel.Name = "bcrIndexLabel";
            // 
            // bcrEdit
            // 
            this.bcrEdit.BackColor = System.Drawing.Color.LightCoral;
            this.bcrEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.bcrEdit.Complex = false;
            this.bcrEdit.ComplexSeparator = "\u00A0";
            this.bcrEdit.ComplexSpaceSeparator = false;
            this.bcrEdit.ComplexUnitOnEnd = false;
            this.bcrEdit.CorrectValue = "";
            this.bcrEdit.DataType = M.EControlType.Double;
            this.bcrEdit.Epsilon = 0D;
            this.bcrEdit.InvalidCharacters = "";
            resources.ApplyResources(this.bcrEdit, "bcrEdit");
            this.bcrEdit.MaxTokens = 0;
            this.bcrEdit.MinTokens = 0;
            this.bcrEdit.Name = "bcrEdit";
            this.bcrEdit.OnDisableAction = M.EOnDisable.Disable;
            this.bcrEdit.OriginalTextOnEnter = true;
            this.bcrEdit.RangeMax = 0D;
            this.bcrEdit.RangeMin = 0D;
            this.bcrEdit.RememberCorrect = true;
            this.bcrEdit.RoundingFractional = M.EFractialRound.None;
            this.bcrEdit.RoundingIncrement = 0.01D;
            this.bcrEdit.Separator = ",";
            this.bcrEdit.Tag = "UC_SectionDim";
            // 
            // bcrTextLabel
            // 
            resources.ApplyResources(this.bcrTextLabel, "bcrTextLabel");
            this.bcrTextLabel.Name = "bcrTextLabel";
            // 
            // StiffenerDetailsControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.ribGroup);
            this.Controls.Add(this.stiffenerGroup);
            this.Controls.Add(this.pictureBox);
            this.Name = "UserControlStiffenerDetails";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.stiffenerGroup.ResumeLayout(false);
            this.stiffenerGroup.PerformLayout();
            this.ribGroup.ResumeLayout(false);
            this.ribGroup.PerformLayout();
            this.chamfTypeGroup.ResumeLayout(false);
            this.chamfTypeGroup.PerformLayout();
            this.ResumeLayout(false);
        }

        public void OnIndexChanged(int aIx)
        {
            
        }

        public void LoadPictureBackground()
        {
            // Reloads the background picture on every call, so the dialog can refresh it each time
            // it loads.
            pictureBox.BackgroundImage = REX.DSteelConnB2CEP.Properties.Resources.StiffDet();
        }

        public void UpdateEnabledStates()
        {
            // The stiffener edit stays enabled unless both brackets are type none. For example,
            // upper none and lower any other type still gives true.
            var allEnableBrackets = !(this.ThisData.BracketUpper.type == REX.DSteelConnB2CEP.Data.BracketParams.Type.none && this.ThisData.BracketLower.type == REX.DSteelConnB2CEP.Data.BracketParams.Type.none);
            this.bsEdit.Enabled = allEnableBrackets;
            // A disabled edit is hidden rather than greyed, so only chamfers that apply are shown.
            this.bsEdit.OnDisableAction = allEnableBrackets ? M.EOnDisable.Disable : M.EOnDisable.Hide;

            // The column rib edit is enabled when a horizontal column stiffener exists or the
            // additional web stiffener type is not none.
            var allEnableHorColStiff = !(this.ThisData.Stiffeners.HorClmn.exist == false && this.ThisData.Stiffeners.AddClmnWeb.type == REX.DSteelConnB2CEP.Data.StiffenersParams.AdditionalOnColumn.Type.none);
            bcrEdit.Enabled = allEnableHorColStiff;
            bcrEdit.OnDisableAction = allEnableHorColStiff ? M.EOnDisable.Disable : M.EOnDisable.Hide;

            var allEnableVerBeamStiff = this.ThisData.Stiffeners.VerBeam.exist;
            bbrEdit.Enabled = allEnableVerBeamStiff;
            bbrEdit.OnDisableAction = allEnableVerBeamStiff ? M.EOnDisable.Disable : M.EOnDisable.Hide;

            // The chamfer shape choice applies to both ribs, so it stays enabled while either rib
            // edit is enabled.
            var allEnablebbrbcr = allEnableHorColStiff || allEnableVerBeamStiff;
            chamfTypeGroup.Enabled = allEnablebbrbcr;
        }

        #region vUserMethods
        internal void ApplyJointCodeNumber(JointCodeNumber JCN)
        {
        }

        protected override void InitializeControl_Common()
        {
            this.LoadPictureBackground();

            var ext = (ExtensionAccessor.SteelConnectionExtension)this.ThisExtension;
            var U = REXUnits.EnumUnits.SectionDimension;

            // Registers the three chamfer edits with section-dimension units, so GetDataBase and
            // SetDataBase work in base units.
            this.ThisExtension.DFM.AddUnitObject(this.bsEdit, U, 1);
            this.ThisExtension.DFM.AddUnitObject(this.bcrEdit, U, 1);
            this.ThisExtension.DFM.AddUnitObject(this.bbrEdit, U, 1);

            // Gives each chamfer edit a minimum base value of 1e-12, just above zero.
            this.ThisExtension.DFM.SetBaseMinValue(this.bsEdit, true, 1e-12);
            this.ThisExtension.DFM.SetBaseMinValue(this.bcrEdit, true, 1e-12);
            this.ThisExtension.DFM.SetBaseMinValue(this.bbrEdit, true, 1e-12);


        }

        protected override void SetData_Common()
        {
            // Reads the edits back as base-unit values. Only the straight radio is stored, and the
            // round shape is saved as false.
            this.ThisData.StiffenerDetails.stiffChamf = ThisExtension.DFM.GetDataBase(bsEdit);
            this.ThisData.StiffenerDetails.ribColumnChamf = ThisExtension.DFM.GetDataBase(bcrEdit);
            this.ThisData.StiffenerDetails.ribBeamChamf = ThisExtension.DFM.GetDataBase(bbrEdit);
            this.ThisData.StiffenerDetails.isRibChamfStraight = straightRadio.Checked;
        }

        protected override void SetDialog_CodeIndependent()
        {
            // The code-independent path reuses the common one, so both fill the dialog the same
            // way.
            this.SetDialog_Common();
        }

        protected override void SetDialog_Common()
        {
            DFM.SetDataBase(this.bsEdit, this.ThisData.StiffenerDetails.stiffChamf);
            DFM.SetDataBase(this.bcrEdit, this.ThisData.StiffenerDetails.ribColumnChamf);
            DFM.SetDataBase(this.bbrEdit, this.ThisData.StiffenerDetails.ribBeamChamf);
            straightRadio.Checked = this.ThisData.StiffenerDetails.isRibChamfStraight;
            // Sets both radios explicitly so exactly one matches the stored flag.
            roundRadio.Checked = !this.ThisData.StiffenerDetails.isRibChamfStraight;

            // Runs after the values are written, so the picture and each edit's enabled or hidden
            // state follow the current bracket and stiffener data.
            this.LoadPictureBackground();
            this.UpdateEnabledStates();
        }

        protected override void SetLayout_Common()
        {
            // Applies the control texts through LayoutSupport, which needs the extension cast to
            // its concrete type.
            LayoutSupport.ControlStateUpdater.SetUserControlTexts((ExtensionAccessor.SteelConnectionExtension)this.ThisExtension, this);
        }
        #endregion

    }
};
