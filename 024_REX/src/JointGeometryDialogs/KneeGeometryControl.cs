/*
 * Shows and edits the geometry of a knee joint: column and beam section sizes, the beam angle,
 * bolted or welded fixing, and an optional shared material for connection components. The base
 * class calls paired hooks for the code-independent, Robot and SOLRADEX cases. InitializeControl_*
 * registers unit bindings and places element sub-controls in the panels. SetLayout_* fills the
 * material list and wires buttons. SetDialog_* copies ThisData into the widgets, and SetData_*
 * copies the angle and fixing choice back. The firstTime flag mutes the event handlers while
 * values load; afterwards one radio handler is run by hand to refresh the preview images and the
 * L3, L4 and L7 layout items.
 */
using System;
using System.Collections.Generic;

using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Common;
using REX.Common.Engine.Controls;
using REX.DSteelConnB2CEP.Resources.Dialogs;
using static REX.DSteelConnB2CEP.Data;
using REX.Common.Robot.Components;
using static REX.Common.REXUnits;
using ExtensionControls;
using ExtensionAccessor;
using KneeConnection;

namespace JointGeometryDialogs
{
    internal class KneeGeometryControl : ExtensionControlBase
    {
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.GroupBox mainElemGroup;
        private Autodesk.REX.Controls.REXPictureBox pictureBox;
        private System.Windows.Forms.GroupBox fixTypeGroup;
        private System.Windows.Forms.RadioButton weldedRadio;
        private System.Windows.Forms.RadioButton boltedRadio;
        private System.Windows.Forms.GroupBox secondElemGroup;
        private Autodesk.REX.Controls.REXEditBox twcEdit;
        private Autodesk.REX.Controls.REXEditBox bcEdit;
        private Autodesk.REX.Controls.REXEditBox hcEdit;
        private Autodesk.REX.Controls.REXEditBox rcEdit;
        private Autodesk.REX.Controls.REXEditBox tfcEdit;
        private System.Windows.Forms.Label tfcTextLabel;
        private System.Windows.Forms.Label twcTextLabel;
        private System.Windows.Forms.Label bcTextLabel;
        private System.Windows.Forms.Label hcTextLabel;
        private System.Windows.Forms.Label rcTextLabel;
        private System.Windows.Forms.Label rbTextLabel;
        private System.Windows.Forms.Label tfbTextLabel;
        private System.Windows.Forms.Label twbTextLabel;
        private Autodesk.REX.Controls.REXEditBox hbEdit;
        private System.Windows.Forms.Label bbTextLabel;
        private Autodesk.REX.Controls.REXEditBox rbEdit;
        private System.Windows.Forms.Label hbTextLabel;
        private Autodesk.REX.Controls.REXEditBox bbEdit;
        private Autodesk.REX.Controls.REXEditBox twbEdit;
        private Autodesk.REX.Controls.REXEditBox tfbEdit;
        private System.Windows.Forms.Label angleLabel;
        private System.Windows.Forms.Label angleLabel2;
        private Autodesk.REX.Controls.REXEditBox angleEditBox;
        private System.Windows.Forms.Label angleLabel3;
        private System.Windows.Forms.Panel columnElemPanel;
        private System.Windows.Forms.Panel beamElemPanel;
        private System.Windows.Forms.CheckBox elemsMaterCheckBox;
        private System.Windows.Forms.ComboBox elemsMaterCombo;
        private REXIndexLabel bfcIndexLabel;
        private REXIndexLabel hcIndexLabel;
        private REXIndexLabel rcIndexLabel;
        private REXIndexLabel tfcIndexLabel;
        private REXIndexLabel twcIndexLabel;
        private REXIndexLabel hbIndexLabel;
        private REXIndexLabel twbIndexLabel;
        private REXIndexLabel bfbIndexLabel;
        private REXIndexLabel tfbIndexLabel;
        private REXIndexLabel rbIndexLabel;
        private System.Windows.Forms.Panel jointNoNamePanel;
        public UserControlJointNoName JointNoNameControl;

        /// <summary>
        /// Created only in InitializeControl_CodeIndependent and placed in columnElemPanel and
        /// beamElemPanel.
        /// </summary>
        private global::REX.DSteelConnB2CEP.Resources.Dialogs.UserControlRevitElem UC_MainElem;
        private global::REX.DSteelConnB2CEP.Resources.Dialogs.UserControlRevitElem UC_SecondElem;
        /// <summary>
        /// True while welded fixing is chosen. updateKneeDependantComponents reads it to pick the
        /// welded or bolted picture. The radio handlers set it, and SetDialog_Common sets it to the
        /// inverse of isBolted.
        /// </summary>
        private bool isContfSelected1 = false;
        /// <summary>
        /// Robot-context element controls, created only in InitializeControl_Robot.
        /// </summary>
        private UserControlRobotElemWithLabels UC_MainElem_Robot;
        private UserControlRobotElemWithLabels UC_SecondElem_Robot;        
        /// <summary>
        /// Set to true by SetDialog_Common while it pushes stored values into the widgets. Each
        /// change handler returns early while it is set, so loading does not write half-loaded
        /// values back into ThisData.
        /// </summary>
        private bool firstTime;

