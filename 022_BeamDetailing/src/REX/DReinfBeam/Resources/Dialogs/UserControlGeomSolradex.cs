/*
 * Lets the user edit a beam's cross-section shape and dimensions, its number of spans, each span's
 * clear length and each support's width and type, and writes these into the shared beam data. The
 * constructor takes the beam data and the dfm object and subscribes to its value-accepted event.
 * SetDialog fills the combos, loads the data, shows span 1 and only then turns handlers on. User
 * edits arrive through OnUnitObjectOk or the combo and spinner handlers, go into local per-span
 * arrays and end in RefreshAll. RefreshAll recomputes the total length, writes the geometry,
 * resizes dependent per-span data and redraws. Locally, span lengths are clear lengths between
 * support faces; the stored data holds axis lengths, which add half of each adjacent support.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;
using REX.DReinfBeam;
using REX.DReinfBeam.Resources.Images;
using REX.Common.Engine.Controls;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Common;
using ImageComboControls;
using ExtensionLaunching;

namespace REX.DReinfBeam.Resources.Dialogs
{
    public class UserControlGeomSolradex : REXExtensionControl
    {
        private IContainer components;

        private REXPictureBox picSection;

        private NumericUpDown numElementCount;

        private CheckBox chkAddElement;

        private GroupBox grpIdentification;

        private REXEditBox editElementName;

        private Label lblElementCount;

        private Label lblElementName;

        private GroupBox grpSpan;

        private REXIndexLabel rilBeamLength;

        private REXEditBox editBeamLength;

        private REXIndexLabel rilSpanNumber;

        private REXIndexLabel rilSpanLength;

        private REXIndexLabel rilSpanQuantity;

        private REXEditBox editSpanLength;

        private NumericUpDown numSpanNumber;

        private NumericUpDown numSpanQuantity;

        private REXIndexLabel rilSupportRight;

        private REXIndexLabel rilSupportLeft;

        private REXEditBox editSupportRight;

        private REXEditBox editSupportLeft;

        private ImageComboBox cboimgSupportRight;

        private ImageComboBox cboimgSupportLeft;

        private GroupBox grpSection;

        private REXIndexLabel rilSectionH1;

        private REXIndexLabel rilSectionL2;

        private REXIndexLabel rilSectionL1;

        private REXIndexLabel rilDimH;

        private REXIndexLabel rilDimB;

        private REXEditBox editSectionH1;

        private REXEditBox editSectionL2;

        private REXEditBox editSectionL1;

        private REXEditBox editSectionH;

        private REXEditBox editSectionB;

        private ImageComboBox cboimgSectionType;

        private ImageList imglistSectionType;

        private ImageList imglistSupportType;

        /// <summary>
        /// Cleared around programmatic control changes so that the handlers wired to those controls
        /// return at once instead of storing or redrawing; handlers run only when this and
        /// isInitialized are both true.
        /// </summary>
        private bool eventsEnabled;

        /// <summary>
        /// False until SetDialog completes. Besides gating handlers, it chooses where
        /// GetMinSpanLength reads its values and whether RedrawSection draws anything.
        /// </summary>
        private bool isInitialized;

        private BeamDesign.BeamDesignData beamData;

        private REXDFM dfm;

        private eBeamSection sectionType;

        /// <summary>
        /// Margin that turns bounds into strict ones: minimums are raised by it and maximums
        /// lowered, e.g. H1 may be at most H - 0.001.
        /// </summary>
        public double Tolerance = 0.001;

        private int spanCount;

        /// <summary>
        /// One-based number of the span shown in the edit boxes; GetCurrentSpan and the drawing
        /// panel use currentSpan - 1.
        /// </summary>
        private int currentSpan;

        /// <summary>
        /// Clear length of each span, indexed span - 1, with spanCount entries.
        /// </summary>
        private double[] spanLengths;

        /// <summary>
        /// One entry per support, spanCount + 1 in all: span n (one-based) has its left support at
        /// index n - 1 and its right support at index n.
        /// </summary>
        private eBeamSupport[] supportTypes;

        private double[] supportWidths;

        /// <summary>
        /// Width to restore when a left support is switched from Free back to another type, since a
        /// Free support's width is set to 0.
        /// </summary>
        private double lastLeftSupportWidth;

        private double lastRightSupportWidth;

        private BeamReinforcement.BeamReinforcementExtension extension;

        /// <summary>
        /// Maps the position in an end-support combo to the support type; middleSupportTypes does
        /// the same for interior supports, which offer only two choices.
        /// </summary>
        private System.Collections.Generic.SortedList<int, eBeamSupport> endSupportTypes;

        private System.Collections.Generic.SortedList<int, eBeamSupport> middleSupportTypes;

        /// <summary>
        /// Both flags are cleared before InitializeComponent so that events raised while the
        /// designer code sets values are ignored.
        /// </summary>
        public UserControlGeomSolradex(REXExtension Ext)
            : base(Ext)
        {
            isInitialized = false;
            eventsEnabled = false;
            InitializeComponent();
            // The cast fails with an InvalidCastException unless the hosting extension is a
            // BeamReinforcementExtension.
            extension = (BeamReinforcement.BeamReinforcementExtension)ThisExtension;
            beamData = extension.GetBeamData();
            dfm = ThisExtension.DFM;
            dfm.ControlUnitObjectOk += OnUnitObjectOk;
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
        /// Builds the controls from the resources and wires the span spinners and the three image
        /// combos to their handlers, which stay inert until SetDialog sets both flags.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(global::REX.DReinfBeam.Resources.Dialogs.UserControlGeomSolradex));
            this.picSection = new global::Autodesk.REX.Controls.REXPictureBox();
            this.numElementCount = new global::System.Windows.Forms.NumericUpDown();
            this.chkAddElement = new global::System.Windows.Forms.CheckBox();
            this.grpIdentification = new global::System.Windows.Forms.GroupBox();
            this.editElementName = new global::Autodesk.REX.Controls.REXEditBox();
            this.lblElementCount = new global::System.Windows.Forms.Label();
            this.lblElementName = new global::System.Windows.Forms.Label();
            this.grpSpan = new global::System.Windows.Forms.GroupBox();
            this.rilBeamLength = new global::REX.Common.Engine.Controls.REXIndexLabel();
            this.editBeamLength = new global::Autodesk.REX.Controls.REXEditBox();
            this.rilSpanNumber = new global::REX.Common.Engine.Controls.REXIndexLabel();
            this.rilSpanLength = new global::REX.Common.Engine.Controls.REXIndexLabel();
            this.rilSpanQuantity = new global::REX.Common.Engine.Controls.REXIndexLabel();
            this.editSpanLength = new global::Autodesk.REX.Controls.REXEditBox();
            this.numSpanNumber = new global::System.Windows.Forms.NumericUpDown();
            this.numSpanQuantity = new global::System.Windows.Forms.NumericUpDown();
            this.rilSupportRight = new global::REX.Common.Engine.Controls.REXIndexLabel();
            this.rilSupportLeft = new global::REX.Common.Engine.Controls.REXIndexLabel();
            this.editSupportRight = new global::Autodesk.REX.Controls.REXEditBox();
            this.editSupportLeft = new global::Autodesk.REX.Controls.REXEditBox();
            this.cboimgSupportRight = new global::ImageComboControls.ImageComboBox();
            this.cboimgSupportLeft = new global::ImageComboControls.ImageComboBox();
            this.grpSection = new global::System.Windows.Forms.GroupBox();
            this.rilSectionH1 = new global::REX.Common.Engine.Controls.REXIndexLabel();
            this.rilSectionL2 = new global::REX.Common.Engine.Controls.REXIndexLabel();
            this.rilSectionL1 = new global::REX.Common.Engine.Controls.REXIndexLabel();
            this.rilDimH = new global::REX.Common.Engine.Controls.REXIndexLabel();
            this.rilDimB = new global::REX.Common.Engine.Controls.REXIndexLabel();
            this.editSectionH1 = new global::Autodesk.REX.Controls.REXEditBox();
            this.editSectionL2 = new global::Autodesk.REX.Controls.REXEditBox();
            this.editSectionL1 = new global::Autodesk.REX.Controls.REXEditBox();
            this.editSectionH = new global::Autodesk.REX.Controls.REXEditBox();
            this.editSectionB = new global::Autodesk.REX.Controls.REXEditBox();
            this.cboimgSectionType = new global::ImageComboControls.ImageComboBox();
            this.imglistSectionType = new global::System.Windows.Forms.ImageList(this.components);
            this.imglistSupportType = new global::System.Windows.Forms.ImageList(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.picSection)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numElementCount)).BeginInit();
            this.grpIdentification.SuspendLayout();
            this.grpSpan.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numSpanNumber)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSpanQuantity)).BeginInit();
            this.grpSection.SuspendLayout();
            this.SuspendLayout();
            // 
            // picSection
            // 
            resources.ApplyResources(this.picSection, "picSection");
            this.picSection.BackColor = global::System.Drawing.Color.White;
            this.picSection.BorderStyle = global::System.Windows.Forms.BorderStyle.FixedSingle;
            this.picSection.Name = "picSection";
            this.picSection.TabStop = false;
            // 
            // numElementCount
            // 
            resources.ApplyResources(this.numElementCount, "numElementCount");
            this.numElementCount.Name = "numElementCount";
            // 
            // chkAddElement
            // 
            resources.ApplyResources(this.chkAddElement, "chkAddElement");
            this.chkAddElement.Name = "chkAddElement";
            this.chkAddElement.UseVisualStyleBackColor = true;
            // 
            // grpIdentification
            // 
            this.grpIdentification.Controls.Add(this.numElementCount);
            this.grpIdentification.Controls.Add(this.chkAddElement);
            this.grpIdentification.Controls.Add(this.editElementName);
            this.grpIdentification.Controls.Add(this.lblElementCount);
            this.grpIdentification.Controls.Add(this.lblElementName);
            resources.ApplyResources(this.grpIdentification, "grpIdentification");
            this.grpIdentification.Name = "grpIdentification";
            this.grpIdentification.TabStop = false;
            // 
            // editElementName
            // 
            this.editElementName.BackColor = global::System.Drawing.SystemColors.Window;
            this.editElementName.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
            this.editElementName.ColorBackgroundStandard = global::System.Drawing.SystemColors.Window;
            this.editElementName.Complex = false;
            this.editElementName.ComplexSeparator = ",";
            this.editElementName.ComplexSpaceSeparator = false;
            this.editElementName.ComplexUnitOnEnd = false;
            this.editElementName.CorrectValue = "";
            this.editElementName.DataType = Autodesk.REX.Controls.Common.EControlType.String;
            this.editElementName.Epsilon = 0D;
            this.editElementName.InvalidCharacters = "";
            resources.ApplyResources(this.editElementName, "editElementName");
            this.editElementName.MaxTokens = 0;
            this.editElementName.MinTokens = 0;
            this.editElementName.Name = "editElementName";
            this.editElementName.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Empty;
            this.editElementName.OriginalTextOnEnter = false;
            this.editElementName.RangeMax = 0D;
            this.editElementName.RangeMin = 0D;
            this.editElementName.RememberCorrect = false;
            this.editElementName.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Correct;
            this.editElementName.RoundingIncrement = 1E-08D;
            this.editElementName.Separator = ".";
            // 
            // lblElementCount
            // 
            resources.ApplyResources(this.lblElementCount, "lblElementCount");
            this.lblElementCount.Name = "lblElementCount";
            // 
            // lblElementName
            // 
            resources.ApplyResources(this.lblElementName, "lblElementName");
            this.lblElementName.Name = "lblElementName";
            this.lblElementName.UseWaitCursor = true;
            // 
            // grpSpan
            // 
            this.grpSpan.Controls.Add(this.rilBeamLength);
            this.grpSpan.Controls.Add(this.editBeamLength);
            this.grpSpan.Controls.Add(this.rilSpanNumber);
            this.grpSpan.Controls.Add(this.rilSpanLength);
            this.grpSpan.Controls.Add(this.rilSpanQuantity);
            this.grpSpan.Controls.Add(this.editSpanLength);
            this.grpSpan.Controls.Add(this.numSpanNumber);
            this.grpSpan.Controls.Add(this.numSpanQuantity);
            this.grpSpan.Controls.Add(this.rilSupportRight);
            this.grpSpan.Controls.Add(this.rilSupportLeft);
            this.grpSpan.Controls.Add(this.editSupportRight);
            this.grpSpan.Controls.Add(this.editSupportLeft);
            this.grpSpan.Controls.Add(this.cboimgSupportRight);
            this.grpSpan.Controls.Add(this.cboimgSupportLeft);
            resources.ApplyResources(this.grpSpan, "grpSpan");
            this.grpSpan.Name = "grpSpan";
            this.grpSpan.TabStop = false;
            // 
            // rilBeamLength
            // 
            this.rilBeamLength.IndexCoeff = 0.9D;
            this.rilBeamLength.LeftAlign = false;
            resources.ApplyResources(this.rilBeamLength, "rilBeamLength");
            this.rilBeamLength.Name = "rilBeamLength";
            // 
            // editBeamLength
            // 
            this.editBeamLength.BackColor = global::System.Drawing.Color.LightCoral;
            this.editBeamLength.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
            this.editBeamLength.ColorBackgroundStandard = global::System.Drawing.SystemColors.Window;
            this.editBeamLength.Complex = false;
            this.editBeamLength.ComplexSeparator = ",";
            this.editBeamLength.ComplexSpaceSeparator = false;
            this.editBeamLength.ComplexUnitOnEnd = false;
            this.editBeamLength.CorrectValue = "";
            this.editBeamLength.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            resources.ApplyResources(this.editBeamLength, "editBeamLength");
            this.editBeamLength.Epsilon = 0D;
            this.editBeamLength.InvalidCharacters = "";
            this.editBeamLength.MaxTokens = 0;
            this.editBeamLength.MinTokens = 0;
            this.editBeamLength.Name = "editBeamLength";
            this.editBeamLength.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Empty;
            this.editBeamLength.OriginalTextOnEnter = false;
            this.editBeamLength.RangeMax = 0D;
            this.editBeamLength.RangeMin = 0D;
            this.editBeamLength.RememberCorrect = false;
            this.editBeamLength.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Correct;
            this.editBeamLength.RoundingIncrement = 0.01D;
            this.editBeamLength.Separator = ".";
            this.editBeamLength.Tag = "UC_SectionDim";
            // 
            // rilSpanNumber
            // 
            this.rilSpanNumber.IndexCoeff = 0.9D;
            this.rilSpanNumber.LeftAlign = false;
            resources.ApplyResources(this.rilSpanNumber, "rilSpanNumber");
            this.rilSpanNumber.Name = "rilSpanNumber";
            // 
            // rilSpanLength
            // 
            this.rilSpanLength.IndexCoeff = 0.9D;
            this.rilSpanLength.LeftAlign = false;
            resources.ApplyResources(this.rilSpanLength, "rilSpanLength");
            this.rilSpanLength.Name = "rilSpanLength";
            // 
            // rilSpanQuantity
            // 
            this.rilSpanQuantity.IndexCoeff = 0.9D;
            this.rilSpanQuantity.LeftAlign = false;
            resources.ApplyResources(this.rilSpanQuantity, "rilSpanQuantity");
            this.rilSpanQuantity.Name = "rilSpanQuantity";
            // 
            // editSpanLength
            // 
            this.editSpanLength.BackColor = global::System.Drawing.Color.LightCoral;
            this.editSpanLength.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
            this.editSpanLength.ColorBackgroundStandard = global::System.Drawing.SystemColors.Window;
            this.editSpanLength.Complex = false;
            this.editSpanLength.ComplexSeparator = ",";
            this.editSpanLength.ComplexSpaceSeparator = false;
            this.editSpanLength.ComplexUnitOnEnd = false;
            this.editSpanLength.CorrectValue = "";
            this.editSpanLength.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editSpanLength.Epsilon = 0D;
            this.editSpanLength.InvalidCharacters = "";
            resources.ApplyResources(this.editSpanLength, "editSpanLength");
            this.editSpanLength.MaxTokens = 0;
            this.editSpanLength.MinTokens = 0;
            this.editSpanLength.Name = "editSpanLength";
            this.editSpanLength.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Empty;
            this.editSpanLength.OriginalTextOnEnter = false;
            this.editSpanLength.RangeMax = 0D;
            this.editSpanLength.RangeMin = 0D;
            this.editSpanLength.RememberCorrect = false;
            this.editSpanLength.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Correct;
            this.editSpanLength.RoundingIncrement = 0.01D;
            this.editSpanLength.Separator = ".";
            this.editSpanLength.Tag = "UC_SectionDim";
            // 
            // numSpanNumber
            // 
            resources.ApplyResources(this.numSpanNumber, "numSpanNumber");
            this.numSpanNumber.Name = "numSpanNumber";
            this.numSpanNumber.ValueChanged += new System.EventHandler(this.numSpanNumber_ValueChanged);
            // 
            // numSpanQuantity
            // 
            resources.ApplyResources(this.numSpanQuantity, "numSpanQuantity");
            this.numSpanQuantity.Name = "numSpanQuantity";
            this.numSpanQuantity.ValueChanged += new System.EventHandler(this.numSpanQuantity_ValueChanged);
            // 
            // rilSupportRight
            // 
            this.rilSupportRight.IndexCoeff = 0.9D;
            this.rilSupportRight.LeftAlign = false;
            resources.ApplyResources(this.rilSupportRight, "rilSupportRight");
            this.rilSupportRight.Name = "rilSupportRight";
            // 
            // rilSupportLeft
            // 
            this.rilSupportLeft.IndexCoeff = 0.9D;
            this.rilSupportLeft.LeftAlign = true;
            resources.ApplyResources(this.rilSupportLeft, "rilSupportLeft");
            this.rilSupportLeft.Name = "rilSupportLeft";
            // 
            // editSupportRight
            // 
            this.editSupportRight.BackColor = global::System.Drawing.Color.LightCoral;
            this.editSupportRight.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
            this.editSupportRight.ColorBackgroundStandard = global::System.Drawing.SystemColors.Window;
            this.editSupportRight.Complex = false;
            this.editSupportRight.ComplexSeparator = ",";
            this.editSupportRight.ComplexSpaceSeparator = false;
            this.editSupportRight.ComplexUnitOnEnd = false;
            this.editSupportRight.CorrectValue = "";
            this.editSupportRight.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            resources.ApplyResources(this.editSupportRight, "editSupportRight");
            this.editSupportRight.Epsilon = 0D;
            this.editSupportRight.InvalidCharacters = "";
            this.editSupportRight.MaxTokens = 0;
            this.editSupportRight.MinTokens = 0;
            this.editSupportRight.Name = "editSupportRight";
            this.editSupportRight.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Empty;
            this.editSupportRight.OriginalTextOnEnter = false;
            this.editSupportRight.RangeMax = 0D;
            this.editSupportRight.RangeMin = 0D;
            this.editSupportRight.RememberCorrect = false;
            this.editSupportRight.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Correct;
            this.editSupportRight.RoundingIncrement = 0.01D;
            this.editSupportRight.Separator = ".";
            this.editSupportRight.Tag = "UC_SectionDim";
            // 
            // editSupportLeft
            // 
            this.editSupportLeft.BackColor = global::System.Drawing.Color.LightCoral;
            this.editSupportLeft.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
            this.editSupportLeft.ColorBackgroundStandard = global::System.Drawing.SystemColors.Window;
            this.editSupportLeft.Complex = false;
            this.editSupportLeft.ComplexSeparator = ",";
            this.editSupportLeft.ComplexSpaceSeparator = false;
            this.editSupportLeft.ComplexUnitOnEnd = false;
            this.editSupportLeft.CorrectValue = "";
            this.editSupportLeft.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editSupportLeft.Epsilon = 0D;
            this.editSupportLeft.InvalidCharacters = "";
            resources.ApplyResources(this.editSupportLeft, "editSupportLeft");
            this.editSupportLeft.MaxTokens = 0;
            this.editSupportLeft.MinTokens = 0;
            this.editSupportLeft.Name = "editSupportLeft";
            this.editSupportLeft.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Empty;
            this.editSupportLeft.OriginalTextOnEnter = false;
            this.editSupportLeft.RangeMax = 0D;
            this.editSupportLeft.RangeMin = 0D;
            this.editSupportLeft.RememberCorrect = false;
            this.editSupportLeft.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Correct;
            this.editSupportLeft.RoundingIncrement = 0.01D;
            this.editSupportLeft.Separator = ".";
            this.editSupportLeft.Tag = "UC_SectionDim";
            // 
            // cboimgSupportRight
            // 
            this.cboimgSupportRight.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.cboimgSupportRight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboimgSupportRight.FormattingEnabled = true;
            resources.ApplyResources(this.cboimgSupportRight, "cboimgSupportRight");
            this.cboimgSupportRight.Name = "cboimgSupportRight";
            this.cboimgSupportRight.SelectedIndexChanged += new System.EventHandler(this.cboimgSupportRight_SelectedIndexChanged);
            // 
            // cboimgSupportLeft
            // 
            this.cboimgSupportLeft.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.cboimgSupportLeft.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboimgSupportLeft.FormattingEnabled = true;
            resources.ApplyResources(this.cboimgSupportLeft, "cboimgSupportLeft");
            this.cboimgSupportLeft.Name = "cboimgSupportLeft";
            this.cboimgSupportLeft.SelectedIndexChanged += new System.EventHandler(this.cboimgSupportLeft_SelectedIndexChanged);
            // 
            // grpSection
            // 
            this.grpSection.Controls.Add(this.rilSectionH1);
            this.grpSection.Controls.Add(this.rilSectionL2);
            this.grpSection.Controls.Add(this.rilSectionL1);
            this.grpSection.Controls.Add(this.rilDimH);
            this.grpSection.Controls.Add(this.rilDimB);
            this.grpSection.Controls.Add(this.editSectionH1);
            this.grpSection.Controls.Add(this.editSectionL2);
            this.grpSection.Controls.Add(this.editSectionL1);
            this.grpSection.Controls.Add(this.editSectionH);
            this.grpSection.Controls.Add(this.editSectionB);
            this.grpSection.Controls.Add(this.cboimgSectionType);
            resources.ApplyResources(this.grpSection, "grpSection");
            this.grpSection.Name = "grpSection";
            this.grpSection.TabStop = false;
            // 
            // rilSectionH1
            // 
            this.rilSectionH1.IndexCoeff = 0.9D;
            this.rilSectionH1.LeftAlign = false;
            resources.ApplyResources(this.rilSectionH1, "rilSectionH1");
            this.rilSectionH1.Name = "rilSectionH1";
            // 
            // rilSectionL2
            // 
            this.rilSectionL2.IndexCoeff = 0.9D;
            this.rilSectionL2.LeftAlign = false;
            resources.ApplyResources(this.rilSectionL2, "rilSectionL2");
            this.rilSectionL2.Name = "rilSectionL2";
            // 
            // rilSectionL1
            // 
            this.rilSectionL1.IndexCoeff = 0.9D;
            this.rilSectionL1.LeftAlign = false;
            resources.ApplyResources(this.rilSectionL1, "rilSectionL1");
            this.rilSectionL1.Name = "rilSectionL1";
            // 
            // rilDimH
            // 
            this.rilDimH.IndexCoeff = 0.9D;
            this.rilDimH.LeftAlign = false;
            resources.ApplyResources(this.rilDimH, "rilDimH");
            this.rilDimH.Name = "rilDimH";
            // 
            // rilDimB
            // 
            this.rilDimB.IndexCoeff = 0.9D;
            this.rilDimB.LeftAlign = false;
            resources.ApplyResources(this.rilDimB, "rilDimB");
            this.rilDimB.Name = "rilDimB";
            // 
            // editSectionH1
            // 
            this.editSectionH1.BackColor = global::System.Drawing.Color.LightCoral;
            this.editSectionH1.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
            this.editSectionH1.ColorBackgroundStandard = global::System.Drawing.SystemColors.Window;
            this.editSectionH1.Complex = false;
            this.editSectionH1.ComplexSeparator = ",";
            this.editSectionH1.ComplexSpaceSeparator = false;
            this.editSectionH1.ComplexUnitOnEnd = false;
            this.editSectionH1.CorrectValue = "";
            this.editSectionH1.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editSectionH1.Epsilon = 0D;
            this.editSectionH1.InvalidCharacters = "";
            resources.ApplyResources(this.editSectionH1, "editSectionH1");
            this.editSectionH1.MaxTokens = 0;
            this.editSectionH1.MinTokens = 0;
            this.editSectionH1.Name = "editSectionH1";
            this.editSectionH1.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Empty;
            this.editSectionH1.OriginalTextOnEnter = false;
            this.editSectionH1.RangeMax = 0D;
            this.editSectionH1.RangeMin = 0D;
            this.editSectionH1.RememberCorrect = false;
            this.editSectionH1.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Correct;
            this.editSectionH1.RoundingIncrement = 0.01D;
            this.editSectionH1.Separator = ".";
            this.editSectionH1.Tag = "UC_SectionDim";
            // 
            // editSectionL2
            // 
            this.editSectionL2.BackColor = global::System.Drawing.Color.LightCoral;
            this.editSectionL2.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
            this.editSectionL2.ColorBackgroundStandard = global::System.Drawing.SystemColors.Window;
            this.editSectionL2.Complex = false;
            this.editSectionL2.ComplexSeparator = ",";
            this.editSectionL2.ComplexSpaceSeparator = false;
            this.editSectionL2.ComplexUnitOnEnd = false;
            this.editSectionL2.CorrectValue = "";
            this.editSectionL2.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editSectionL2.Epsilon = 0D;
            this.editSectionL2.InvalidCharacters = "";
            resources.ApplyResources(this.editSectionL2, "editSectionL2");
            this.editSectionL2.MaxTokens = 0;
            this.editSectionL2.MinTokens = 0;
            this.editSectionL2.Name = "editSectionL2";
            this.editSectionL2.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Empty;
            this.editSectionL2.OriginalTextOnEnter = false;
            this.editSectionL2.RangeMax = 0D;
            this.editSectionL2.RangeMin = 0D;
            this.editSectionL2.RememberCorrect = false;
            this.editSectionL2.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Correct;
            this.editSectionL2.RoundingIncrement = 0.01D;
            this.editSectionL2.Separator = ".";
            this.editSectionL2.Tag = "UC_SectionDim";
            // 
            // editSectionL1
            // 
            this.editSectionL1.BackColor = global::System.Drawing.Color.LightCoral;
            this.editSectionL1.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
            this.editSectionL1.ColorBackgroundStandard = global::System.Drawing.SystemColors.Window;
            this.editSectionL1.Complex = false;
            this.editSectionL1.ComplexSeparator = ",";
            this.editSectionL1.ComplexSpaceSeparator = false;
            this.editSectionL1.ComplexUnitOnEnd = false;
            this.editSectionL1.CorrectValue = "";
            this.editSectionL1.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editSectionL1.Epsilon = 0D;
            this.editSectionL1.InvalidCharacters = "";
            resources.ApplyResources(this.editSectionL1, "editSectionL1");
            this.editSectionL1.MaxTokens = 0;
            this.editSectionL1.MinTokens = 0;
            this.editSectionL1.Name = "editSectionL1";
            this.editSectionL1.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Empty;
            this.editSectionL1.OriginalTextOnEnter = false;
            this.editSectionL1.RangeMax = 0D;
            this.editSectionL1.RangeMin = 0D;
            this.editSectionL1.RememberCorrect = false;
            this.editSectionL1.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Correct;
            this.editSectionL1.RoundingIncrement = 0.01D;
            this.editSectionL1.Separator = ".";
            this.editSectionL1.Tag = "UC_SectionDim";
            // 
            // editSectionH
            // 
            this.editSectionH.BackColor = global::System.Drawing.Color.LightCoral;
            this.editSectionH.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
            this.editSectionH.ColorBackgroundStandard = global::System.Drawing.SystemColors.Window;
            this.editSectionH.Complex = false;
            this.editSectionH.ComplexSeparator = ",";
            this.editSectionH.ComplexSpaceSeparator = false;
            this.editSectionH.ComplexUnitOnEnd = false;
            this.editSectionH.CorrectValue = "";
            this.editSectionH.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editSectionH.Epsilon = 0D;
            this.editSectionH.InvalidCharacters = "";
            resources.ApplyResources(this.editSectionH, "editSectionH");
            this.editSectionH.MaxTokens = 0;
            this.editSectionH.MinTokens = 0;
            this.editSectionH.Name = "editSectionH";
            this.editSectionH.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Empty;
            this.editSectionH.OriginalTextOnEnter = false;
            this.editSectionH.RangeMax = 0D;
            this.editSectionH.RangeMin = 0D;
            this.editSectionH.RememberCorrect = true;
            this.editSectionH.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Correct;
            this.editSectionH.RoundingIncrement = 0.01D;
            this.editSectionH.Separator = ".";
            this.editSectionH.Tag = "UC_SectionDim";
            // 
            // editSectionB
            // 
            this.editSectionB.BackColor = global::System.Drawing.Color.LightCoral;
            this.editSectionB.ColorBackgroundDisabled = global::System.Drawing.SystemColors.Control;
            this.editSectionB.ColorBackgroundStandard = global::System.Drawing.SystemColors.Window;
            this.editSectionB.Complex = false;
            this.editSectionB.ComplexSeparator = ",";
            this.editSectionB.ComplexSpaceSeparator = false;
            this.editSectionB.ComplexUnitOnEnd = false;
            this.editSectionB.CorrectValue = "";
            this.editSectionB.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editSectionB.Epsilon = 0D;
            this.editSectionB.InvalidCharacters = "";
            resources.ApplyResources(this.editSectionB, "editSectionB");
            this.editSectionB.MaxTokens = 0;
            this.editSectionB.MinTokens = 0;
            this.editSectionB.Name = "editSectionB";
            this.editSectionB.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Empty;
            this.editSectionB.OriginalTextOnEnter = false;
            this.editSectionB.RangeMax = 0D;
            this.editSectionB.RangeMin = 0D;
            this.editSectionB.RememberCorrect = true;
            this.editSectionB.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Correct;
            this.editSectionB.RoundingIncrement = 0.01D;
            this.editSectionB.Separator = ".";
            this.editSectionB.Tag = "UC_SectionDim";
            // 
            // cboimgSectionType
            // 
            this.cboimgSectionType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.cboimgSectionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboimgSectionType.FormattingEnabled = true;
            resources.ApplyResources(this.cboimgSectionType, "cboimgSectionType");
            this.cboimgSectionType.Name = "cboimgSectionType";
            this.cboimgSectionType.SelectedIndexChanged += new System.EventHandler(this.cboimgSectionType_SelectedIndexChanged);
            // 
            // imglistSectionType
            // 
            this.imglistSectionType.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            resources.ApplyResources(this.imglistSectionType, "imglistSectionType");
            this.imglistSectionType.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // imglistSupportType
            // 
            this.imglistSupportType.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            resources.ApplyResources(this.imglistSupportType, "imglistSupportType");
            this.imglistSupportType.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.grpSection);
            this.Controls.Add(this.grpSpan);
            this.Controls.Add(this.grpIdentification);
            this.Controls.Add(this.picSection);
            this.Name = "UserControlGeomSolradex";
            ((System.ComponentModel.ISupportInitialize)(this.picSection)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numElementCount)).EndInit();
            this.grpIdentification.ResumeLayout(false);
            this.grpIdentification.PerformLayout();
            this.grpSpan.ResumeLayout(false);
            this.grpSpan.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numSpanNumber)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.numSpanQuantity)).EndInit();
            this.grpSection.ResumeLayout(false);
            this.grpSection.PerformLayout();
            this.ResumeLayout(false);

        }

        /// <summary>
        /// Order matters here: the section combo must have items before SetSectionType selects one,
        /// LoadData must size the arrays before ShowSpan reads them, and FillSupportTypes must
        /// build the support maps before ShowSpan fills the support combos.
        /// </summary>
        public void SetDialog()
        {
            isInitialized = false;
            FillSectionTypes();
            SetSectionType(beamData.SpanGeometry.Section);
            LoadData();
            // Sets the upper limits of L1, L2 and H1 from the B and H values just loaded.
            UpdateSectionLimits(editSectionB);
            UpdateSectionLimits(editSectionH);
            FillSupportTypes();
            // With isInitialized still false, the ValueChanged handler returns, so no span is
            // stored from empty edit boxes.
            numSpanNumber.Value = 1;
            // The redraw request has no effect yet because RedrawSection checks isInitialized.
            ShowSpan(1, true);
            isInitialized = true;
            eventsEnabled = true;
        }

        public void SetLayout()
        {
            ExtensionLauncher.ApplyLabels(extension, this);
        }

        /// <summary>
        /// Commits the identification fields and then the geometry into the beam data.
        /// </summary>
        public void SetData()
        {
            beamData.BarIdent.Name = dfm.GetDataText(editElementName);
            beamData.BarIdent.Count = (int)numElementCount.Value;
            beamData.BarIdent.AddElement = chkAddElement.Checked;
            StoreGeometry();
        }

        /// <summary>
        /// The viewer counts spans from 0 and the spinner from 1: a viewer index of 2 selects span
        /// 3. Handlers are turned off while the spinner moves so numSpanNumber_ValueChanged does
        /// not also store and redraw; the span is then shown without a redraw.
        /// </summary>
        public void SetCurrentSpanOnViewer(int viewerSpanNum)
        {
            if (viewerSpanNum + 1 != currentSpan)
            {
                eventsEnabled = false;
                numSpanNumber.Value = viewerSpanNum + 1;
                eventsEnabled = true;
                ShowSpan(viewerSpanNum + 1, false);
            }
        }
        public int GetCurrentSpan() { return currentSpan - 1; }
        /// <summary>
        /// Unit objects are registered before any value is set. B, H and H1 get a minimum of
        /// Tolerance, so they must be positive, while L1 and L2 may be 0.
        /// </summary>
        private void LoadData() 
        {
            RegisterUnitObjects();
            dfm.SetDataText(editElementName, beamData.BarIdent.Name);
            numElementCount.Minimum = 1;
            numElementCount.Maximum = 1000;
            numElementCount.Value = beamData.BarIdent.Count;
            chkAddElement.Checked = beamData.BarIdent.AddElement;
            dfm.SetBaseMinValue(editSectionB, true, Tolerance);
            dfm.SetDataBase(editSectionB, beamData.SpanGeometry.GeomBBeam);
            dfm.SetBaseMinValue(editSectionH, true, Tolerance);
            dfm.SetDataBase(editSectionH, beamData.SpanGeometry.GeomHBeam);
            dfm.SetBaseMinValue(editSectionH1, true, Tolerance);
            dfm.SetDataBase(editSectionH1, beamData.SpanGeometry.GeomH1);
            dfm.SetBaseMinValue(editSectionL1, true, 0);
            dfm.SetDataBase(editSectionL1, beamData.SpanGeometry.GeomL1);
            dfm.SetBaseMinValue(editSectionL2, true, 0);
            dfm.SetDataBase(editSectionL2, beamData.SpanGeometry.GeomL2);
            // Runs while isInitialized is false, so numSpanQuantity_ValueChanged ignores the
            // change.
            numSpanQuantity.Value = beamData.SpanGeometry.GeomNumberSpan;
            ResizeSpans((int)numSpanQuantity.Value);
            // CopyTo throws if the stored span array has more than GeomNumberSpan entries or the
            // support array more than GeomNumberSpan + 1.
            beamData.SpanGeometry.GeomSpan.CopyTo(spanLengths, 0);
            beamData.SpanGeometry.GeomSupp.CopyTo(supportWidths, 0);
            // Converts stored axis lengths to clear lengths: an axis length of 6.0 between
            // supports 0.3 and 0.4 gives 6.0 - 0.35 = 5.65.
            for (int i = 0; i < spanLengths.Length; i++)
            {
                spanLengths[i] -= 0.5 * (supportWidths[i] + supportWidths[i + 1]);
            }
            // Replaces the array allocated by ResizeSpans, so its length comes from the stored
            // connection data.
            supportTypes = SolradexBeamSupport.GetSupportTypeFromConnectionType(beamData.SpanGeometry.GeomSuppConnect);
            lastLeftSupportWidth = beamData.SpanGeometry.DefaultSupportWidth;
            lastRightSupportWidth = beamData.SpanGeometry.DefaultSupportWidth;
            UpdateBeamLength();
        }
 
        /// <summary>
        /// The spin value is lowered to the new count before Maximum is set, with handlers off once
        /// initialized, so numSpanNumber_ValueChanged does not store into the arrays being
        /// replaced. The new arrays are zero-filled and must be filled by the caller.
        /// </summary>
        private void ResizeSpans(int count)
        {
            spanCount = count;
            if (isInitialized) eventsEnabled = false;
            numSpanNumber.Value = System.Math.Min(numSpanNumber.Value, count);
            if (isInitialized) eventsEnabled = true;
            numSpanNumber.Maximum = count;
            spanLengths = new double[count];
            supportWidths = new double[count + 1];
            supportTypes = new eBeamSupport[count + 1];
        }

        /// <summary>
        /// Section dimensions and structure dimensions use separate unit categories; the element
        /// name is registered with no unit.
        /// </summary>
        private void RegisterUnitObjects()
        {
            dfm.AddUnitObject(editElementName);
            dfm.AddUnitObject(editSectionB, REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editSectionH, REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editSectionH1, REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editSectionL1, REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editSectionL2, REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editBeamLength, REX.Common.REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            dfm.AddUnitObject(editSpanLength, REX.Common.REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            dfm.AddUnitObject(editSupportLeft, REX.Common.REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            dfm.AddUnitObject(editSupportRight, REX.Common.REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            numSpanQuantity.Minimum = 1;
            numSpanQuantity.Maximum = 1000;
            numSpanNumber.Minimum = 1;
        }

        /// <summary>
        /// One combo item per image, so position 0 is rectangular and 1 is T-shaped, the same
        /// mapping used by SelectSectionTypeItem and the combo handler.
        /// </summary>
        private void FillSectionTypes()
        {
            imglistSectionType.Images.Clear();
            imglistSectionType.Images.Add(Images.Images.ComboSectionRect());
            imglistSectionType.Images.Add(Images.Images.ComboSectionTShape());
            cboimgSectionType.SetImageList(imglistSectionType);
            cboimgSectionType.Items.Clear();
            for (int i = 0; i < cboimgSectionType.GetImageList().Images.Count; i++)
                cboimgSectionType.Items.Add(new ImageComboItem(i));
        }

        /// <summary>
        /// Only updates the controls and picture; the new type reaches the beam data at the next
        /// StoreGeometry.
        /// </summary>
        private void SetSectionType(eBeamSection section)
        {
            sectionType = section;
            SelectSectionTypeItem();
            UpdateSectionControls();
            UpdateSectionPicture();
        }

        private void UpdateSectionPicture()
        {
            switch (sectionType)
            {
                case eBeamSection.Rectangular:
                    picSection.Image = Images.Images.SectionRect();
                    break;
                case eBeamSection.Tshape:
                    picSection.Image = Images.Images.SectionTShape();
                    break;
            }
        }

        /// <summary>
        /// Any type other than rectangular selects position 1.
        /// </summary>
        private void SelectSectionTypeItem()
        {
            int index = 0;
            switch (sectionType)
            {
                case eBeamSection.Rectangular:
                    index = 0;
                    break;
                default:
                    index = 1;
                    break;
            }
            cboimgSectionType.SelectedIndex = index;
        }

        /// <summary>
        /// H1, L1 and L2 apply only to the T-shape, so they are disabled for a rectangular section.
        /// </summary>
        private void UpdateSectionControls()
        {
            bool enabled = (sectionType != eBeamSection.Rectangular);
            rilSectionH1.Enabled = enabled;
            editSectionH1.Enabled = enabled;
            rilSectionL1.Enabled = enabled;
            editSectionL1.Enabled = enabled;
            rilSectionL2.Enabled = enabled;
            editSectionL2.Enabled = enabled;     
        }

        /// <summary>
        /// Image order is fixed: 0 to 4 are end-left supports, 5 to 9 end-right supports, 10 and 11
        /// middle supports. Both support combos share this list, and FillSupportCombos adds items
        /// by these image indexes.
        /// </summary>
        private void FillSupportTypes()
        {
            InitSupportTypeMaps();
            imglistSupportType.Images.Clear();
            imglistSupportType.Images.Add(Images.Images.ComboSupport00Left());
            imglistSupportType.Images.Add(Images.Images.ComboSupport01Left());
            imglistSupportType.Images.Add(Images.Images.ComboSupport02Left());
            imglistSupportType.Images.Add(Images.Images.ComboSupport03Left());
            imglistSupportType.Images.Add(Images.Images.ComboSupport04Left());
            imglistSupportType.Images.Add(Images.Images.ComboSupport00Right());
            imglistSupportType.Images.Add(Images.Images.ComboSupport01Right());
            imglistSupportType.Images.Add(Images.Images.ComboSupport02Right());
            imglistSupportType.Images.Add(Images.Images.ComboSupport03Right());
            imglistSupportType.Images.Add(Images.Images.ComboSupport04Right());
            imglistSupportType.Images.Add(Images.Images.Combo_Support_01_Middle());
            imglistSupportType.Images.Add(Images.Images.ComboSupport02Middle());
            cboimgSupportLeft.SetImageList(imglistSupportType);
            cboimgSupportRight.SetImageList(imglistSupportType);
        }

        /// <summary>
        /// The left combo of span 1 gets the end-left images and the right combo of the last span
        /// the end-right ones; every other combo gets the two middle images. With 3 spans, span 2
        /// shows middle items on both sides. A combo's SelectedIndex is the position within its own
        /// items, which matches the keys of the support maps.
        /// </summary>
        private void FillSupportCombos(int spanNumber)
        {
            cboimgSupportLeft.Items.Clear();
            cboimgSupportRight.Items.Clear();
            if (spanNumber == 1)
            {
                for (int i = 0; i < 5; i++)
                    cboimgSupportLeft.Items.Add(new ImageComboItem(i));
            }
            else
            {
                for (int i = 10; i < 12; i++)
                    cboimgSupportLeft.Items.Add(new ImageComboItem(i));
            }
            cboimgSupportLeft.SelectedIndex = GetSupportIndex(spanNumber, true);            
            // With refresh false this sets only the edit's enabled state and, when the type
            // changes to or from Free, its width.
            ApplySupportType(spanNumber, true, false);
            if (spanNumber == (int)numSpanQuantity.Value)
            {
                for (int i = 5; i < 10; i++)
                    cboimgSupportRight.Items.Add(new ImageComboItem(i));
            }
            else
            {
                for (int i = 10; i < 12; i++)
                    cboimgSupportRight.Items.Add(new ImageComboItem(i));
            }
            cboimgSupportRight.SelectedIndex = GetSupportIndex(spanNumber, false);
            ApplySupportType(spanNumber, false, false);
        }

        /// <summary>
        /// Keys are combo positions; the value order must match the image order used in
        /// FillSupportCombos.
        /// </summary>
        private void InitSupportTypeMaps()
        {
            endSupportTypes = new System.Collections.Generic.SortedList<int, eBeamSupport>();
            endSupportTypes.Add(0, eBeamSupport.NotConnected);
            endSupportTypes.Add(1, eBeamSupport.Connected);
            endSupportTypes.Add(2, eBeamSupport.ConnectedBoth);
            endSupportTypes.Add(3, eBeamSupport.Beam);
            endSupportTypes.Add(4, eBeamSupport.Free);
            middleSupportTypes = new System.Collections.Generic.SortedList<int, eBeamSupport>();
            middleSupportTypes.Add(0, eBeamSupport.Connected);
            middleSupportTypes.Add(1, eBeamSupport.ConnectedBoth);
        }

        /// <summary>
        /// A support is an end support if it is the left one of span 1 or the right one of the last
        /// span; any other uses the two-entry middle map.
        /// </summary>
        private eBeamSupport GetSelectedSupport(int spanNumber, bool left)
        {
            ImageComboBox combo = left ? cboimgSupportLeft : cboimgSupportRight;
            if ((left && (spanNumber == 1)) || (!left && (spanNumber == spanCount)))
            {
                return endSupportTypes[combo.SelectedIndex];
            }
            return middleSupportTypes[combo.SelectedIndex];
        }

        private int GetSupportIndex(int spanNumber, bool left)
        {
            if ((left && (spanNumber == 1)) || (!left && (spanNumber == spanCount)))
            {
                // Reverse lookup from the stored type to a combo position. The type must be one of
                // the chosen map's values, since IndexOfValue returns -1 otherwise and Keys[-1]
                // throws.
                return endSupportTypes.Keys[endSupportTypes.IndexOfValue(supportTypes[spanNumber - (left ? 1 : 0)])];
            }
            return middleSupportTypes.Keys[middleSupportTypes.IndexOfValue(supportTypes[spanNumber - (left ? 1 : 0)])];
        }

        /// <summary>
        /// Before overwriting the type, a non-Free support's current width is remembered. Changing
        /// to Free sets the width to 0 and disables the edit; changing from Free restores the
        /// remembered width. Example: a Connected left support of 0.3 set to Free stores 0.3 and
        /// shows 0; set back to Connected, it shows 0.3 again.
        /// </summary>
        private void ApplySupportType(int spanNumber, bool left, bool refresh)
        {
            int supportIndex = spanNumber - (left ? 1 : 0);
            bool wasFree = false;
            if (supportTypes[supportIndex] != eBeamSupport.Free)
            {
                if (left)
                {
                    lastLeftSupportWidth = dfm.GetDataBase(editSupportLeft);
                }
                else
                {
                    lastRightSupportWidth = dfm.GetDataBase(editSupportRight);
                }
            }
            else wasFree = true;
            supportTypes[supportIndex] = GetSelectedSupport(spanNumber, left);
            REXEditBox edit = left ? editSupportLeft : editSupportRight;
            edit.Enabled = (supportTypes[supportIndex] != eBeamSupport.Free);
            double width = 0;
            if (supportTypes[supportIndex] != eBeamSupport.Free)
            {
                if (wasFree)
                {
                    width = (left ? lastLeftSupportWidth : lastRightSupportWidth);
                }
            }
            // Width changes go through OnUnitObjectOk, which stores the array entry and refreshes
            // only when handlers are not suppressed; other type changes refresh directly when
            // asked.
            if ((supportTypes[supportIndex] == eBeamSupport.Free) || wasFree)
            {
                dfm.SetDataBase(edit, width);
                OnUnitObjectOk(edit);
            }
            else
            {
                if (refresh) RefreshAll();
            }
        }

        private void ShowCurrentSpan(bool redraw) { ShowSpan((int)numSpanNumber.Value, redraw); }

        /// <summary>
        /// Loads the span's values into the edits, with the span length's minimum set to the
        /// reinforcement minimum plus Tolerance. Handlers are off while the combos are refilled so
        /// their SelectedIndexChanged handlers do not apply types again with a refresh. currentSpan
        /// changes only after the combos are built.
        /// </summary>
        private void ShowSpan(int spanNumber, bool redraw)
        {
            dfm.SetDataBase(editSpanLength, spanLengths[spanNumber - 1]);
            dfm.SetBaseMinValue(editSpanLength, true, GetMinSpanLength(spanNumber) + Tolerance);
            dfm.SetDataBase(editSupportLeft, supportWidths[spanNumber - 1]);
            dfm.SetDataBase(editSupportRight, supportWidths[spanNumber]);
            if (isInitialized) eventsEnabled = false;
            FillSupportCombos(spanNumber);
            if (isInitialized) eventsEnabled = true;
            currentSpan = spanNumber;
            if (redraw)
            {
                RedrawSection();
            }
        }

        /// <summary>
        /// Sums each span's axis length (clear length plus half of both adjacent supports) and adds
        /// the outer half of each end support that is not Free. Example: clear lengths 5.65 and 4.7
        /// with supports 0.3, 0.4 and 0.2 give 6.0 + 5.0 + 0.15 + 0.1 = 11.25.
        /// </summary>
        private void UpdateBeamLength()
        {
            double length = 0;
            for (int span = 0; span < spanCount; span++)
            {
                length += spanLengths[span] + 0.5 * (supportWidths[span] + supportWidths[span + 1]);
            }
            if (supportTypes[0] != eBeamSupport.Free)
            {
                length += 0.5 * supportWidths[0];
            }
            if (supportTypes[supportTypes.Length - 1] != eBeamSupport.Free)
            {
                length += 0.5 * supportWidths[supportWidths.Length - 1];
            }
            dfm.SetDataBase(editBeamLength, length);
        }

        /// <summary>
        /// Four times the sum of bar spacing and main bar diameter, read from the live controls
        /// once initialized and from the stored data before that. Spacing 0.05 and diameter 0.016
        /// give 0.264.
        /// </summary>
        private double GetMinSpanLength(int spanNumber)
        {
            if (isInitialized)
            {
                return 4 * (extension.GetBeamControl().GetSpacingValue() + extension.GetBeamControl().GetMainBarItem().GetDiameter());
            }
            else
            {
                return 4 * (beamData.Concrete.MiddleSpacing + beamData.Concrete.SpanBarSet.GetDiameter());
            }
        }
        
        /// <summary>
        /// Must run while currentSpan still names the span shown, before it changes or the arrays
        /// are resized.
        /// </summary>
        private void StoreCurrentSpan()
        {
            int span = currentSpan;
            spanLengths[span - 1] = dfm.GetDataBase(editSpanLength);
            supportWidths[span - 1] = dfm.GetDataBase(editSupportLeft);
            supportWidths[span] = dfm.GetDataBase(editSupportRight);
            supportTypes[span - 1] = GetSelectedSupport(span, true);
            supportTypes[span] = GetSelectedSupport(span, false);
        }

        /// <summary>
        /// Keeps existing spans and supports by index. New spans get the default span width minus
        /// the default support width, so their axis length equals the default span width when both
        /// supports have the default width. New interior supports get the default width and middle
        /// type, and the old right end support always moves to the new last slot. Growing from
        /// widths [a, b, c] gives [a, b, default, c]; shrinking [a, b, c, d] to two spans gives [a,
        /// b, d].
        /// </summary>
        private void ChangeSpanQuantity(int count)
        {
            StoreCurrentSpan();
            double[] oldLengths = new double[spanLengths.Length];
            spanLengths.CopyTo(oldLengths, 0);
            double[] oldWidths = new double[supportWidths.Length];
            supportWidths.CopyTo(oldWidths, 0);
            eBeamSupport[] oldTypes = new eBeamSupport[supportTypes.Length];
            supportTypes.CopyTo(oldTypes, 0);
            ResizeSpans(count);
            for (int i = 0; i < spanLengths.Length; i++)
            {
                spanLengths[i] = i < oldLengths.Length ? oldLengths[i] : beamData.SpanGeometry.DefaultSpanWidth - beamData.SpanGeometry.DefaultSupportWidth;
            }
            for (int i = 0; i < supportWidths.Length - 1; i++)
            {
                supportWidths[i] = i < oldWidths.Length - 1 ? oldWidths[i] : beamData.SpanGeometry.DefaultSupportWidth;
            }
            supportWidths[supportWidths.Length - 1] = oldWidths[oldWidths.Length - 1];
            for (int i = 0; i < supportTypes.Length - 1; i++)
            {
                supportTypes[i] = i < oldTypes.Length - 1 ? oldTypes[i] : beamData.SpanGeometry.DefaultSupportMiddleType;
            }
            supportTypes[supportTypes.Length - 1] = oldTypes[oldTypes.Length - 1];
			NotifySpanQuantity();
            // The spinner was already clamped by ResizeSpans, so this shows a span that still
            // exists; RefreshAll redraws afterwards.
            ShowCurrentSpan(false);
            RefreshAll();
        }

        private void NotifySpanQuantity()
        {
            extension.GetBarsAddControl().SetSpanMaximum(spanCount);
            extension.GetBarsControl().SetSpanMaximum(spanCount);
            extension.GetStirrupZoneControl().SetSpinnerMaximum(spanCount);
            extension.GetGeomSectionControl().SetSpanQuantity(spanCount);
        }

        /// <summary>
        /// The length is updated first because StoreGeometry reads it from editBeamLength.
        /// </summary>
        private void RefreshAll()
        {
            UpdateBeamLength();
            UpdateModel();
            RedrawSection();
        }

        /// <summary>
        /// Geometry is stored first; the three resizes that follow use spanCount.
        /// </summary>
        private void UpdateModel()
        {
            StoreGeometry();
            ResizeShear();
            ResizeSpanData();
            ResizeResults();
        }

        /// <summary>
        /// GeomSpan holds axis lengths. GeomSpanSupp takes the axis length and subtracts half of
        /// each adjacent support that is not Free: clear 5.65 between non-Free supports 0.3 and 0.4
        /// gives an axis length of 6.0 and 6.0 - 0.15 - 0.2 = 5.65.
        /// </summary>
        private void StoreGeometry()
        {
            beamData.SpanGeometry.Section = sectionType;
            beamData.SpanGeometry.GeomBBeam = dfm.GetDataBase(editSectionB);
            beamData.SpanGeometry.GeomHBeam = dfm.GetDataBase(editSectionH);
            beamData.SpanGeometry.GeomLength = dfm.GetDataBase(editBeamLength);
            beamData.SpanGeometry.GeomH1 = dfm.GetDataBase(editSectionH1);
            beamData.SpanGeometry.GeomL1 = dfm.GetDataBase(editSectionL1);
            beamData.SpanGeometry.GeomL2 = dfm.GetDataBase(editSectionL2);
            beamData.SpanGeometry.GeomNumberSpan = spanLengths.Length;
            beamData.SpanGeometry.GeomNumberSupp = supportWidths.Length;
            beamData.SpanGeometry.GeomSpan = new double[spanLengths.Length];
            spanLengths.CopyTo(beamData.SpanGeometry.GeomSpan, 0);
            for (int span = 0; span < spanLengths.Length; span++)
            {
                beamData.SpanGeometry.GeomSpan[span] += 0.5 * (supportWidths[span] + supportWidths[span + 1]);
            }
            beamData.SpanGeometry.GeomSupp = new double[supportWidths.Length];
            supportWidths.CopyTo(beamData.SpanGeometry.GeomSupp, 0);
            beamData.SpanGeometry.GeomSpanSupp = new double[spanLengths.Length];
            for (int span = 0; span < spanLengths.Length; span++)
            {
                double clearLength = spanLengths[span] + 0.5 * (supportWidths[span] + supportWidths[span + 1]);
                if (supportTypes[span] != eBeamSupport.Free)
                {
                    clearLength -= 0.5 * supportWidths[span];
                }
                if (supportTypes[span + 1] != eBeamSupport.Free)
                {
                    clearLength -= 0.5 * supportWidths[span + 1];
                }
                beamData.SpanGeometry.GeomSpanSupp[span] = clearLength;
            }
            beamData.SpanGeometry.GeomSuppConnect = SolradexBeamSupport.GetConnectionTypeFromSupportType(supportTypes);
            // Span flags are kept at three per span; existing values are kept by index and new
            // ones set to true, so going from 2 to 3 spans keeps flags 0 to 5 and sets 6 to 8.
            bool[] oldFlags = new bool[beamData.CrossSection.SpanFlags.Length];
            beamData.CrossSection.SpanFlags.CopyTo(oldFlags, 0);
            beamData.CrossSection.SpanFlags = new bool[3 * spanCount];
            for (int i = 0; i < beamData.CrossSection.SpanFlags.Length; i++)
            {
                beamData.CrossSection.SpanFlags[i] = i < oldFlags.Length ? oldFlags[i] : true;
            }
        }

        /// <summary>
        /// Builds a SectionData from the current shear data before Setup resizes it to spanCount,
        /// then CopyTo writes the saved values back.
        /// </summary>
        private void ResizeShear()
        {
            BeamDesign.BeamDesignData.SectionData previous = new BeamDesign.BeamDesignData.SectionData(beamData.Shear);
            beamData.Shear.Setup(spanCount);
            previous.CopyTo(beamData.Shear);
        }

        /// <summary>
        /// Same resize-and-copy for both span data sets; spans from the old count up to spanCount -
        /// 1 get their defaults from the bars controls.
        /// </summary>
        private void ResizeSpanData()
        {
            BeamDesign.BeamDesignData.SpanArrays previous = new BeamDesign.BeamDesignData.SpanArrays(beamData.SpanData);
            beamData.SpanData.Setup(spanCount);
            previous.CopyTo(beamData.SpanData);
            if (previous.GetCount() < spanCount)
            {
                for (int span = previous.GetCount(); span < spanCount; span++)
                {
                    extension.GetBarsAddControl().ResetSpanDefaults(span);
                }
            }
            BeamDesign.BeamDesignData.SpanArrays previousAux = new BeamDesign.BeamDesignData.SpanArrays(beamData.AuxSpanData);
            beamData.AuxSpanData.Setup(spanCount);
            previousAux.CopyTo(beamData.AuxSpanData);
            if (previousAux.GetCount() < spanCount)
            {
                for (int span = previousAux.GetCount(); span < spanCount; span++)
                {
                    extension.GetBarsControl().ResetBarDefaults(span);
                }
            }
        }

        /// <summary>
        /// Remembers the stirrup zone's selected index, refreshes each newly added span, then
        /// refreshes the remembered one.
        /// </summary>
        private void ResizeResults()
        {
            BeamDesign.BeamDesignData.BeamResultSet previous = new BeamDesign.BeamDesignData.BeamResultSet(beamData.ResultSet);
            beamData.ResultSet.Setup(spanCount);
            previous.CopyTo(beamData.ResultSet);
            extension.GetStirrupZoneControl().TryGetCurrentIndex(out int selectedSpan);
            if (previous.SpanCount() < spanCount)
            {
                for (int span = previous.SpanCount(); span < spanCount; span++)
                {
                    extension.GetStirrupZoneControl().RefreshIndex(span);
                }
            }
            extension.GetStirrupZoneControl().RefreshIndex(selectedSpan);
        }

        /// <summary>
        /// Draws nothing before SetDialog completes; the panel's region index is the zero-based
        /// current span.
        /// </summary>
        private void RedrawSection()
        {
            if (isInitialized)
            {
                App.SectionDrawing.SectionDrawPanel panel = extension.GetLayoutHost();
                panel.RebuildDrawing();
                panel.SetRegionValue(0, currentSpan - 1);
                panel.Update();
            }
        }

        private bool IsEventSuppressed() { return (!isInitialized || !eventsEnabled); }


        /// <summary>
        /// Position 0 selects the rectangular section and 1 the T-shape, matching FillSectionTypes.
        /// </summary>
        private void cboimgSectionType_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (IsEventSuppressed()) return;
            switch (cboimgSectionType.SelectedIndex)
            {
                case 0: SetSectionType(eBeamSection.Rectangular); break;
                case 1: SetSectionType(eBeamSection.Tshape); break;
            }
        }

        private void numSpanQuantity_ValueChanged(object sender, System.EventArgs e)
        {
            if (IsEventSuppressed()) return;
            ChangeSpanQuantity((int)numSpanQuantity.Value);
        }

        /// <summary>
        /// currentSpan still holds the span being left, so its edits are stored before the new span
        /// is shown.
        /// </summary>
        private void numSpanNumber_ValueChanged(object sender, System.EventArgs e)
        {
            if (IsEventSuppressed()) return;
            StoreCurrentSpan();
            ShowCurrentSpan(true);
        }

        private void cboimgSupportLeft_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (IsEventSuppressed()) return;
            ApplySupportType(currentSpan, true, true);
        }

        private void cboimgSupportRight_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (IsEventSuppressed()) return;
            ApplySupportType(currentSpan, false, true);
        }

        /// <summary>
        /// Handlers are off while a change is processed so that values set here, such as new limits
        /// or widths, do not trigger this handler again. The object is matched to an edit by Name;
        /// editElementName is registered too but matches no branch.
        /// </summary>
        private void OnUnitObjectOk(IUnitObject unitObject)
        {
            if (IsEventSuppressed()) return;
            eventsEnabled = false;
            REXEditBox edit = (REXEditBox)unitObject;
            if (edit.Name == editSectionB.Name)
            {
                OnSectionValueChanged(unitObject);
            }
            else if (edit.Name == editSectionH.Name)
            {
                OnSectionValueChanged(unitObject);
            }
            else if (edit.Name == editSectionH1.Name)
            {
                OnSectionValueChanged(unitObject);
            }
            else if (edit.Name == editSectionL1.Name)
            {
                OnSectionValueChanged(unitObject);
            }
            else if (edit.Name == editSectionL2.Name)
            {
                OnSectionValueChanged(unitObject);
            }
            else if (edit.Name == editSpanLength.Name)
            {
                OnSpanValueChanged(unitObject);
            }
            else if (edit.Name == editSupportLeft.Name)
            {
                OnSpanValueChanged(unitObject);
            }
            else if (edit.Name == editSupportRight.Name)
            {
                OnSpanValueChanged(unitObject);
            }
            eventsEnabled = true;
        }

        /// <summary>
        /// The length or width is stored at the current span's index; a support change also resets
        /// the span length's minimum. RefreshAll then recomputes the total length, stores the
        /// geometry and redraws.
        /// </summary>
        private void OnSpanValueChanged(Autodesk.REX.Controls.Common.IUnitObject unitObject)
        {
            REXEditBox edit = (REXEditBox)unitObject;
            if (edit.Name == editSpanLength.Name)
            {
                spanLengths[currentSpan - 1] = dfm.GetDataBase(editSpanLength);
            }
            if (edit.Name == editSupportLeft.Name)
            {
                supportWidths[currentSpan - 1] = dfm.GetDataBase(editSupportLeft);
                dfm.SetBaseMinValue(editSpanLength, true, GetMinSpanLength((int)numSpanNumber.Value) + Tolerance);
            }
            if (edit.Name == editSupportRight.Name)
            {
                supportWidths[currentSpan] = dfm.GetDataBase(editSupportRight);
                dfm.SetBaseMinValue(editSpanLength, true, GetMinSpanLength((int)numSpanNumber.Value) + Tolerance);
            }
            RefreshAll();
        }

        private void OnSectionValueChanged(Autodesk.REX.Controls.Common.IUnitObject unitObject)
        {
            UpdateSectionLimits(unitObject);
        }

        /// <summary>
        /// Keeps the T-flange limits consistent: L1 + L2 must stay below B and H1 below H, each by
        /// Tolerance, with the limits enabled only for the T-shape. Example: B = 0.40 and L2 = 0.10
        /// cap L1 at 0.299. When one of L1 or L2 is below Tolerance, the other gets a minimum of
        /// Tolerance, so both cannot be 0. Exceptions are ignored, so one failed limit does not
        /// stop the next.
        /// </summary>
        private void UpdateSectionLimits(Autodesk.REX.Controls.Common.IUnitObject unitObject)
        {
            REXEditBox edit = (REXEditBox)unitObject;
            if (edit.Name == editSectionB.Name)
            {
                try
                {
                    dfm.SetBaseMaxValue(editSectionL1, (sectionType == eBeamSection.Tshape), dfm.GetDataBase(editSectionB) - dfm.GetDataBase(editSectionL2) - Tolerance);
                }
                catch { }
                try
                {
                    dfm.SetBaseMaxValue(editSectionL2, (sectionType == eBeamSection.Tshape), (dfm.GetDataBase(editSectionB) - dfm.GetDataBase(editSectionL1) - Tolerance));
                }
                catch { }
            }
            else if (edit.Name == editSectionH.Name)
            {
                try
                {
                    dfm.SetBaseMaxValue(editSectionH1, (sectionType == eBeamSection.Tshape), (dfm.GetDataBase(editSectionH) - Tolerance));
                }
                catch { }
            }
            else if (edit.Name == editSectionL1.Name)
            {
                try
                {
                    double L1 = dfm.GetDataBase(editSectionL1);
                    dfm.SetBaseMaxValue(editSectionL2, (sectionType == eBeamSection.Tshape), (dfm.GetDataBase(editSectionB) - L1 - Tolerance));
                    dfm.SetBaseMinValue(editSectionL2, (sectionType == eBeamSection.Tshape), (L1 < Tolerance ? Tolerance : 0));
                }
                catch { }
            }
            else if (edit.Name == editSectionL2.Name)
            {
                try
                {
                    double L2 = dfm.GetDataBase(editSectionL2);
                    dfm.SetBaseMaxValue(editSectionL1, (sectionType == eBeamSection.Tshape), (dfm.GetDataBase(editSectionB) - L2 - Tolerance));
                    dfm.SetBaseMinValue(editSectionL1, (sectionType == eBeamSection.Tshape), (L2 < Tolerance ? Tolerance : 0));
                }
                catch { }
            }
        }
    }
}