        public KneeGeometryControl(REXExtension Ext)
            : base(Ext)
        {
            isContfSelected1 = false;
            // The designer widgets must exist before InitializeControl, because that step binds
            // units to the edit boxes and adds sub-controls to columnElemPanel and beamElemPanel.
            InitializeComponent();
            InitializeControl();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Text, position and size come from the resource file through ApplyResources. The edit
        /// boxes start with a LightCoral background and carry the tag "UC_SectionDim" or, for the
        /// angle box, "UC_Angle". Layout is suspended while children are added and resumed at the
        /// end.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(KneeGeometryControl));
            this.mainElemGroup = new System.Windows.Forms.GroupBox();
            this.rcIndexLabel = new REXIndexLabel();
            this.tfcIndexLabel = new REXIndexLabel();
            this.twcIndexLabel = new REXIndexLabel();
            this.bfcIndexLabel = new REXIndexLabel();
            this.hcIndexLabel = new REXIndexLabel();
            this.columnElemPanel = new System.Windows.Forms.Panel();
            this.rcTextLabel = new System.Windows.Forms.Label();
            this.tfcTextLabel = new System.Windows.Forms.Label();
            this.twcTextLabel = new System.Windows.Forms.Label();
            this.bcTextLabel = new System.Windows.Forms.Label();
            this.hcTextLabel = new System.Windows.Forms.Label();
            this.hcEdit = new Autodesk.REX.Controls.REXEditBox();
            this.rcEdit = new Autodesk.REX.Controls.REXEditBox();
            this.bcEdit = new Autodesk.REX.Controls.REXEditBox();
            this.tfcEdit = new Autodesk.REX.Controls.REXEditBox();
            this.twcEdit = new Autodesk.REX.Controls.REXEditBox();
            this.fixTypeGroup = new System.Windows.Forms.GroupBox();
            this.weldedRadio = new System.Windows.Forms.RadioButton();
            this.boltedRadio = new System.Windows.Forms.RadioButton();
            this.secondElemGroup = new System.Windows.Forms.GroupBox();
            this.rbIndexLabel = new REXIndexLabel();
            this.tfbIndexLabel = new REXIndexLabel();
            this.twbIndexLabel = new REXIndexLabel();
            this.bfbIndexLabel = new REXIndexLabel();
            this.hbIndexLabel = new REXIndexLabel();
            this.beamElemPanel = new System.Windows.Forms.Panel();
            this.angleLabel = new System.Windows.Forms.Label();
            this.rbTextLabel = new System.Windows.Forms.Label();
            this.tfbTextLabel = new System.Windows.Forms.Label();
            this.angleLabel2 = new System.Windows.Forms.Label();
            this.twbTextLabel = new System.Windows.Forms.Label();
            this.hbEdit = new Autodesk.REX.Controls.REXEditBox();
            this.bbTextLabel = new System.Windows.Forms.Label();
            this.angleEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.rbEdit = new Autodesk.REX.Controls.REXEditBox();
            this.hbTextLabel = new System.Windows.Forms.Label();
            this.bbEdit = new Autodesk.REX.Controls.REXEditBox();
            this.twbEdit = new Autodesk.REX.Controls.REXEditBox();
            this.angleLabel3 = new System.Windows.Forms.Label();
            this.tfbEdit = new Autodesk.REX.Controls.REXEditBox();
            this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
            this.elemsMaterCheckBox = new System.Windows.Forms.CheckBox();
            this.elemsMaterCombo = new System.Windows.Forms.ComboBox();
            this.jointNoNamePanel = new System.Windows.Forms.Panel();
            this.mainElemGroup.SuspendLayout();
            this.fixTypeGroup.SuspendLayout();
            this.secondElemGroup.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.SuspendLayout();
            // 
            // mainElemGroup
            // 
            this.mainElemGroup.Controls.Add(this.rcIndexLabel);
            this.mainElemGroup.Controls.Add(this.tfcIndexLabel);
            this.mainElemGroup.Controls.Add(this.twcIndexLabel);
            this.mainElemGroup.Controls.Add(this.bfcIndexLabel);
            this.mainElemGroup.Controls.Add(this.hcIndexLabel);
            this.mainElemGroup.Controls.Add(this.columnElemPanel);
            this.mainElemGroup.Controls.Add(this.rcTextLabel);
            this.mainElemGroup.Controls.Add(this.tfcTextLabel);
            this.mainElemGroup.Controls.Add(this.twcTextLabel);
            this.mainElemGroup.Controls.Add(this.bcTextLabel);
            this.mainElemGroup.Controls.Add(this.hcTextLabel);
            this.mainElemGroup.Controls.Add(this.hcEdit);
            this.mainElemGroup.Controls.Add(this.rcEdit);
            this.mainElemGroup.Controls.Add(this.bcEdit);
            this.mainElemGroup.Controls.Add(this.tfcEdit);
            this.mainElemGroup.Controls.Add(this.twcEdit);
            this.mainElemGroup.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.mainElemGroup, "mainElemGroup");
            this.mainElemGroup.Name = "mainElemGroup";
            this.mainElemGroup.TabStop = false;
            // 
            // rcIndexLabel
            // 
            this.rcIndexLabel.IndexCoeff = 0.9D;
            this.rcIndexLabel.LeftAlign = true;
            resources.ApplyResources(this.rcIndexLabel, "rcIndexLabel");
            this.rcIndexLabel.Name = "rcIndexLabel";
            // 
            // tfcIndexLabel
            // 
            this.tfcIndexLabel.IndexCoeff = 0.9D;
            this.tfcIndexLabel.LeftAlign = true;
            resources.ApplyResources(this.tfcIndexLabel, "tfcIndexLabel");
            this.tfcIndexLabel.Name = "tfcIndexLabel";
            // 
            // twcIndexLabel
            // 
            this.twcIndexLabel.IndexCoeff = 0.9D;
            this.twcIndexLabel.LeftAlign = true;
            resources.ApplyResources(this.twcIndexLabel, "twcIndexLabel");
            this.twcIndexLabel.Name = "twcIndexLabel";
            // 
            // bfcIndexLabel
            // 
            this.bfcIndexLabel.IndexCoeff = 0.9D;
            this.bfcIndexLabel.LeftAlign = true;
            resources.ApplyResources(this.bfcIndexLabel, "bfcIndexLabel");
            this.bfcIndexLabel.Name = "bfcIndexLabel";
            // 
            // hcIndexLabel
            // 
            this.hcIndexLabel.IndexCoeff = 0.9D;
            this.hcIndexLabel.LeftAlign = true;
            resources.ApplyResources(this.hcIndexLabel, "hcIndexLabel");
            this.hcIndexLabel.Name = "hcIndexLabel";
            // 
            // columnElemPanel
            // 
            resources.ApplyResources(this.columnElemPanel, "columnElemPanel");
            this.columnElemPanel.Name = "columnElemPanel";
            // 
            // rcTextLabel
            // 
            resources.ApplyResources(this.rcTextLabel, "rcTextLabel");
            this.rcTextLabel.Name = "rcTextLabel";
            // 
            // tfcTextLabel
            // 
            resources.ApplyResources(this.tfcTextLabel, "tfcTextLabel");
            this.tfcTextLabel.Name = "tfcTextLabel";
            // 
            // twcTextLabel
            // 
            resources.ApplyResources(this.twcTextLabel, "twcTextLabel");
            this.twcTextLabel.Name = "twcTextLabel";
            // 
            // bcTextLabel
            // 
            resources.ApplyResources(this.bcTextLabel, "bcTextLabel");
            this.bcTextLabel.Name = "bcTextLabel";
            // 
            // hcTextLabel
            // 
            resources.ApplyResources(this.hcTextLabel, "hcTextLabel");
            this.hcTextLabel.Name = "hcTextLabel";
            // 
            // hcEdit
            // 
            this.hcEdit.BackColor = System.Drawing.Color.LightCoral;
            this.hcEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.hcEdit.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.hcEdit.Complex = false;
            this.hcEdit.ComplexSeparator = "\u00A0";
            this.hcEdit.ComplexSpaceSeparator = false;
            this.hcEdit.ComplexUnitOnEnd = false;
            this.hcEdit.CorrectValue = "";
            this.hcEdit.DataType = default(EControlType);
            resources.ApplyResources(this.hcEdit, "hcEdit");
            this.hcEdit.Epsilon = 0D;
            this.hcEdit.InvalidCharacters = "";
            this.hcEdit.MaxTokens = 0;
            this.hcEdit.MinTokens = 0;
            this.hcEdit.Name = "hcEdit";
            this.hcEdit.OnDisableAction = default(EOnDisable);
            this.hcEdit.OriginalTextOnEnter = true;
            this.hcEdit.RangeMax = 0D;
            this.hcEdit.RangeMin = 0D;
            this.hcEdit.RememberCorrect = true;
            this.hcEdit.RoundingFractional = default(EFractialRound);
            this.hcEdit.RoundingIncrement = 1E-08D;
            this.hcEdit.Separator = ".";
            this.hcEdit.Tag = "UC_SectionDim";
            // 
            // rcEdit
            // 
            this.rcEdit.BackColor = System.Drawing.Color.LightCoral;
            this.rcEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.rcEdit.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.rcEdit.Complex = false;
            this.rcEdit.ComplexSeparator = "\u00A0";
            this.rcEdit.ComplexSpaceSeparator = false;
            this.rcEdit.ComplexUnitOnEnd = false;
            this.rcEdit.CorrectValue = "";
            this.rcEdit.DataType = default(EControlType);
            resources.ApplyResources(this.rcEdit, "rcEdit");
            this.rcEdit.Epsilon = 0D;
            this.rcEdit.InvalidCharacters = "";
            this.rcEdit.MaxTokens = 0;
            this.rcEdit.MinTokens = 0;
            this.rcEdit.Name = "rcEdit";
            this.rcEdit.OnDisableAction = default(EOnDisable);
            this.rcEdit.OriginalTextOnEnter = true;
            this.rcEdit.RangeMax = 0D;
            this.rcEdit.RangeMin = 0D;
            this.rcEdit.RememberCorrect = true;
            this.rcEdit.RoundingFractional = default(EFractialRound);
            this.rcEdit.RoundingIncrement = 0.01D;
            this.rcEdit.Separator = ",";
            this.rcEdit.Tag = "UC_SectionDim";
            // 
            // bcEdit
            // 
            this.bcEdit.BackColor = System.Drawing.Color.LightCoral;
            this.bcEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.bcEdit.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.bcEdit.Complex = false;
            this.bcEdit.ComplexSeparator = "\u00A0";
            this.bcEdit.ComplexSpaceSeparator = false;
            this.bcEdit.ComplexUnitOnEnd = false;
            this.bcEdit.CorrectValue = "";
            this.bcEdit.DataType = default(EControlType);
            resources.ApplyResources(this.bcEdit, "bcEdit");
            this.bcEdit.Epsilon = 0D;
            this.bcEdit.InvalidCharacters = "";
            this.bcEdit.MaxTokens = 0;
            this.bcEdit.MinTokens = 0;
            this.bcEdit.Name = "bcEdit";
            this.bcEdit.OnDisableAction = default(EOnDisable);
            this.bcEdit.OriginalTextOnEnter = true;
            this.bcEdit.RangeMax = 0D;
            this.bcEdit.RangeMin = 0D;
            this.bcEdit.RememberCorrect = true;
            this.bcEdit.RoundingFractional = default(EFractialRound);
            this.bcEdit.RoundingIncrement = 0.01D;
            this.bcEdit.Separator = ",";
            this.bcEdit.Tag = "UC_SectionDim";
            // 
            // tfcEdit
            // 
            this.tfcEdit.BackColor = System.Drawing.Color.LightCoral;
            this.tfcEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.tfcEdit.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.tfcEdit.Complex = false;
            this.tfcEdit.ComplexSeparator = "\u00A0";
            this.tfcEdit.ComplexSpaceSeparator = false;
            this.tfcEdit.ComplexUnitOnEnd = false;
            this.tfcEdit.CorrectValue = "";
            this.tfcEdit.DataType = default(EControlType);
            resources.ApplyResources(this.tfcEdit, "tfcEdit");
            this.tfcEdit.Epsilon = 0D;
            this.tfcEdit.InvalidCharacters = "";
            this.tfcEdit.MaxTokens = 0;
            this.tfcEdit.MinTokens = 0;
            this.tfcEdit.Name = "tfcEdit";
            this.tfcEdit.OnDisableAction = default(EOnDisable);
            this.tfcEdit.OriginalTextOnEnter = true;
            this.tfcEdit.RangeMax = 0D;
            this.tfcEdit.RangeMin = 0D;
            this.tfcEdit.RememberCorrect = true;
            this.tfcEdit.RoundingFractional = default(EFractialRound);
            this.tfcEdit.RoundingIncrement = 0.01D;
            this.tfcEdit.Separator = ",";
            this.tfcEdit.Tag = "UC_SectionDim";
            // 
            // twcEdit
            // 
            this.twcEdit.BackColor = System.Drawing.Color.LightCoral;
            this.twcEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.twcEdit.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.twcEdit.Complex = false;
            this.twcEdit.ComplexSeparator = "\u00A0";
            this.twcEdit.ComplexSpaceSeparator = false;
            this.twcEdit.ComplexUnitOnEnd = false;
            this.twcEdit.CorrectValue = "";
            this.twcEdit.DataType = default(EControlType);
            resources.ApplyResources(this.twcEdit, "twcEdit");
            this.twcEdit.Epsilon = 0D;
            this.twcEdit.InvalidCharacters = "";
            this.twcEdit.MaxTokens = 0;
            this.twcEdit.MinTokens = 0;
            this.twcEdit.Name = "twcEdit";
            this.twcEdit.OnDisableAction = default(EOnDisable);
            this.twcEdit.OriginalTextOnEnter = true;
            this.twcEdit.RangeMax = 0D;
            this.twcEdit.RangeMin = 0D;
            this.twcEdit.RememberCorrect = true;
            this.twcEdit.RoundingFractional = default(EFractialRound);
            this.twcEdit.RoundingIncrement = 0.01D;
            this.twcEdit.Separator = ",";
            this.twcEdit.Tag = "UC_SectionDim";
            // 
            // fixTypeGroup
            // 
            this.fixTypeGroup.BackColor = System.Drawing.SystemColors.Control;
            this.fixTypeGroup.Controls.Add(this.weldedRadio);
            this.fixTypeGroup.Controls.Add(this.boltedRadio);
            this.fixTypeGroup.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.fixTypeGroup, "fixTypeGroup");
            this.fixTypeGroup.Name = "fixTypeGroup";
            this.fixTypeGroup.TabStop = false;
            // 
            // weldedRadio
            // 
            resources.ApplyResources(this.weldedRadio, "weldedRadio");
            this.weldedRadio.Name = "weldedRadio";
            this.weldedRadio.TabStop = true;
            this.weldedRadio.UseVisualStyleBackColor = true;
            this.weldedRadio.CheckedChanged += new System.EventHandler(this.weldedRadio_CheckedChanged);
            // 
            // boltedRadio
            // 
            resources.ApplyResources(this.boltedRadio, "boltedRadio");
            this.boltedRadio.Name = "boltedRadio";
            this.boltedRadio.TabStop = true;
            this.boltedRadio.UseVisualStyleBackColor = true;
            this.boltedRadio.CheckedChanged += new System.EventHandler(this.boltedRadio_CheckedChanged);
            // 
            // secondElemGroup
            // 
            this.secondElemGroup.Controls.Add(this.rbIndexLabel);
            this.secondElemGroup.Controls.Add(this.tfbIndexLabel);
            this.secondElemGroup.Controls.Add(this.twbIndexLabel);
            this.secondElemGroup.Controls.Add(this.bfbIndexLabel);
            this.secondElemGroup.Controls.Add(this.hbIndexLabel);
            this.secondElemGroup.Controls.Add(this.beamElemPanel);
            this.secondElemGroup.Controls.Add(this.angleLabel);
            this.secondElemGroup.Controls.Add(this.rbTextLabel);
            this.secondElemGroup.Controls.Add(this.tfbTextLabel);
            this.secondElemGroup.Controls.Add(this.angleLabel2);
            this.secondElemGroup.Controls.Add(this.twbTextLabel);
            this.secondElemGroup.Controls.Add(this.hbEdit);
            this.secondElemGroup.Controls.Add(this.bbTextLabel);
            this.secondElemGroup.Controls.Add(this.angleEditBox);
            this.secondElemGroup.Controls.Add(this.rbEdit);
            this.secondElemGroup.Controls.Add(this.hbTextLabel);
            this.secondElemGroup.Controls.Add(this.bbEdit);
            this.secondElemGroup.Controls.Add(this.twbEdit);
            this.secondElemGroup.Controls.Add(this.angleLabel3);
            this.secondElemGroup.Controls.Add(this.tfbEdit);
            this.secondElemGroup.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.secondElemGroup, "secondElemGroup");
            this.secondElemGroup.Name = "secondElemGroup";
            this.secondElemGroup.TabStop = false;
            // 
            // rbIndexLabel
            // 
            this.rbIndexLabel.IndexCoeff = 0.9D;
            this.rbIndexLabel.LeftAlign = true;
            resources.ApplyResources(this.rbIndexLabel, "rbIndexLabel");
            this.rbIndexLabel.Name = "rbIndexLabel";
            // 
            // tfbIndexLabel
            // 
            this.tfbIndexLabel.IndexCoeff = 0.9D;
            this.tfbIndexLabel.LeftAlign = true;
            resources.ApplyResources(this.tfbIndexLabel, "tfbIndexLabel");
            this.tfbIndexLabel.Name = "tfbIndexLabel";
            // 
            // twbIndexLabel
            // 
            this.twbIndexLabel.IndexCoeff = 0.9D;
            this.twbIndexLabel.LeftAlign = true;
            resources.ApplyResources(this.twbIndexLabel, "twbIndexLabel");
            this.twbIndexLabel.Name = "twbIndexLabel";
            // 
            // bfbIndexLabel
            // 
            this.bfbIndexLabel.IndexCoeff = 0.9D;
            this.bfbIndexLabel.LeftAlign = true;
            resources.ApplyResources(this.bfbIndexLabel, "bfbIndexLabel");
            this.bfbIndexLabel.Name = "bfbIndexLabel";
            // 
            // hbIndexLabel
            // 
            this.hbIndexLabel.IndexCoeff = 0.9D;
            this.hbIndexLabel.LeftAlign = true;
            resources.ApplyResources(this.hbIndexLabel, "hbIndexLabel");
            this.hbIndexLabel.Name = "hbIndexLabel";
            // 
            // beamElemPanel
            // 
            resources.ApplyResources(this.beamElemPanel, "beamElemPanel");
            this.beamElemPanel.Name = "beamElemPanel";
            // 
            // angleLabel
            // 
            resources.ApplyResources(this.angleLabel, "angleLabel");
            this.angleLabel.Name = "angleLabel";
            // 
            // rbTextLabel
            // 
            resources.ApplyResources(this.rbTextLabel, "rbTextLabel");
            this.rbTextLabel.Name = "rbTextLabel";
            // 
            // tfbTextLabel
            // 
            resources.ApplyResources(this.tfbTextLabel, "tfbTextLabel");
            this.tfbTextLabel.Name = "tfbTextLabel";
            // 
            // angleLabel2
            // 
            resources.ApplyResources(this.angleLabel2, "angleLabel2");
            this.angleLabel2.Name = "angleLabel2";
            // 
            // twbTextLabel
            // 
            resources.ApplyResources(this.twbTextLabel, "twbTextLabel");
            this.twbTextLabel.Name = "twbTextLabel";
            // 
            // hbEdit
            // 
            this.hbEdit.BackColor = System.Drawing.Color.LightCoral;
            this.hbEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.hbEdit.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.hbEdit.Complex = false;
            this.hbEdit.ComplexSeparator = "\u00A0";
            this.hbEdit.ComplexSpaceSeparator = false;
            this.hbEdit.ComplexUnitOnEnd = false;
            this.hbEdit.CorrectValue = "";
            this.hbEdit.DataType = default(EControlType);
            resources.ApplyResources(this.hbEdit, "hbEdit");
            this.hbEdit.Epsilon = 0D;
            this.hbEdit.InvalidCharacters = "";
            this.hbEdit.MaxTokens = 0;
            this.hbEdit.MinTokens = 0;
            this.hbEdit.Name = "hbEdit";
            this.hbEdit.OnDisableAction = default(EOnDisable);
            this.hbEdit.OriginalTextOnEnter = true;
            this.hbEdit.RangeMax = 0D;
            this.hbEdit.RangeMin = 0D;
            this.hbEdit.RememberCorrect = true;
            this.hbEdit.RoundingFractional = default(EFractialRound);
            this.hbEdit.RoundingIncrement = 0.01D;
            this.hbEdit.Separator = ",";
            this.hbEdit.Tag = "UC_SectionDim";
            // 
            // bbTextLabel
            // 
            resources.ApplyResources(this.bbTextLabel, "bbTextLabel");
            this.bbTextLabel.Name = "bbTextLabel";
            // 
            // angleEditBox
            // 
            this.angleEditBox.BackColor = System.Drawing.Color.LightCoral;
            this.angleEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.angleEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.angleEditBox.Complex = false;
            this.angleEditBox.ComplexSeparator = "\u00A0";
            this.angleEditBox.ComplexSpaceSeparator = false;
            this.angleEditBox.ComplexUnitOnEnd = false;
            this.angleEditBox.CorrectValue = "";
            this.angleEditBox.DataType = default(EControlType);
            this.angleEditBox.Epsilon = 0D;
            this.angleEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.angleEditBox, "angleEditBox");
            this.angleEditBox.MaxTokens = 0;
            this.angleEditBox.MinTokens = 0;
            this.angleEditBox.Name = "angleEditBox";
            this.angleEditBox.OnDisableAction = default(EOnDisable);
            this.angleEditBox.OriginalTextOnEnter = true;
            this.angleEditBox.RangeMax = 0D;
            this.angleEditBox.RangeMin = 0D;
            this.angleEditBox.RememberCorrect = true;
            this.angleEditBox.RoundingFractional = default(EFractialRound);
            this.angleEditBox.RoundingIncrement = 0.01D;
            this.angleEditBox.Separator = ",";
            this.angleEditBox.Tag = "UC_Angle";
            // 
            // rbEdit
            // 
            this.rbEdit.BackColor = System.Drawing.Color.LightCoral;
            this.rbEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.rbEdit.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.rbEdit.Complex = false;
            this.rbEdit.ComplexSeparator = "\u00A0";
            this.rbEdit.ComplexSpaceSeparator = false;
            this.rbEdit.ComplexUnitOnEnd = false;
            this.rbEdit.CorrectValue = "";
            this.rbEdit.DataType = default(EControlType);
            resources.ApplyResources(this.rbEdit, "rbEdit");
            this.rbEdit.Epsilon = 0D;
            this.rbEdit.InvalidCharacters = "";
            this.rbEdit.MaxTokens = 0;
            this.rbEdit.MinTokens = 0;
            this.rbEdit.Name = "rbEdit";
            this.rbEdit.OnDisableAction = default(EOnDisable);
            this.rbEdit.OriginalTextOnEnter = true;
            this.rbEdit.RangeMax = 0D;
            this.rbEdit.RangeMin = 0D;
            this.rbEdit.RememberCorrect = true;
            this.rbEdit.RoundingFractional = default(EFractialRound);
            this.rbEdit.RoundingIncrement = 0.01D;
            this.rbEdit.Separator = ",";
            this.rbEdit.Tag = "UC_SectionDim";
            // 
            // hbTextLabel
            // 
            resources.ApplyResources(this.hbTextLabel, "hbTextLabel");
            this.hbTextLabel.Name = "hbTextLabel";
            // 
            // bbEdit
            // 
            this.bbEdit.BackColor = System.Drawing.Color.LightCoral;
            this.bbEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.bbEdit.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.bbEdit.Complex = false;
            this.bbEdit.ComplexSeparator = "\u00A0";
            this.bbEdit.ComplexSpaceSeparator = false;
            this.bbEdit.ComplexUnitOnEnd = false;
            this.bbEdit.CorrectValue = "";
            this.bbEdit.DataType = default(EControlType);
            resources.ApplyResources(this.bbEdit, "bbEdit");
            this.bbEdit.Epsilon = 0D;
            this.bbEdit.InvalidCharacters = "";
            this.bbEdit.MaxTokens = 0;
            this.bbEdit.MinTokens = 0;
            this.bbEdit.Name = "bbEdit";
            this.bbEdit.OnDisableAction = default(EOnDisable);
            this.bbEdit.OriginalTextOnEnter = true;
            this.bbEdit.RangeMax = 0D;
            this.bbEdit.RangeMin = 0D;
            this.bbEdit.RememberCorrect = true;
            this.bbEdit.RoundingFractional = default(EFractialRound);
            this.bbEdit.RoundingIncrement = 0.01D;
            this.bbEdit.Separator = ",";
            this.bbEdit.Tag = "UC_SectionDim";
            // 
            // twbEdit
            // 
            this.twbEdit.BackColor = System.Drawing.Color.LightCoral;
            this.twbEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.twbEdit.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.twbEdit.Complex = false;
            this.twbEdit.ComplexSeparator = "\u00A0";
            this.twbEdit.ComplexSpaceSeparator = false;
            this.twbEdit.ComplexUnitOnEnd = false;
            this.twbEdit.CorrectValue = "";
            this.twbEdit.DataType = default(EControlType);
            resources.ApplyResources(this.twbEdit, "twbEdit");
            this.twbEdit.Epsilon = 0D;
            this.twbEdit.InvalidCharacters = "";
            this.twbEdit.MaxTokens = 0;
            this.twbEdit.MinTokens = 0;
            this.twbEdit.Name = "twbEdit";
            this.twbEdit.OnDisableAction = default(EOnDisable);
            this.twbEdit.OriginalTextOnEnter = true;
            this.twbEdit.RangeMax = 0D;
            this.twbEdit.RangeMin = 0D;
            this.twbEdit.RememberCorrect = true;
            this.twbEdit.RoundingFractional = default(EFractialRound);
            this.twbEdit.RoundingIncrement = 0.01D;
            this.twbEdit.Separator = ",";
            this.twbEdit.Tag = "UC_SectionDim";
            // 
            // angleLabel3
            // 
            resources.ApplyResources(this.angleLabel3, "angleLabel3");
            this.angleLabel3.Name = "angleLabel3";
            // 
            // tfbEdit
            // 
            this.tfbEdit.BackColor = System.Drawing.Color.LightCoral;
            this.tfbEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.tfbEdit.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.tfbEdit.Complex = false;
            this.tfbEdit.ComplexSeparator = "\u00A0";
            this.tfbEdit.ComplexSpaceSeparator = false;
            this.tfbEdit.ComplexUnitOnEnd = false;
            this.tfbEdit.CorrectValue = "";
            this.tfbEdit.DataType = default(EControlType);
            resources.ApplyResources(this.tfbEdit, "tfbEdit");
            this.tfbEdit.Epsilon = 0D;
            this.tfbEdit.InvalidCharacters = "";
            this.tfbEdit.MaxTokens = 0;
            this.tfbEdit.MinTokens = 0;
            this.tfbEdit.Name = "tfbEdit";
            this.tfbEdit.OnDisableAction = default(EOnDisable);
            this.tfbEdit.OriginalTextOnEnter = true;
            this.tfbEdit.RangeMax = 0D;
            this.tfbEdit.RangeMin = 0D;
            this.tfbEdit.RememberCorrect = true;
            this.tfbEdit.RoundingFractional = default(EFractialRound);
            this.tfbEdit.RoundingIncrement = 0.01D;
            this.tfbEdit.Separator = ",";
            this.tfbEdit.Tag = "UC_SectionDim";
            // 
            // pictureBox
            // 
            this.pictureBox.BackColor = System.Drawing.Color.White;
            this.pictureBox.BackgroundImage = global::REX.DSteelConnB2CEP.Properties.Resources.PictureGeomBolds();
            resources.ApplyResources(this.pictureBox, "pictureBox");
            this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBox.InitialImage = null;
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.TabStop = false;
            // 
            // elemsMaterCheckBox
            // 
            resources.ApplyResources(this.elemsMaterCheckBox, "elemsMaterCheckBox");
            this.elemsMaterCheckBox.Name = "elemsMaterCheckBox";
            this.elemsMaterCheckBox.UseVisualStyleBackColor = true;
            this.elemsMaterCheckBox.CheckedChanged += new System.EventHandler(this.elemsMaterCheckBox_CheckedChanged);
            // 
            // elemsMaterCombo
            // 
            this.elemsMaterCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.elemsMaterCombo.DropDownWidth = 118;
            this.elemsMaterCombo.FormattingEnabled = true;
            resources.ApplyResources(this.elemsMaterCombo, "elemsMaterCombo");
            this.elemsMaterCombo.Name = "elemsMaterCombo";
            this.elemsMaterCombo.SelectedIndexChanged += new System.EventHandler(this.elemsMaterCombo_SelectedIndexChanged);
            // 
            // jointNoNamePanel
            // 
            resources.ApplyResources(this.jointNoNamePanel, "jointNoNamePanel");
            this.jointNoNamePanel.Name = "jointNoNamePanel";
            // 
            // KneeGeometryControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.jointNoNamePanel);
            this.Controls.Add(this.elemsMaterCombo);
            this.Controls.Add(this.elemsMaterCheckBox);
            this.Controls.Add(this.secondElemGroup);
            this.Controls.Add(this.fixTypeGroup);
            this.Controls.Add(this.mainElemGroup);
            this.Controls.Add(this.pictureBox);
            this.Name = "UserControlGeom";
            this.mainElemGroup.ResumeLayout(false);
            this.mainElemGroup.PerformLayout();
            this.fixTypeGroup.ResumeLayout(false);
            this.fixTypeGroup.PerformLayout();
            this.secondElemGroup.ResumeLayout(false);
            this.secondElemGroup.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        
        /// <summary>
        /// Wired only in SetLayout_Robot, to the section button of both Robot element controls.
        /// After a section change it has the brackets control resync bracket widths and the plates
        /// control update its front width.
        /// </summary>
        private void UC_SectionButton_Click(object sender, EventArgs e)
        {
            ((SteelConnectionExtension)ThisExtension).GetBracketsControl().SyncBracketWidths();
            ((SteelConnectionExtension)ThisExtension).GetPlatesControl().UpdateFrontWidth();
        }

        /// <summary>
        /// Runs when either the user or SetDialog_Common (with null arguments) changes the fixing.
        /// It records bolted fixing, refreshes the images, and makes L3 and L4 follow
        /// boltedRadio.Checked.
        /// </summary>
        private void boltedRadio_CheckedChanged(object sender, EventArgs e)
        {
            if (firstTime)
            {
                return;
            }

            isContfSelected1 = false;
            ThisData.Global.isBolted = true;
            
            // Images are refreshed before the layout is rebuilt. isContfSelected1 was already
            // cleared above, so the bolted pictures are chosen.
            updateKneeDependantComponents();
            ThisExtension.Layout.GetItem("L3").Visible = boltedRadio.Checked;
            ThisExtension.Layout.GetItem("L4").Visible = boltedRadio.Checked;
            // L7 is toggled only in the Robot context and when the connection code number is 508.
            // Otherwise its visibility is left as it was.
            if (IsRobotContext && (int)ThisConnectionExtension.CodeNumber == 508)
            {
                ThisExtension.Layout.GetItem("L7").Visible = boltedRadio.Checked;
            }
            // The visibility changes above take effect only when Setup rebuilds the layout.
            ThisExtension.Layout.Setup(); 
        }

        /// <summary>
        /// Mirror of boltedRadio_CheckedChanged. It records welded fixing and hides L3, L4 and,
        /// under the same Robot/508 condition, L7 while weldedRadio is checked.
        /// </summary>
        private void weldedRadio_CheckedChanged(object sender, EventArgs e)
        {       
            if (firstTime)
            {
                return;
            }
            
            isContfSelected1 = true;
            ThisData.Global.isBolted = false;
            updateKneeDependantComponents();
            ThisExtension.Layout.GetItem("L3").Visible = !weldedRadio.Checked;
            ThisExtension.Layout.GetItem("L4").Visible = !weldedRadio.Checked;
            if (IsRobotContext && (int)ThisConnectionExtension.CodeNumber == 508)
            {
                ThisExtension.Layout.GetItem("L7").Visible = !weldedRadio.Checked;
            }
            ThisExtension.Layout.Setup();           
        }

        /// <summary>
        /// Set custom defaults
        /// </summary>
        /// <param name="sender">CheckBox</param>
        /// <param name="e"></param>
        private void elemsMaterCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            if (firstTime)
            {
                return;
            }

            // Wired only to elemsMaterCheckBox, so the sender is that box.
            CheckBox cbSender = sender as CheckBox;
            ThisData.Global.isDefComponentMaterialSet = cbSender.Checked;
            // Enables or disables the combo. When the flag is now set, it also pushes the current
            // material to the other component controls.
            updateDefaults();
        }

        /// <summary>
        /// Set custom default
        /// </summary>
        /// <param name="sender">ComboBox</param>
        /// <param name="e"></param>
        private void elemsMaterCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (firstTime)
            {
                return;
            }

            // The material is stored by its display text. SetDialog_Common restores it by
            // selecting the item with that name.
            ThisData.Global.defComponentMaterialName = elemsMaterCombo.Text;
            updateDefaults();
        }

        private void setDefaults_enable()
        {
            // The combo can be edited only while a shared default material is turned on.
            elemsMaterCombo.Enabled = ThisData.Global.isDefComponentMaterialSet;
        }

        /// <summary>
        /// Clearing the flag only disables the combo; it does not reset the materials already
        /// pushed to the plates, brackets and stiffeners.
        /// </summary>
        private void updateDefaults()
        {
            setDefaults_enable();
            // The same SelectedIndex is passed to the plates, brackets and stiffeners controls, so
            // the material is matched by its position in the list rather than by name. With
            // nothing selected the index is -1.
            if (ThisData.Global.isDefComponentMaterialSet)
            {
                ((SteelConnectionExtension)ThisExtension).GetPlatesControl().SelectMaterialIndex(elemsMaterCombo.SelectedIndex);
                ((SteelConnectionExtension)ThisExtension).GetBracketsControl().SetComboIndex(elemsMaterCombo.SelectedIndex);
                ((SteelConnectionExtension)ThisExtension).GetStiffenersControl().SelectComboIndices(elemsMaterCombo.SelectedIndex);
            }
        }

        /// <summary>
        /// Chooses the background picture from the knee type and isContfSelected1. For example,
        /// with beam2column and welded fixing the picture is BcGeomWelded. Knee types other than
        /// the two cases keep the current picture. The four other component previews are redrawn in
        /// every case.
        /// </summary>
        private void updateKneeDependantComponents()
        {
            switch (ThisData.Global.kneeType)
            {
                case GlobalParams.Type.beam2column_continue:
                    if (!isContfSelected1)
                    {
                        pictureBox.BackgroundImage = global::REX.DSteelConnB2CEP.Properties.Resources.PictureGeomBolds();
                    }
                    else
                    {
                        pictureBox.BackgroundImage = global::REX.DSteelConnB2CEP.Properties.Resources.PictureGeomWelds();                        
                    }
                    break;
                case GlobalParams.Type.beam2column:
                    if (!isContfSelected1)
                    {
                        pictureBox.BackgroundImage = global::REX.DSteelConnB2CEP.Properties.Resources.BcGeomBolted(); 
                    }
                    else
                    {
                        pictureBox.BackgroundImage = global::REX.DSteelConnB2CEP.Properties.Resources.BcGeomWelded();
                    }
                    break;
            }

            ((SteelConnectionExtension)ThisExtension).GetBracketsControl().UpdateBracketImage();
            ((SteelConnectionExtension)ThisExtension).GetWeldsControl().DrawConnectionImage();
            ((SteelConnectionExtension)ThisExtension).GetPlatesControl().UpdatePreviewImage();
            ((SteelConnectionExtension)ThisExtension).GetStiffenersControl().UpdatePreviewImage();
        }

        /// <summary>
        /// Binds every section-dimension box to the length unit and the angle box to
        /// ADIMENSIONLESS. DFM then converts between stored values and displayed text for SetDialog
        /// and SetData.
        /// </summary>
        protected override void InitializeControl_Common()
        {
            EnumUnits unitsSection = EnumUnits.LUnit;

            DFM.AddUnitObject(hcEdit, unitsSection, 1);
            DFM.AddUnitObject(bcEdit, unitsSection, 1);
            DFM.AddUnitObject(twcEdit, unitsSection, 1);
            DFM.AddUnitObject(tfcEdit, unitsSection, 1);
            DFM.AddUnitObject(rcEdit, unitsSection, 1);

            DFM.AddUnitObject(hbEdit, unitsSection, 1);
            DFM.AddUnitObject(bbEdit, unitsSection, 1);
            DFM.AddUnitObject(twbEdit, unitsSection, 1);
            DFM.AddUnitObject(tfbEdit, unitsSection, 1);
            DFM.AddUnitObject(rbEdit, unitsSection, 1);

            DFM.AddUnitObject(angleEditBox, EnumUnits.ADIMENSIONLESS, 1);
        }

        /// <summary>
        /// Registers units, then creates the element controls for the main and second member and
        /// places them in their panels.
        /// </summary>
        protected override void InitializeControl_CodeIndependent()
        {           
            InitializeControl_Common();

            UC_MainElem = new UserControlRevitElem(ThisExtension, UserControlRevitElem.ElemType.MAIN);
            UC_SecondElem = new UserControlRevitElem(ThisExtension, UserControlRevitElem.ElemType.SECOND);

            columnElemPanel.Controls.Add(UC_MainElem);
            beamElemPanel.Controls.Add(UC_SecondElem);           
        }

        /// <summary>
        /// Adds the joint number/name control and the Robot element controls. Both element controls
        /// are created with the I_CT_COLUMN component type.
        /// </summary>
        protected override void InitializeControl_Robot()
        { 
            InitializeControl_Common();

            JointNoNameControl = new UserControlJointNoName(ThisExtension);
            jointNoNamePanel.Controls.Add(JointNoNameControl);

            UC_MainElem_Robot = new UserControlRobotElemWithLabels(ThisExtension, RobotOM.IRJointComponentType.I_CT_COLUMN);
            columnElemPanel.Controls.Add(UC_MainElem_Robot);

            UC_SecondElem_Robot = new UserControlRobotElemWithLabels(ThisExtension, RobotOM.IRJointComponentType.I_CT_COLUMN);
            beamElemPanel.Controls.Add(UC_SecondElem_Robot);
        }

        /// <summary>
        /// Answers any query with null.
        /// </summary>
        protected override object Query_Common(string szQuery, params object[] aoInputData)
        {
            return null;
        }

        /// <summary>
        /// Only the angle and the fixing type are read back from this control's own widgets. The
        /// ten section boxes are filled by SetDialog_Common and are not read here.
        /// </summary>
        protected override void SetData_Common()
        {            
            ThisData.Beam.angle = ThisExtension.DFM.GetDataBase(angleEditBox);
            ThisData.Global.isBolted = boltedRadio.Checked;
        }

        protected override void SetData_CodeIndependent()
        {     
            SetData_Common();

            // The element sub-controls write their own data after the shared fields.
            UC_MainElem.SetData();
            UC_SecondElem.SetData();
        }

        protected override void SetData_Robot()
        {          
            SetData_Common();
            JointNoNameControl.SetData();

            UC_MainElem_Robot.SetData();
            UC_SecondElem_Robot.SetData();
        }

        /// <summary>
        /// The order matters. firstTime must be raised before any Checked, SelectedItem or value is
        /// set, because each of those can fire a handler that writes to ThisData.
        /// </summary>
        protected override void SetDialog_Common()
        {
            firstTime = true;

            DFM.SetDataBase(hcEdit, ThisData.Column.Dimens.h);
            DFM.SetDataBase(bcEdit, ThisData.Column.Dimens.b);
            DFM.SetDataBase(twcEdit, ThisData.Column.Dimens.tw);
            DFM.SetDataBase(tfcEdit, ThisData.Column.Dimens.tf);
            DFM.SetDataBase(rcEdit, ThisData.Column.Dimens.r);

            DFM.SetDataBase(hbEdit, ThisData.Beam.Section.Dimens.h);
            DFM.SetDataBase(bbEdit, ThisData.Beam.Section.Dimens.b);
            DFM.SetDataBase(twbEdit, ThisData.Beam.Section.Dimens.tw);
            DFM.SetDataBase(tfbEdit, ThisData.Beam.Section.Dimens.tf);
            DFM.SetDataBase(rbEdit, ThisData.Beam.Section.Dimens.r);

            DFM.SetDataBase(angleEditBox, ThisData.Beam.angle);

            // Both radios are set explicitly. Setting only one would leave the other unchanged if
            // the stored flag matches the current check state.
            boltedRadio.Checked = ThisData.Global.isBolted;

            weldedRadio.Checked = !ThisData.Global.isBolted;
            isContfSelected1 = !ThisData.Global.isBolted;

            // The angle can be edited only when the joint did not come from the structure.
            // SetDialog_SOLRADEX later forces it off.
            angleEditBox.Enabled = !ThisData.Global.isFromStructure;

            elemsMaterCombo.SelectedItem = ThisData.Global.defComponentMaterialName;
            updateKneeDependantComponents();
            setDefaults_enable();
            // Because firstTime is still true, this assignment does not reach the handler. The
            // combo's enabled state therefore comes from setDefaults_enable on the line above.
            elemsMaterCheckBox.Checked = ThisData.Global.isDefComponentMaterialSet;
            firstTime = false;

            // With firstTime cleared, the matching radio handler is called directly. It reapplies
            // the layout visibility and redraws the images, rewriting isBolted and
            // isContfSelected1 to the values they already hold.
            if (ThisData.Global.isBolted)
            {
                boltedRadio_CheckedChanged(null, null);
            }
            else
            {
                weldedRadio_CheckedChanged(null, null);               
            }
        }

        /// <summary>
        /// The element controls are filled, then disabled, so the members are shown read-only in
        /// this context.
        /// </summary>
        protected override void SetDialog_CodeIndependent()
        {
            SetDialog_Common();

            UC_MainElem.SetDialog();
            UC_SecondElem.SetDialog();
            UC_MainElem.Enabled = false;
            UC_SecondElem.Enabled = false;
        }

        /// <summary>
        /// Each element control receives its member profile from the knee. For
        /// beam2column_continue, each also receives the other member as a second profile: the beam
        /// section for the main control and the column for the second control.
        /// </summary>
        protected override void SetDialog_Robot()
        {
            SetDialog_Common();
            JointNoNameControl.SetDialog();

            // The cast assumes the current factory is a KneeConnectionFactory. Its knee object is
            // cast to IRJointKnee to reach the Column and Beam members.
            KneeConnectionFactory factory = CurrentFactory as KneeConnectionFactory;

            UC_MainElem_Robot.SetJointProfile(((RobotOM.IRJointKnee)factory.GetKnee()).Column, factory.GetConnectionInfo());
            if (ThisData.Global.kneeType == GlobalParams.Type.beam2column_continue)
            {
                UC_MainElem_Robot.SetSecondProfile(ThisData.Beam.Section, ((RobotOM.IRJointKnee)factory.GetKnee()).Beam, factory.Application, ThisExtension.Units);
            }
            UC_SecondElem_Robot.SetJointProfile(((RobotOM.IRJointKnee)factory.GetKnee()).Beam, factory.GetConnectionInfo());
            if (ThisData.Global.kneeType == GlobalParams.Type.beam2column_continue)
            {
                UC_SecondElem_Robot.SetSecondProfile(ThisData.Column, ((RobotOM.IRJointKnee)factory.GetKnee()).Column, factory.Application, ThisExtension.Units);
            }

            // Only the main element control is locked when the joint came from the structure; the
            // second control stays enabled.
            UC_MainElem_Robot.Enabled = !ThisData.Global.isFromStructure;
        }

        /// <summary>
        /// Same as SetDialog_CodeIndependent, but the element controls use their SOLRADEX loading,
        /// and the angle box is disabled unconditionally.
        /// </summary>
        protected override void SetDialog_SOLRADEX()
        {
            SetDialog_Common();

            UC_MainElem.SetDialog_SOLRADEX();
            UC_SecondElem.SetDialog_SOLRADEX();
            UC_MainElem.Enabled = false;
            UC_SecondElem.Enabled = false;

            angleEditBox.Enabled = false;
        }

        protected override void SetLayout_Common()
        {
            // Materials are appended, not replaced. The list has to be filled before
            // SetDialog_Common can select the stored material by name.
            elemsMaterCombo.Items.AddRange(ThisData.Global.availableMaterials);
            LayoutSupport.ControlStateUpdater.SetUserControlTexts((SteelConnectionExtension)ThisExtension, this);
        }

        protected override void SetLayout_CodeIndependent()
        {
            // The element controls are laid out before the shared texts and material list are
            // applied.
            UC_MainElem.SetLayout();
            UC_SecondElem.SetLayout();

            SetLayout_Common();
        }

        protected override void SetLayout_Robot()
        {
            JointNoNameControl.SetLayout();
            // Binds the column data to the main control and the beam section to the second
            // control, passing SetDialog as the callback for each.
            UC_MainElem_Robot.BindSection(ThisData.Column, SetDialog);
            UC_SecondElem_Robot.BindSection(ThisData.Beam.Section, SetDialog);

            // Section-button clicks on both Robot element controls resync bracket and plate widths
            // through UC_SectionButton_Click.
            UC_MainElem_Robot.usrCtrlProfileLabels.sectionButton.Click += new EventHandler(UC_SectionButton_Click);
            UC_SecondElem_Robot.usrCtrlProfileLabels.sectionButton.Click += new EventHandler(UC_SectionButton_Click);

            SetLayout_Common();
        }
    }
}
