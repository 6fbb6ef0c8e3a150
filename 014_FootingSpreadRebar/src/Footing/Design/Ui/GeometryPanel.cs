#region Using Directives

using System.Collections.Generic;
using System;
using System.Windows.Forms;
using REX.Common;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Common.Engine.Controls;
using FootingSpreadExtension;
using REX.DReinfFootingSpread;
using FootingReinforcement;
#endregion

using RexExtensions;
using ImageComboControls;
namespace Footing.Design.Ui
{
    internal class GeometryPanel : REXExtensionControl
    {
        #region Fields
        private System.ComponentModel.IContainer components;
        private Autodesk.REX.Controls.REXPictureBox picFooting;
        private System.Windows.Forms.GroupBox grpIdentification;
        private System.Windows.Forms.NumericUpDown numElementCount;
        private System.Windows.Forms.CheckBox chkAddElement;
        private Autodesk.REX.Controls.REXEditBox editElementName;
        private System.Windows.Forms.Label lblElementCount;
        private System.Windows.Forms.Label lblElementName;
        private System.Windows.Forms.GroupBox grpDescription;
        private REX.Common.Engine.Controls.REXIndexLabel rilAxisY;
        private Autodesk.REX.Controls.REXEditBox editAxisY;
        private Autodesk.REX.Controls.REXEditBox editAxisX;
        private REX.Common.Engine.Controls.REXIndexLabel rilLevel;
        private Autodesk.REX.Controls.REXEditBox editLevel;
        private System.Windows.Forms.GroupBox grpGeometry;
        private System.Windows.Forms.Label lblColumn;
        private ImageComboBox cboimgColumnShape;
        private System.Windows.Forms.Label lblFoot;
        private ImageComboBox cboimgFootShape;
        private Autodesk.REX.Controls.REXEditBox editGeomB;
        private Autodesk.REX.Controls.REXEditBox editGeomYf;
        private Autodesk.REX.Controls.REXEditBox editGeomBf;
        private Autodesk.REX.Controls.REXEditBox editGeomYcRect;
        private Autodesk.REX.Controls.REXEditBox editGeomColB;
        private Autodesk.REX.Controls.REXEditBox editGeomA;
        private Autodesk.REX.Controls.REXEditBox editGeomXf;
        private Autodesk.REX.Controls.REXEditBox editGeomAf;
        private Autodesk.REX.Controls.REXEditBox editGeomXcRect;
        private Autodesk.REX.Controls.REXEditBox editGeomColA;
        private Autodesk.REX.Controls.REXEditBox editGeomHtc;
        private Autodesk.REX.Controls.REXEditBox editGeomHfRect;
        private Autodesk.REX.Controls.REXEditBox editGeomHRect;
        private REX.Common.Engine.Controls.REXIndexLabel rilGeomA;
        private REX.Common.Engine.Controls.REXIndexLabel rilGeomBf;
        private REX.Common.Engine.Controls.REXIndexLabel rilGeomAf;
        private REX.Common.Engine.Controls.REXIndexLabel rilGeomB;
        private REX.Common.Engine.Controls.REXIndexLabel rilGeomYf;
        private REX.Common.Engine.Controls.REXIndexLabel rilGeomXf;
        private REX.Common.Engine.Controls.REXIndexLabel rilGeomXc;
        private REX.Common.Engine.Controls.REXIndexLabel rilGeomColA;
        private REX.Common.Engine.Controls.REXIndexLabel rilGeomYc;
        private REX.Common.Engine.Controls.REXIndexLabel rilGeomColB;
        private REX.Common.Engine.Controls.REXIndexLabel rilGeomHtc;
        private REX.Common.Engine.Controls.REXIndexLabel rilGeomHf;
        private REX.Common.Engine.Controls.REXIndexLabel rilGeomH;
        private System.Windows.Forms.GroupBox grpSteelColumn;
        private REX.Common.Engine.Controls.REXIndexLabel rilSteelColH;
        private Autodesk.REX.Controls.REXEditBox editGeomColHs;
        private System.Windows.Forms.CheckBox chkSteelColumn;
        private REX.Common.Engine.Controls.REXIndexLabel rexIndexLabel1;
        private System.Windows.Forms.Button btnSteelColumn;
        private System.Windows.Forms.ComboBox cboSteelColumn;
        private System.Windows.Forms.ImageList imglistFootType;
        private System.Windows.Forms.ImageList imglistColumnType;
        private REX.Common.Engine.Controls.REXIndexLabel rilGeomColD;
        private Autodesk.REX.Controls.REXEditBox editGeomColD;
        private Autodesk.REX.Controls.REXEditBox editGeomYcRound;
        private Autodesk.REX.Controls.REXEditBox editGeomXcRound;
        private Autodesk.REX.Controls.REXEditBox editGeomHfTrap;
        private Autodesk.REX.Controls.REXEditBox editGeomHTrap;

        bool isInitialized;
        bool eventsEnabled;
        private ExtensionHost extension;
        FootingReinforcementData data;
        REXDFM dfm;
        TypeFooting footingType;
        TypeColumn columnType;
        bool isFormworkContext;
        bool isCreate3dContext;
        double minimumDimension = 0.0005;
        #endregion

        #region Constructors

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="Ext"></param>
        public GeometryPanel(REXExtension Ext) : base(Ext)
        {
            {
                isInitialized = false;
                eventsEnabled = false;
                InitializeComponent();

                isFormworkContext = Ext.ExtensionContext.Control.RunContext == "SOLRADEXFormwork";
                isCreate3dContext = Ext.ExtensionContext.Control.RunContext == "SOLRADEXCreate3d" || Ext.ExtensionContext.Control.RunContext == "SOLRADEXCreate3dShape";

                extension = (ExtensionHost)ThisExtension;
                data = extension.GetData();

                dfm = ThisExtension.DFM;
                dfm.ControlUnitObjectOk += new REXDFM.EventHandlerChange(OnUnitObjectOk);
                dfm.ControlUnitObjectError += new REXDFM.EventHandlerChange(OnUnitObjectError);

                rilGeomColD.Location = rilGeomColA.Location;
                editGeomColD.Location = editGeomColA.Location;
                editGeomXcRound.Location = editGeomXcRect.Location;
                editGeomYcRound.Location = editGeomYcRect.Location;
                editGeomHTrap.Location = editGeomHRect.Location;
                editGeomHfTrap.Location = editGeomHfRect.Location;
            }
        }
        #endregion Constructors
        #region Methods

        static GeometryPanel()
        {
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
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GeometryPanel));
            this.picFooting = new Autodesk.REX.Controls.REXPictureBox();
            this.grpIdentification = new System.Windows.Forms.GroupBox();
            this.numElementCount = new System.Windows.Forms.NumericUpDown();
            this.chkAddElement = new System.Windows.Forms.CheckBox();
            this.editElementName = new Autodesk.REX.Controls.REXEditBox();
            this.lblElementCount = new System.Windows.Forms.Label();
            this.lblElementName = new System.Windows.Forms.Label();
            this.grpDescription = new System.Windows.Forms.GroupBox();
            this.rilAxisY = new REX.Common.Engine.Controls.REXIndexLabel();
            this.editAxisY = new Autodesk.REX.Controls.REXEditBox();
            this.rexIndexLabel1 = new REX.Common.Engine.Controls.REXIndexLabel();
            this.editAxisX = new Autodesk.REX.Controls.REXEditBox();
            this.rilLevel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.editLevel = new Autodesk.REX.Controls.REXEditBox();
            this.grpGeometry = new System.Windows.Forms.GroupBox();
            this.editGeomHfTrap = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomHTrap = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomYcRound = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomXcRound = new Autodesk.REX.Controls.REXEditBox();
            this.rilGeomColD = new REX.Common.Engine.Controls.REXIndexLabel();
            this.editGeomColD = new Autodesk.REX.Controls.REXEditBox();
            this.rilGeomHtc = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rilGeomHf = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rilGeomH = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rilGeomColB = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rilGeomColA = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rilGeomYc = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rilGeomXc = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rilGeomYf = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rilGeomXf = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rilGeomBf = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rilGeomAf = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rilGeomB = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rilGeomA = new REX.Common.Engine.Controls.REXIndexLabel();
            this.editGeomB = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomYf = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomBf = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomYcRect = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomColB = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomA = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomXf = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomAf = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomXcRect = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomColA = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomHtc = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomHfRect = new Autodesk.REX.Controls.REXEditBox();
            this.editGeomHRect = new Autodesk.REX.Controls.REXEditBox();
            this.lblColumn = new System.Windows.Forms.Label();
            this.cboimgColumnShape = new ImageComboBox();
            this.lblFoot = new System.Windows.Forms.Label();
            this.cboimgFootShape = new ImageComboBox();
            this.grpSteelColumn = new System.Windows.Forms.GroupBox();
            this.btnSteelColumn = new System.Windows.Forms.Button();
            this.cboSteelColumn = new System.Windows.Forms.ComboBox();
            this.rilSteelColH = new REX.Common.Engine.Controls.REXIndexLabel();
            this.editGeomColHs = new Autodesk.REX.Controls.REXEditBox();
            this.chkSteelColumn = new System.Windows.Forms.CheckBox();
            this.imglistFootType = new System.Windows.Forms.ImageList(this.components);
            this.imglistColumnType = new System.Windows.Forms.ImageList(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.picFooting)).BeginInit();
            this.grpIdentification.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numElementCount)).BeginInit();
            this.grpDescription.SuspendLayout();
            this.grpGeometry.SuspendLayout();
            this.grpSteelColumn.SuspendLayout();
            this.SuspendLayout();
            // 
            // picFooting
            // 
            this.picFooting.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.picFooting, "picFooting");
            this.picFooting.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.picFooting.InitialImage = null;
            this.picFooting.Name = "picFooting";
            this.picFooting.TabStop = false;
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
            // editElementName
            // 
            this.editElementName.BackColor = System.Drawing.SystemColors.Window;
            this.editElementName.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editElementName.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editElementName.Complex = false;
            this.editElementName.ComplexSeparator = ",";
            this.editElementName.ComplexSpaceSeparator = false;
            this.editElementName.ComplexUnitOnEnd = false;
            this.editElementName.CorrectValue = "";
            this.editElementName.DataType = Autodesk.REX.Controls.Common.EControlType.Text;
            this.editElementName.Epsilon = 0;
            this.editElementName.InvalidCharacters = "";
            resources.ApplyResources(this.editElementName, "editElementName");
            this.editElementName.MaxTokens = 0;
            this.editElementName.MinTokens = 0;
            this.editElementName.Name = "editElementName";
            this.editElementName.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editElementName.OriginalTextOnEnter = false;
            this.editElementName.RangeMax = 0;
            this.editElementName.RangeMin = 0;
            this.editElementName.RememberCorrect = false;
            this.editElementName.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editElementName.RoundingIncrement = 1E-08;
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
            // grpDescription
            // 
            this.grpDescription.Controls.Add(this.rilAxisY);
            this.grpDescription.Controls.Add(this.editAxisY);
            this.grpDescription.Controls.Add(this.rexIndexLabel1);
            this.grpDescription.Controls.Add(this.editAxisX);
            this.grpDescription.Controls.Add(this.rilLevel);
            this.grpDescription.Controls.Add(this.editLevel);
            resources.ApplyResources(this.grpDescription, "grpDescription");
            this.grpDescription.Name = "grpDescription";
            this.grpDescription.TabStop = false;
            // 
            // rilAxisY
            // 
            resources.ApplyResources(this.rilAxisY, "rilAxisY");
            this.rilAxisY.IndexCoeff = 0.9;
            this.rilAxisY.LeftAlign = false;
            this.rilAxisY.Name = "rilAxisY";
            // 
            // editAxisY
            // 
            this.editAxisY.BackColor = System.Drawing.Color.LightCoral;
            this.editAxisY.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editAxisY.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editAxisY.Complex = false;
            this.editAxisY.ComplexSeparator = ",";
            this.editAxisY.ComplexSpaceSeparator = false;
            this.editAxisY.ComplexUnitOnEnd = false;
            this.editAxisY.CorrectValue = "";
            this.editAxisY.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editAxisY.Epsilon = 0;
            this.editAxisY.InvalidCharacters = "";
            resources.ApplyResources(this.editAxisY, "editAxisY");
            this.editAxisY.MaxTokens = 0;
            this.editAxisY.MinTokens = 0;
            this.editAxisY.Name = "editAxisY";
            this.editAxisY.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editAxisY.OriginalTextOnEnter = false;
            this.editAxisY.RangeMax = 0;
            this.editAxisY.RangeMin = 0;
            this.editAxisY.RememberCorrect = false;
            this.editAxisY.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editAxisY.RoundingIncrement = 0.01;
            this.editAxisY.Separator = ".";
            this.editAxisY.Tag = "";
            // 
            // rexIndexLabel1
            // 
            resources.ApplyResources(this.rexIndexLabel1, "rexIndexLabel1");
            this.rexIndexLabel1.IndexCoeff = 0.9;
            this.rexIndexLabel1.LeftAlign = false;
            this.rexIndexLabel1.Name = "rexIndexLabel1";
            // 
            // editAxisX
            // 
            this.editAxisX.BackColor = System.Drawing.Color.LightCoral;
            this.editAxisX.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editAxisX.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editAxisX.Complex = false;
            this.editAxisX.ComplexSeparator = ",";
            this.editAxisX.ComplexSpaceSeparator = false;
            this.editAxisX.ComplexUnitOnEnd = false;
            this.editAxisX.CorrectValue = "";
            this.editAxisX.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editAxisX.Epsilon = 0;
            this.editAxisX.InvalidCharacters = "";
            resources.ApplyResources(this.editAxisX, "editAxisX");
            this.editAxisX.MaxTokens = 0;
            this.editAxisX.MinTokens = 0;
            this.editAxisX.Name = "editAxisX";
            this.editAxisX.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editAxisX.OriginalTextOnEnter = false;
            this.editAxisX.RangeMax = 0;
            this.editAxisX.RangeMin = 0;
            this.editAxisX.RememberCorrect = false;
            this.editAxisX.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editAxisX.RoundingIncrement = 0.01;
            this.editAxisX.Separator = ".";
            this.editAxisX.Tag = "";
            // 
            // rilLevel
            // 
            resources.ApplyResources(this.rilLevel, "rilLevel");
            this.rilLevel.IndexCoeff = 0.9;
            this.rilLevel.LeftAlign = false;
            this.rilLevel.Name = "rilLevel";
            // 
            // editLevel
            // 
            this.editLevel.BackColor = System.Drawing.Color.LightCoral;
            this.editLevel.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editLevel.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editLevel.Complex = false;
            this.editLevel.ComplexSeparator = ",";
            this.editLevel.ComplexSpaceSeparator = false;
            this.editLevel.ComplexUnitOnEnd = false;
            this.editLevel.CorrectValue = "";
            this.editLevel.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editLevel.Epsilon = 0;
            this.editLevel.InvalidCharacters = "";
            resources.ApplyResources(this.editLevel, "editLevel");
            this.editLevel.MaxTokens = 0;
            this.editLevel.MinTokens = 0;
            this.editLevel.Name = "editLevel";
            this.editLevel.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editLevel.OriginalTextOnEnter = false;
            this.editLevel.RangeMax = 0;
            this.editLevel.RangeMin = 0;
            this.editLevel.RememberCorrect = false;
            this.editLevel.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editLevel.RoundingIncrement = 0.01;
            this.editLevel.Separator = ".";
            this.editLevel.Tag = "UC_SectionDim";
            // 
            // grpGeometry
            // 
            this.grpGeometry.Controls.Add(this.editGeomHfTrap);
            this.grpGeometry.Controls.Add(this.editGeomHTrap);
            this.grpGeometry.Controls.Add(this.editGeomYcRound);
            this.grpGeometry.Controls.Add(this.editGeomXcRound);
            this.grpGeometry.Controls.Add(this.rilGeomColD);
            this.grpGeometry.Controls.Add(this.editGeomColD);
            this.grpGeometry.Controls.Add(this.rilGeomHtc);
            this.grpGeometry.Controls.Add(this.rilGeomHf);
            this.grpGeometry.Controls.Add(this.rilGeomH);
            this.grpGeometry.Controls.Add(this.rilGeomColB);
            this.grpGeometry.Controls.Add(this.rilGeomColA);
            this.grpGeometry.Controls.Add(this.rilGeomYc);
            this.grpGeometry.Controls.Add(this.rilGeomXc);
            this.grpGeometry.Controls.Add(this.rilGeomYf);
            this.grpGeometry.Controls.Add(this.rilGeomXf);
            this.grpGeometry.Controls.Add(this.rilGeomBf);
            this.grpGeometry.Controls.Add(this.rilGeomAf);
            this.grpGeometry.Controls.Add(this.rilGeomB);
            this.grpGeometry.Controls.Add(this.rilGeomA);
            this.grpGeometry.Controls.Add(this.editGeomB);
            this.grpGeometry.Controls.Add(this.editGeomYf);
            this.grpGeometry.Controls.Add(this.editGeomBf);
            this.grpGeometry.Controls.Add(this.editGeomYcRect);
            this.grpGeometry.Controls.Add(this.editGeomColB);
            this.grpGeometry.Controls.Add(this.editGeomA);
            this.grpGeometry.Controls.Add(this.editGeomXf);
            this.grpGeometry.Controls.Add(this.editGeomAf);
            this.grpGeometry.Controls.Add(this.editGeomXcRect);
            this.grpGeometry.Controls.Add(this.editGeomColA);
            this.grpGeometry.Controls.Add(this.editGeomHtc);
            this.grpGeometry.Controls.Add(this.editGeomHfRect);
            this.grpGeometry.Controls.Add(this.editGeomHRect);
            this.grpGeometry.Controls.Add(this.lblColumn);
            this.grpGeometry.Controls.Add(this.cboimgColumnShape);
            this.grpGeometry.Controls.Add(this.lblFoot);
            this.grpGeometry.Controls.Add(this.cboimgFootShape);
            resources.ApplyResources(this.grpGeometry, "grpGeometry");
            this.grpGeometry.Name = "grpGeometry";
            this.grpGeometry.TabStop = false;
            // 
            // editGeomHfTrap
            // 
            this.editGeomHfTrap.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomHfTrap.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomHfTrap.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomHfTrap.Complex = false;
            this.editGeomHfTrap.ComplexSeparator = ",";
            this.editGeomHfTrap.ComplexSpaceSeparator = false;
            this.editGeomHfTrap.ComplexUnitOnEnd = false;
            this.editGeomHfTrap.CorrectValue = "";
            this.editGeomHfTrap.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomHfTrap.Epsilon = 0;
            this.editGeomHfTrap.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomHfTrap, "editGeomHfTrap");
            this.editGeomHfTrap.MaxTokens = 0;
            this.editGeomHfTrap.MinTokens = 0;
            this.editGeomHfTrap.Name = "editGeomHfTrap";
            this.editGeomHfTrap.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomHfTrap.OriginalTextOnEnter = false;
            this.editGeomHfTrap.RangeMax = 0;
            this.editGeomHfTrap.RangeMin = 0;
            this.editGeomHfTrap.RememberCorrect = false;
            this.editGeomHfTrap.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomHfTrap.RoundingIncrement = 0.01;
            this.editGeomHfTrap.Separator = ".";
            this.editGeomHfTrap.Tag = "UC_SectionDim";
            // 
            // editGeomHTrap
            // 
            this.editGeomHTrap.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomHTrap.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomHTrap.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomHTrap.Complex = false;
            this.editGeomHTrap.ComplexSeparator = ",";
            this.editGeomHTrap.ComplexSpaceSeparator = false;
            this.editGeomHTrap.ComplexUnitOnEnd = false;
            this.editGeomHTrap.CorrectValue = "";
            this.editGeomHTrap.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomHTrap.Epsilon = 0;
            this.editGeomHTrap.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomHTrap, "editGeomHTrap");
            this.editGeomHTrap.MaxTokens = 0;
            this.editGeomHTrap.MinTokens = 0;
            this.editGeomHTrap.Name = "editGeomHTrap";
            this.editGeomHTrap.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomHTrap.OriginalTextOnEnter = false;
            this.editGeomHTrap.RangeMax = 0;
            this.editGeomHTrap.RangeMin = 0;
            this.editGeomHTrap.RememberCorrect = false;
            this.editGeomHTrap.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomHTrap.RoundingIncrement = 0.01;
            this.editGeomHTrap.Separator = ".";
            this.editGeomHTrap.Tag = "UC_SectionDim";
            // 
            // editGeomYcRound
            // 
            this.editGeomYcRound.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomYcRound.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomYcRound.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomYcRound.Complex = false;
            this.editGeomYcRound.ComplexSeparator = ",";
            this.editGeomYcRound.ComplexSpaceSeparator = false;
            this.editGeomYcRound.ComplexUnitOnEnd = false;
            this.editGeomYcRound.CorrectValue = "";
            this.editGeomYcRound.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomYcRound.Epsilon = 0;
            this.editGeomYcRound.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomYcRound, "editGeomYcRound");
            this.editGeomYcRound.MaxTokens = 0;
            this.editGeomYcRound.MinTokens = 0;
            this.editGeomYcRound.Name = "editGeomYcRound";
            this.editGeomYcRound.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomYcRound.OriginalTextOnEnter = false;
            this.editGeomYcRound.RangeMax = 0;
            this.editGeomYcRound.RangeMin = 0;
            this.editGeomYcRound.RememberCorrect = false;
            this.editGeomYcRound.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomYcRound.RoundingIncrement = 0.01;
            this.editGeomYcRound.Separator = ".";
            this.editGeomYcRound.Tag = "UC_SectionDim";
            // 
            // editGeomXcRound
            // 
            this.editGeomXcRound.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomXcRound.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomXcRound.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomXcRound.Complex = false;
            this.editGeomXcRound.ComplexSeparator = ",";
            this.editGeomXcRound.ComplexSpaceSeparator = false;
            this.editGeomXcRound.ComplexUnitOnEnd = false;
            this.editGeomXcRound.CorrectValue = "";
            this.editGeomXcRound.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomXcRound.Epsilon = 0;
            this.editGeomXcRound.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomXcRound, "editGeomXcRound");
            this.editGeomXcRound.MaxTokens = 0;
            this.editGeomXcRound.MinTokens = 0;
            this.editGeomXcRound.Name = "editGeomXcRound";
            this.editGeomXcRound.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomXcRound.OriginalTextOnEnter = false;
            this.editGeomXcRound.RangeMax = 0;
            this.editGeomXcRound.RangeMin = 0;
            this.editGeomXcRound.RememberCorrect = false;
            this.editGeomXcRound.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomXcRound.RoundingIncrement = 0.01;
            this.editGeomXcRound.Separator = ".";
            this.editGeomXcRound.Tag = "UC_SectionDim";
            // 
            // rilGeomColD
            // 
            resources.ApplyResources(this.rilGeomColD, "rilGeomColD");
            this.rilGeomColD.IndexCoeff = 0.9;
            this.rilGeomColD.LeftAlign = false;
            this.rilGeomColD.Name = "rilGeomColD";
            // 
            // editGeomColD
            // 
            this.editGeomColD.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomColD.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomColD.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomColD.Complex = false;
            this.editGeomColD.ComplexSeparator = ",";
            this.editGeomColD.ComplexSpaceSeparator = false;
            this.editGeomColD.ComplexUnitOnEnd = false;
            this.editGeomColD.CorrectValue = "";
            this.editGeomColD.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomColD.Epsilon = 0;
            this.editGeomColD.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomColD, "editGeomColD");
            this.editGeomColD.MaxTokens = 0;
            this.editGeomColD.MinTokens = 0;
            this.editGeomColD.Name = "editGeomColD";
            this.editGeomColD.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomColD.OriginalTextOnEnter = false;
            this.editGeomColD.RangeMax = 0;
            this.editGeomColD.RangeMin = 0;
            this.editGeomColD.RememberCorrect = false;
            this.editGeomColD.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomColD.RoundingIncrement = 0.01;
            this.editGeomColD.Separator = ".";
            this.editGeomColD.Tag = "UC_SectionDim";
            // 
            // rilGeomHtc
            // 
            resources.ApplyResources(this.rilGeomHtc, "rilGeomHtc");
            this.rilGeomHtc.IndexCoeff = 0.9;
            this.rilGeomHtc.LeftAlign = false;
            this.rilGeomHtc.Name = "rilGeomHtc";
            // 
            // rilGeomHf
            // 
            resources.ApplyResources(this.rilGeomHf, "rilGeomHf");
            this.rilGeomHf.IndexCoeff = 0.9;
            this.rilGeomHf.LeftAlign = false;
            this.rilGeomHf.Name = "rilGeomHf";
            // 
            // rilGeomH
            // 
            resources.ApplyResources(this.rilGeomH, "rilGeomH");
            this.rilGeomH.IndexCoeff = 0.9;
            this.rilGeomH.LeftAlign = false;
            this.rilGeomH.Name = "rilGeomH";
            // 
            // rilGeomColB
            // 
            resources.ApplyResources(this.rilGeomColB, "rilGeomColB");
            this.rilGeomColB.IndexCoeff = 0.9;
            this.rilGeomColB.LeftAlign = false;
            this.rilGeomColB.Name = "rilGeomColB";
            // 
            // rilGeomColA
            // 
            resources.ApplyResources(this.rilGeomColA, "rilGeomColA");
            this.rilGeomColA.IndexCoeff = 0.9;
            this.rilGeomColA.LeftAlign = false;
            this.rilGeomColA.Name = "rilGeomColA";
            // 
            // rilGeomYc
            // 
            resources.ApplyResources(this.rilGeomYc, "rilGeomYc");
            this.rilGeomYc.IndexCoeff = 0.9;
            this.rilGeomYc.LeftAlign = false;
            this.rilGeomYc.Name = "rilGeomYc";
            // 
            // rilGeomXc
            // 
            resources.ApplyResources(this.rilGeomXc, "rilGeomXc");
            this.rilGeomXc.IndexCoeff = 0.9;
            this.rilGeomXc.LeftAlign = false;
            this.rilGeomXc.Name = "rilGeomXc";
            // 
            // rilGeomYf
            // 
            resources.ApplyResources(this.rilGeomYf, "rilGeomYf");
            this.rilGeomYf.IndexCoeff = 0.9;
            this.rilGeomYf.LeftAlign = false;
            this.rilGeomYf.Name = "rilGeomYf";
            // 
            // rilGeomXf
            // 
            resources.ApplyResources(this.rilGeomXf, "rilGeomXf");
            this.rilGeomXf.IndexCoeff = 0.9;
            this.rilGeomXf.LeftAlign = false;
            this.rilGeomXf.Name = "rilGeomXf";
            // 
            // rilGeomBf
            // 
            resources.ApplyResources(this.rilGeomBf, "rilGeomBf");
            this.rilGeomBf.IndexCoeff = 0.9;
            this.rilGeomBf.LeftAlign = false;
            this.rilGeomBf.Name = "rilGeomBf";
            // 
            // rilGeomAf
            // 
            resources.ApplyResources(this.rilGeomAf, "rilGeomAf");
            this.rilGeomAf.IndexCoeff = 0.9;
            this.rilGeomAf.LeftAlign = false;
            this.rilGeomAf.Name = "rilGeomAf";
            // 
            // rilGeomB
            // 
            resources.ApplyResources(this.rilGeomB, "rilGeomB");
            this.rilGeomB.IndexCoeff = 0.9;
            this.rilGeomB.LeftAlign = false;
            this.rilGeomB.Name = "rilGeomB";
            // 
            // rilGeomA
            // 
            resources.ApplyResources(this.rilGeomA, "rilGeomA");
            this.rilGeomA.IndexCoeff = 0.9;
            this.rilGeomA.LeftAlign = false;
            this.rilGeomA.Name = "rilGeomA";
            // 
            // editGeomB
            // 
            this.editGeomB.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomB.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomB.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomB.Complex = false;
            this.editGeomB.ComplexSeparator = ",";
            this.editGeomB.ComplexSpaceSeparator = false;
            this.editGeomB.ComplexUnitOnEnd = false;
            this.editGeomB.CorrectValue = "";
            this.editGeomB.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomB.Epsilon = 0;
            this.editGeomB.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomB, "editGeomB");
            this.editGeomB.MaxTokens = 0;
            this.editGeomB.MinTokens = 0;
            this.editGeomB.Name = "editGeomB";
            this.editGeomB.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomB.OriginalTextOnEnter = false;
            this.editGeomB.RangeMax = 0;
            this.editGeomB.RangeMin = 0;
            this.editGeomB.RememberCorrect = false;
            this.editGeomB.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomB.RoundingIncrement = 0.01;
            this.editGeomB.Separator = ".";
            this.editGeomB.Tag = "UC_SectionDim";
            // 
            // editGeomYf
            // 
            this.editGeomYf.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomYf.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomYf.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomYf.Complex = false;
            this.editGeomYf.ComplexSeparator = ",";
            this.editGeomYf.ComplexSpaceSeparator = false;
            this.editGeomYf.ComplexUnitOnEnd = false;
            this.editGeomYf.CorrectValue = "";
            this.editGeomYf.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomYf.Epsilon = 0;
            this.editGeomYf.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomYf, "editGeomYf");
            this.editGeomYf.MaxTokens = 0;
            this.editGeomYf.MinTokens = 0;
            this.editGeomYf.Name = "editGeomYf";
            this.editGeomYf.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomYf.OriginalTextOnEnter = false;
            this.editGeomYf.RangeMax = 0;
            this.editGeomYf.RangeMin = 0;
            this.editGeomYf.RememberCorrect = false;
            this.editGeomYf.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomYf.RoundingIncrement = 0.01;
            this.editGeomYf.Separator = ".";
            this.editGeomYf.Tag = "UC_SectionDim";
            // 
            // editGeomBf
            // 
            this.editGeomBf.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomBf.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomBf.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomBf.Complex = false;
            this.editGeomBf.ComplexSeparator = ",";
            this.editGeomBf.ComplexSpaceSeparator = false;
            this.editGeomBf.ComplexUnitOnEnd = false;
            this.editGeomBf.CorrectValue = "";
            this.editGeomBf.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomBf.Epsilon = 0;
            this.editGeomBf.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomBf, "editGeomBf");
            this.editGeomBf.MaxTokens = 0;
            this.editGeomBf.MinTokens = 0;
            this.editGeomBf.Name = "editGeomBf";
            this.editGeomBf.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomBf.OriginalTextOnEnter = false;
            this.editGeomBf.RangeMax = 0;
            this.editGeomBf.RangeMin = 0;
            this.editGeomBf.RememberCorrect = false;
            this.editGeomBf.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomBf.RoundingIncrement = 0.01;
            this.editGeomBf.Separator = ".";
            this.editGeomBf.Tag = "UC_SectionDim";
            // 
            // editGeomYcRect
            // 
            this.editGeomYcRect.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomYcRect.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomYcRect.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomYcRect.Complex = false;
            this.editGeomYcRect.ComplexSeparator = ",";
            this.editGeomYcRect.ComplexSpaceSeparator = false;
            this.editGeomYcRect.ComplexUnitOnEnd = false;
            this.editGeomYcRect.CorrectValue = "";
            this.editGeomYcRect.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomYcRect.Epsilon = 0;
            this.editGeomYcRect.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomYcRect, "editGeomYcRect");
            this.editGeomYcRect.MaxTokens = 0;
            this.editGeomYcRect.MinTokens = 0;
            this.editGeomYcRect.Name = "editGeomYcRect";
            this.editGeomYcRect.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomYcRect.OriginalTextOnEnter = false;
            this.editGeomYcRect.RangeMax = 0;
            this.editGeomYcRect.RangeMin = 0;
            this.editGeomYcRect.RememberCorrect = false;
            this.editGeomYcRect.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomYcRect.RoundingIncrement = 0.01;
            this.editGeomYcRect.Separator = ".";
            this.editGeomYcRect.Tag = "UC_SectionDim";
            // 
            // editGeomColB
            // 
            this.editGeomColB.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomColB.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomColB.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomColB.Complex = false;
            this.editGeomColB.ComplexSeparator = ",";
            this.editGeomColB.ComplexSpaceSeparator = false;
            this.editGeomColB.ComplexUnitOnEnd = false;
            this.editGeomColB.CorrectValue = "";
            this.editGeomColB.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomColB.Epsilon = 0;
            this.editGeomColB.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomColB, "editGeomColB");
            this.editGeomColB.MaxTokens = 0;
            this.editGeomColB.MinTokens = 0;
            this.editGeomColB.Name = "editGeomColB";
            this.editGeomColB.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomColB.OriginalTextOnEnter = false;
            this.editGeomColB.RangeMax = 0;
            this.editGeomColB.RangeMin = 0;
            this.editGeomColB.RememberCorrect = false;
            this.editGeomColB.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomColB.RoundingIncrement = 0.01;
            this.editGeomColB.Separator = ".";
            this.editGeomColB.Tag = "UC_SectionDim";
            // 
            // editGeomA
            // 
            this.editGeomA.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomA.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomA.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomA.Complex = false;
            this.editGeomA.ComplexSeparator = ",";
            this.editGeomA.ComplexSpaceSeparator = false;
            this.editGeomA.ComplexUnitOnEnd = false;
            this.editGeomA.CorrectValue = "";
            this.editGeomA.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomA.Epsilon = 0;
            this.editGeomA.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomA, "editGeomA");
            this.editGeomA.MaxTokens = 0;
            this.editGeomA.MinTokens = 0;
            this.editGeomA.Name = "editGeomA";
            this.editGeomA.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomA.OriginalTextOnEnter = false;
            this.editGeomA.RangeMax = 0;
            this.editGeomA.RangeMin = 0;
            this.editGeomA.RememberCorrect = false;
            this.editGeomA.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomA.RoundingIncrement = 0.01;
            this.editGeomA.Separator = ".";
            this.editGeomA.Tag = "UC_SectionDim";
            // 
            // editGeomXf
            // 
            this.editGeomXf.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomXf.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomXf.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomXf.Complex = false;
            this.editGeomXf.ComplexSeparator = ",";
            this.editGeomXf.ComplexSpaceSeparator = false;
            this.editGeomXf.ComplexUnitOnEnd = false;
            this.editGeomXf.CorrectValue = "";
            this.editGeomXf.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomXf.Epsilon = 0;
            this.editGeomXf.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomXf, "editGeomXf");
            this.editGeomXf.MaxTokens = 0;
            this.editGeomXf.MinTokens = 0;
            this.editGeomXf.Name = "editGeomXf";
            this.editGeomXf.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomXf.OriginalTextOnEnter = false;
            this.editGeomXf.RangeMax = 0;
            this.editGeomXf.RangeMin = 0;
            this.editGeomXf.RememberCorrect = false;
            this.editGeomXf.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomXf.RoundingIncrement = 0.01;
            this.editGeomXf.Separator = ".";
            this.editGeomXf.Tag = "UC_SectionDim";
            // 
            // editGeomAf
            // 
            this.editGeomAf.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomAf.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomAf.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomAf.Complex = false;
            this.editGeomAf.ComplexSeparator = ",";
            this.editGeomAf.ComplexSpaceSeparator = false;
            this.editGeomAf.ComplexUnitOnEnd = false;
            this.editGeomAf.CorrectValue = "";
            this.editGeomAf.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomAf.Epsilon = 0;
            this.editGeomAf.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomAf, "editGeomAf");
            this.editGeomAf.MaxTokens = 0;
            this.editGeomAf.MinTokens = 0;
            this.editGeomAf.Name = "editGeomAf";
            this.editGeomAf.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomAf.OriginalTextOnEnter = false;
            this.editGeomAf.RangeMax = 0;
            this.editGeomAf.RangeMin = 0;
            this.editGeomAf.RememberCorrect = false;
            this.editGeomAf.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomAf.RoundingIncrement = 0.01;
            this.editGeomAf.Separator = ".";
            this.editGeomAf.Tag = "UC_SectionDim";
            // 
            // editGeomXcRect
            // 
            this.editGeomXcRect.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomXcRect.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomXcRect.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomXcRect.Complex = false;
            this.editGeomXcRect.ComplexSeparator = ",";
            this.editGeomXcRect.ComplexSpaceSeparator = false;
            this.editGeomXcRect.ComplexUnitOnEnd = false;
            this.editGeomXcRect.CorrectValue = "";
            this.editGeomXcRect.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomXcRect.Epsilon = 0;
            this.editGeomXcRect.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomXcRect, "editGeomXcRect");
            this.editGeomXcRect.MaxTokens = 0;
            this.editGeomXcRect.MinTokens = 0;
            this.editGeomXcRect.Name = "editGeomXcRect";
            this.editGeomXcRect.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomXcRect.OriginalTextOnEnter = false;
            this.editGeomXcRect.RangeMax = 0;
            this.editGeomXcRect.RangeMin = 0;
            this.editGeomXcRect.RememberCorrect = false;
            this.editGeomXcRect.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomXcRect.RoundingIncrement = 0.01;
            this.editGeomXcRect.Separator = ".";
            this.editGeomXcRect.Tag = "UC_SectionDim";
            // 
            // editGeomColA
            // 
            this.editGeomColA.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomColA.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomColA.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomColA.Complex = false;
            this.editGeomColA.ComplexSeparator = ",";
            this.editGeomColA.ComplexSpaceSeparator = false;
            this.editGeomColA.ComplexUnitOnEnd = false;
            this.editGeomColA.CorrectValue = "";
            this.editGeomColA.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomColA.Epsilon = 0;
            this.editGeomColA.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomColA, "editGeomColA");
            this.editGeomColA.MaxTokens = 0;
            this.editGeomColA.MinTokens = 0;
            this.editGeomColA.Name = "editGeomColA";
            this.editGeomColA.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomColA.OriginalTextOnEnter = false;
            this.editGeomColA.RangeMax = 0;
            this.editGeomColA.RangeMin = 0;
            this.editGeomColA.RememberCorrect = false;
            this.editGeomColA.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomColA.RoundingIncrement = 0.01;
            this.editGeomColA.Separator = ".";
            this.editGeomColA.Tag = "UC_SectionDim";
            // 
            // editGeomHtc
            // 
            this.editGeomHtc.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomHtc.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomHtc.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomHtc.Complex = false;
            this.editGeomHtc.ComplexSeparator = ",";
            this.editGeomHtc.ComplexSpaceSeparator = false;
            this.editGeomHtc.ComplexUnitOnEnd = false;
            this.editGeomHtc.CorrectValue = "";
            this.editGeomHtc.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomHtc.Epsilon = 0;
            this.editGeomHtc.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomHtc, "editGeomHtc");
            this.editGeomHtc.MaxTokens = 0;
            this.editGeomHtc.MinTokens = 0;
            this.editGeomHtc.Name = "editGeomHtc";
            this.editGeomHtc.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomHtc.OriginalTextOnEnter = false;
            this.editGeomHtc.RangeMax = 0;
            this.editGeomHtc.RangeMin = 0;
            this.editGeomHtc.RememberCorrect = false;
            this.editGeomHtc.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomHtc.RoundingIncrement = 0.01;
            this.editGeomHtc.Separator = ".";
            this.editGeomHtc.Tag = "UC_SectionDim";
            // 
            // editGeomHfRect
            // 
            this.editGeomHfRect.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomHfRect.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomHfRect.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomHfRect.Complex = false;
            this.editGeomHfRect.ComplexSeparator = ",";
            this.editGeomHfRect.ComplexSpaceSeparator = false;
            this.editGeomHfRect.ComplexUnitOnEnd = false;
            this.editGeomHfRect.CorrectValue = "";
            this.editGeomHfRect.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomHfRect.Epsilon = 0;
            this.editGeomHfRect.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomHfRect, "editGeomHfRect");
            this.editGeomHfRect.MaxTokens = 0;
            this.editGeomHfRect.MinTokens = 0;
            this.editGeomHfRect.Name = "editGeomHfRect";
            this.editGeomHfRect.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomHfRect.OriginalTextOnEnter = false;
            this.editGeomHfRect.RangeMax = 0;
            this.editGeomHfRect.RangeMin = 0;
            this.editGeomHfRect.RememberCorrect = false;
            this.editGeomHfRect.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomHfRect.RoundingIncrement = 0.01;
            this.editGeomHfRect.Separator = ".";
            this.editGeomHfRect.Tag = "UC_SectionDim";
            // 
            // editGeomHRect
            // 
            this.editGeomHRect.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomHRect.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomHRect.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomHRect.Complex = false;
            this.editGeomHRect.ComplexSeparator = ",";
            this.editGeomHRect.ComplexSpaceSeparator = false;
            this.editGeomHRect.ComplexUnitOnEnd = false;
            this.editGeomHRect.CorrectValue = "";
            this.editGeomHRect.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomHRect.Epsilon = 0;
            this.editGeomHRect.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomHRect, "editGeomHRect");
            this.editGeomHRect.MaxTokens = 0;
            this.editGeomHRect.MinTokens = 0;
            this.editGeomHRect.Name = "editGeomHRect";
            this.editGeomHRect.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomHRect.OriginalTextOnEnter = false;
            this.editGeomHRect.RangeMax = 0;
            this.editGeomHRect.RangeMin = 0;
            this.editGeomHRect.RememberCorrect = false;
            this.editGeomHRect.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomHRect.RoundingIncrement = 0.01;
            this.editGeomHRect.Separator = ".";
            this.editGeomHRect.Tag = "UC_SectionDim";
            // 
            // lblColumn
            // 
            resources.ApplyResources(this.lblColumn, "lblColumn");
            this.lblColumn.Name = "lblColumn";
            // 
            // cboimgColumnShape
            // 
            this.cboimgColumnShape.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.cboimgColumnShape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboimgColumnShape.FormattingEnabled = true;
            resources.ApplyResources(this.cboimgColumnShape, "cboimgColumnShape");
            this.cboimgColumnShape.Name = "cboimgColumnShape";
            this.cboimgColumnShape.SelectedIndexChanged += new System.EventHandler(this.cboimgColumnShape_SelectedIndexChanged);
            // 
            // lblFoot
            // 
            resources.ApplyResources(this.lblFoot, "lblFoot");
            this.lblFoot.Name = "lblFoot";
            // 
            // cboimgFootShape
            // 
            this.cboimgFootShape.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.cboimgFootShape.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboimgFootShape.FormattingEnabled = true;
            resources.ApplyResources(this.cboimgFootShape, "cboimgFootShape");
            this.cboimgFootShape.Name = "cboimgFootShape";
            this.cboimgFootShape.SelectedIndexChanged += new System.EventHandler(this.cboimgFootShape_SelectedIndexChanged);
            // 
            // grpSteelColumn
            // 
            this.grpSteelColumn.Controls.Add(this.btnSteelColumn);
            this.grpSteelColumn.Controls.Add(this.cboSteelColumn);
            this.grpSteelColumn.Controls.Add(this.rilSteelColH);
            this.grpSteelColumn.Controls.Add(this.editGeomColHs);
            this.grpSteelColumn.Controls.Add(this.chkSteelColumn);
            resources.ApplyResources(this.grpSteelColumn, "grpSteelColumn");
            this.grpSteelColumn.Name = "grpSteelColumn";
            this.grpSteelColumn.TabStop = false;
            // 
            // btnSteelColumn
            // 
            resources.ApplyResources(this.btnSteelColumn, "btnSteelColumn");
            this.btnSteelColumn.Name = "btnSteelColumn";
            this.btnSteelColumn.UseVisualStyleBackColor = true;
            this.btnSteelColumn.Click += new System.EventHandler(this.btnSteelColumn_Click);
            // 
            // cboSteelColumn
            // 
            this.cboSteelColumn.FormattingEnabled = true;
            resources.ApplyResources(this.cboSteelColumn, "cboSteelColumn");
            this.cboSteelColumn.Name = "cboSteelColumn";
            // 
            // rilSteelColH
            // 
            resources.ApplyResources(this.rilSteelColH, "rilSteelColH");
            this.rilSteelColH.IndexCoeff = 0.9;
            this.rilSteelColH.LeftAlign = false;
            this.rilSteelColH.Name = "rilSteelColH";
            // 
            // editGeomColHs
            // 
            this.editGeomColHs.BackColor = System.Drawing.Color.LightCoral;
            this.editGeomColHs.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.editGeomColHs.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.editGeomColHs.Complex = false;
            this.editGeomColHs.ComplexSeparator = ",";
            this.editGeomColHs.ComplexSpaceSeparator = false;
            this.editGeomColHs.ComplexUnitOnEnd = false;
            this.editGeomColHs.CorrectValue = "";
            this.editGeomColHs.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            this.editGeomColHs.Epsilon = 0;
            this.editGeomColHs.InvalidCharacters = "";
            resources.ApplyResources(this.editGeomColHs, "editGeomColHs");
            this.editGeomColHs.MaxTokens = 0;
            this.editGeomColHs.MinTokens = 0;
            this.editGeomColHs.Name = "editGeomColHs";
            this.editGeomColHs.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.NoOperation;
            this.editGeomColHs.OriginalTextOnEnter = false;
            this.editGeomColHs.RangeMax = 0;
            this.editGeomColHs.RangeMin = 0;
            this.editGeomColHs.RememberCorrect = false;
            this.editGeomColHs.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLOW_ALL;
            this.editGeomColHs.RoundingIncrement = 0.01;
            this.editGeomColHs.Separator = ".";
            this.editGeomColHs.Tag = "UC_SectionDim";
            // 
            // chkSteelColumn
            // 
            resources.ApplyResources(this.chkSteelColumn, "chkSteelColumn");
            this.chkSteelColumn.Name = "chkSteelColumn";
            this.chkSteelColumn.UseVisualStyleBackColor = true;
            // 
            // imglistFootType
            // 
            this.imglistFootType.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            resources.ApplyResources(this.imglistFootType, "imglistFootType");
            this.imglistFootType.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // imglistColumnType
            // 
            this.imglistColumnType.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            resources.ApplyResources(this.imglistColumnType, "imglistColumnType");
            this.imglistColumnType.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // UserControlGeomSolradex
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.grpSteelColumn);
            this.Controls.Add(this.grpGeometry);
            this.Controls.Add(this.grpDescription);
            this.Controls.Add(this.grpIdentification);
            this.Controls.Add(this.picFooting);
            this.Name = "UserControlGeomSolradex";
            ((System.ComponentModel.ISupportInitialize)(this.picFooting)).EndInit();
            this.grpIdentification.ResumeLayout(false);
            this.grpIdentification.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numElementCount)).EndInit();
            this.grpDescription.ResumeLayout(false);
            this.grpDescription.PerformLayout();
            this.grpGeometry.ResumeLayout(false);
            this.grpGeometry.PerformLayout();
            this.grpSteelColumn.ResumeLayout(false);
            this.grpSteelColumn.PerformLayout();
            this.ResumeLayout(false);

        }
        public void LoadFromModel()
        {
            #region Init External Data
            isInitialized = false;
            eventsEnabled = false;

            FillShapeCombos();
            SetTypes(data.Geometry.typeFooting, data.Geometry.typeColumn);

            SetControlValues();

            isInitialized = true;
            eventsEnabled = true;
            #endregion
        }

        public void BindToExtension()
        {
            ControlBinder.Bind(extension, this);
        }

        public void SaveToModel()
        {
            #region ElementList
            data.Identity.Name = dfm.GetDataText(editElementName);
            data.Identity.Count = (int)numElementCount.Value;
            data.Identity.AddElement = chkAddElement.Checked;
            #endregion

            #region Geometry
            ReadFootingGeometry();
            ReadColumnGeometry();
            ReadSteelColumn();
            #endregion

            #region Purpose 
            data.Geometry.BottomLevel = dfm.GetDataBase(editLevel);
            data.Geometry.AxisX = dfm.GetDataText(editAxisX);
            data.Geometry.AxisY = dfm.GetDataText(editAxisY);
            #endregion
        }


        private void SetControlValues()
        {
            RegisterUnitObjects();
            dfm.SetDataText(editElementName, data.Identity.Name);

            numElementCount.Minimum = 1;
            numElementCount.Maximum = 1000;
            numElementCount.Value = data.Identity.Count;
            chkAddElement.Checked = data.Identity.AddElement;

            dfm.SetBaseMinValue(editGeomA, true, minimumDimension);
            dfm.SetDataBase(editGeomA, data.Geometry.L_Bottom);

            dfm.SetBaseMinValue(editGeomB, true, minimumDimension);
            dfm.SetDataBase(editGeomB, data.Geometry.B_Bottom);

            dfm.SetBaseMinValue(editGeomAf, true, minimumDimension);
            dfm.SetDataBase(editGeomAf, data.Geometry.L_Top);

            dfm.SetBaseMinValue(editGeomBf, true, minimumDimension);
            dfm.SetDataBase(editGeomBf, data.Geometry.B_Top);

            dfm.SetBaseMinValue(editGeomXf, true, 0);
            dfm.SetBaseMinValue(editGeomYf, true, 0);
            dfm.SetBaseMinValue(editGeomXcRect, true, 0);
            dfm.SetBaseMinValue(editGeomXcRound, true, 0);
            dfm.SetBaseMinValue(editGeomYcRect, true, 0);
            dfm.SetBaseMinValue(editGeomYcRound, true, 0);

            //column position and dimensions - round
            if (data.Geometry.typeColumn == TypeColumn.CIRCLE)
            {
                dfm.SetDataBase(editGeomXf, data.Geometry.Xt + 2 * data.Geometry.Rad + data.Geometry.Xc - data.Geometry.L_Top);
                dfm.SetDataBase(editGeomYf, data.Geometry.Yt + 2 * data.Geometry.Rad + data.Geometry.Yc - data.Geometry.B_Top);
                dfm.SetDataBase(editGeomXcRect, data.Geometry.Xt - (0.5 * data.Geometry.L_Column - data.Geometry.Rad));
                dfm.SetDataBase(editGeomXcRound, data.Geometry.Xt);
                dfm.SetDataBase(editGeomYcRect, data.Geometry.Yt - (0.5 * data.Geometry.B_Column - data.Geometry.Rad));
                dfm.SetDataBase(editGeomYcRound, data.Geometry.Yt);
            }
            //other column
            else
            {
                dfm.SetDataBase(editGeomXf, data.Geometry.Xt + data.Geometry.L_Column + data.Geometry.Xc - data.Geometry.L_Top);
                dfm.SetDataBase(editGeomYf, data.Geometry.Yt + data.Geometry.B_Column + data.Geometry.Yc - data.Geometry.B_Top);
                dfm.SetDataBase(editGeomXcRect, data.Geometry.Xt);
                dfm.SetDataBase(editGeomXcRound, data.Geometry.Xt + (0.5 * data.Geometry.L_Column - data.Geometry.Rad));
                dfm.SetDataBase(editGeomYcRect, data.Geometry.Yt);
                dfm.SetDataBase(editGeomYcRound, data.Geometry.Yt + (0.5 * data.Geometry.B_Column - data.Geometry.Rad));
            }

            //column - other
            dfm.SetBaseMinValue(editGeomColA, true, minimumDimension);
            dfm.SetDataBase(editGeomColA, data.Geometry.L_Column);

            dfm.SetBaseMinValue(editGeomColB, true, minimumDimension);
            dfm.SetDataBase(editGeomColB, data.Geometry.B_Column);

            //column - round
            dfm.SetBaseMinValue(editGeomColD, true, minimumDimension);
            dfm.SetDataBase(editGeomColD, 2 * data.Geometry.Rad);

            //bottom height
            dfm.SetBaseMinValue(editGeomHRect, true, minimumDimension);
            dfm.SetDataBase(editGeomHRect, data.Geometry.Hadd);

            //top dimensions
            dfm.SetBaseMinValue(editGeomHfRect, true, 0);
            dfm.SetDataBase(editGeomHfRect, data.Geometry.H - data.Geometry.Hadd);

            dfm.SetBaseMinValue(editGeomHTrap, true, minimumDimension);
            dfm.SetDataBase(editGeomHTrap, data.Geometry.HaddTrap);

            dfm.SetBaseMinValue(editGeomHfTrap, true, 0);
            dfm.SetDataBase(editGeomHfTrap, data.Geometry.HTrap - data.Geometry.HaddTrap);

            dfm.SetBaseMinValue(editGeomHtc, true, 0);
            dfm.SetDataBase(editGeomHtc, data.Geometry.Htc);
            dfm.SetBaseMinValue(editGeomColHs, true, 0);
            dfm.SetDataBase(editGeomColHs, data.Geometry.Hs);

            UpdateAllLimits();

            dfm.SetDataBase(editLevel, data.Geometry.BottomLevel);
            dfm.SetDataText(editAxisX, data.Geometry.AxisX);
            dfm.SetDataText(editAxisY, data.Geometry.AxisY);

            chkSteelColumn.Checked = data.Geometry.DrawSteelColumn;
            cboSteelColumn.Text = data.Geometry.SteelSection;
            FillSteelProfiles();
        }

        private void RegisterUnitObjects()
        {
            dfm.AddUnitObject(editElementName);

            dfm.AddUnitObject(editGeomA, REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editGeomB, REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editGeomAf, REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editGeomBf, REXUnits.EnumUnits.Dimensions_SectionDim, 1);

            dfm.AddUnitObject(editGeomColA, REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editGeomColB, REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editGeomColD, REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editGeomXcRect, REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editGeomXcRound, REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editGeomXf, REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editGeomYcRect, REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editGeomYcRound, REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            dfm.AddUnitObject(editGeomYf, REXUnits.EnumUnits.Dimensions_SectionDim, 1);

            dfm.AddUnitObject(editGeomHRect, REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            dfm.AddUnitObject(editGeomHfRect, REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            dfm.AddUnitObject(editGeomHTrap, REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            dfm.AddUnitObject(editGeomHfTrap, REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            dfm.AddUnitObject(editGeomHtc, REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            dfm.AddUnitObject(editGeomColHs, REXUnits.EnumUnits.Dimensions_StructureDim, 1);

            dfm.AddUnitObject(editAxisX);
            dfm.AddUnitObject(editAxisY);
            dfm.AddUnitObject(editLevel);
        }


        private void FillShapeCombos()
        {
            imglistFootType.Images.Clear();
            imglistFootType.Images.Add(REX.DReinfFootingSpread.Resources.Images.Images.FootingRectangleIcon());
            imglistFootType.Images.Add(REX.DReinfFootingSpread.Resources.Images.Images.FootingTSectionIcon());
            imglistFootType.Images.Add(REX.DReinfFootingSpread.Resources.Images.Images.FootingTrapezoidIcon());

            cboimgFootShape.SetImageList(imglistFootType);
            cboimgFootShape.Items.Clear();
            for (int n = 0; n < cboimgFootShape.GetImageList().Images.Count; n++)
            {
                cboimgFootShape.Items.Add(new ImageComboItem(n));
            }

            imglistColumnType.Images.Clear();
            imglistColumnType.Images.Add(REX.DReinfFootingSpread.Resources.Images.Images.ColumnRectangleIcon());
            imglistColumnType.Images.Add(REX.DReinfFootingSpread.Resources.Images.Images.ColumnCircleIcon());
            if (!isCreate3dContext)
            {
                imglistColumnType.Images.Add(REX.DReinfFootingSpread.Resources.Images.Images.ColumnOtherIcon());
            }
            cboimgColumnShape.SetImageList(imglistColumnType);
            cboimgColumnShape.Items.Clear();
            for (int n = 0; n < cboimgColumnShape.GetImageList().Images.Count; n++)
            {
                cboimgColumnShape.Items.Add(new ImageComboItem(n));
            }
        }
        private void SetTypes(TypeFooting footing, TypeColumn column)
        {
            if (isCreate3dContext && column == TypeColumn.OTHER)
            {
                column = TypeColumn.RECTANGLE;
            }
            footingType = footing;
            columnType = column;
            SelectFootingCombo();
            SelectColumnCombo();
            UpdateControlsVisibility();
            UpdatePicture();
            if (!isFormworkContext)
            {
                UpdateLayout();
            }
        }
        private void UpdateLayout()
        {
            if (extension.GetReinforcementPanel() == null)
            {
                return;
            }
            REXLayoutItem item = extension.Layout.GetItem("L3");
            if (item != null)
            {
                item.Visible = footingType != TypeFooting.TRAPEZOID;
            }
            extension.Layout.Setup();
        }
        private void UpdatePicture()
        {
            if (columnType == TypeColumn.CIRCLE)
            {
                switch (footingType)
                {
                    case TypeFooting.TRAPEZOID:
                        picFooting.Image = REX.DReinfFootingSpread.Resources.Images.Images.CircleColumnTrapezoidFooting();
                        break;
                    case TypeFooting.RECTANGLE:
                        picFooting.Image = REX.DReinfFootingSpread.Resources.Images.Images.CircleColumnRectangleFooting();
                        break;
                    case TypeFooting.T_SECTION:
                        picFooting.Image = REX.DReinfFootingSpread.Resources.Images.Images.CircleColumnTSectionFooting();
                        break;
                }

            }
            else if (columnType == TypeColumn.OTHER)
            {
                switch (footingType)
                {
                    case TypeFooting.TRAPEZOID:
                        picFooting.Image = REX.DReinfFootingSpread.Resources.Images.Images.OtherColumnTrapezoidFooting();
                        break;
                    case TypeFooting.RECTANGLE:
                        picFooting.Image = REX.DReinfFootingSpread.Resources.Images.Images.OtherColumnRectangleFooting();
                        break;
                    case TypeFooting.T_SECTION:
                        picFooting.Image = REX.DReinfFootingSpread.Resources.Images.Images.OtherColumnTSectionFooting();
                        break;
                }
            }
            else if (columnType == TypeColumn.RECTANGLE)
            {
                switch (footingType)
                {
                    case TypeFooting.TRAPEZOID:
                        picFooting.Image = REX.DReinfFootingSpread.Resources.Images.Images.RectangleColumnTrapezoidFooting();
                        break;
                    case TypeFooting.RECTANGLE:
                        picFooting.Image = REX.DReinfFootingSpread.Resources.Images.Images.RectangleColumnRectangleFooting();
                        break;
                    case TypeFooting.T_SECTION:
                        picFooting.Image = REX.DReinfFootingSpread.Resources.Images.Images.RectangleColumnTSectionFooting();
                        break;
                }
            }
        }

        private void SelectFootingCombo()
        {
            int h = 0;
            switch (footingType)
            {
                case TypeFooting.RECTANGLE:
                    h = 0;
                    break;
                case TypeFooting.T_SECTION:
                    h = 1;
                    break;
                case TypeFooting.TRAPEZOID:
                    h = 2;
                    break;
            }
            cboimgFootShape.SelectedIndex = h;
        }
        private void SelectColumnCombo()
        {
            int h = 0;
            switch (columnType)
            {
                case TypeColumn.RECTANGLE:
                    h = 0;
                    break;
                case TypeColumn.CIRCLE:
                    h = 1;
                    break;
                default:
                    h = 2;
                    break;
            }
            cboimgColumnShape.SelectedIndex = h;
        }
        private void UpdateControlsVisibility()
        {
            bool a = columnType == TypeColumn.CIRCLE;
            bool b = columnType == TypeColumn.OTHER;
            bool c = a && !b;

            rilGeomColD.Visible = c;
            editGeomColD.Visible = c;
            rilGeomColD.Enabled = c;
            editGeomColD.Enabled = c;

            editGeomXcRound.Visible = c;
            editGeomXcRound.Enabled = c;
            editGeomYcRound.Visible = c;
            editGeomYcRound.Enabled = c;

            c = !a && !b;
            rilGeomColA.Visible = c;
            editGeomColA.Visible = c;
            rilGeomColA.Enabled = c;
            editGeomColA.Enabled = c;
            rilGeomColB.Visible = c;
            editGeomColB.Visible = c;
            rilGeomColB.Enabled = c;
            editGeomColB.Enabled = c;

            rilGeomXc.Visible = !b;
            editGeomXcRect.Visible = c;
            rilGeomXc.Enabled = !b;
            editGeomXcRect.Enabled = c;

            rilGeomYc.Visible = !b;
            editGeomYcRect.Visible = c;
            rilGeomYc.Enabled = !b;
            editGeomYcRect.Enabled = c;

            //column steel
            grpSteelColumn.Visible = b;

            //footing
            bool d = footingType == TypeFooting.RECTANGLE;
            bool e = footingType == TypeFooting.T_SECTION;
            bool h = footingType == TypeFooting.TRAPEZOID;

            rilGeomAf.Visible = !d;
            editGeomAf.Visible = !d;
            rilGeomBf.Visible = !d;
            editGeomBf.Visible = !d;
            rilGeomXf.Visible = !d;
            editGeomXf.Visible = !d;
            rilGeomYf.Visible = !d;
            editGeomYf.Visible = !d;
            rilGeomHf.Visible = !d;

            editGeomHRect.Visible = d || e;
            editGeomHfRect.Visible = e;
            editGeomHRect.Enabled = d || e;
            editGeomHfRect.Enabled = e;

            editGeomHTrap.Visible = h;
            editGeomHfTrap.Visible = h;
            editGeomHTrap.Enabled = h;
            editGeomHfTrap.Enabled = h;
        }
        private void ReadFootingGeometry()
        {
            data.Geometry.typeFooting = footingType;
            data.Geometry.L_Bottom = dfm.GetDataBase(editGeomA);
            data.Geometry.B_Bottom = dfm.GetDataBase(editGeomB);
            data.Geometry.L_Top = dfm.GetDataBase(editGeomAf);
            data.Geometry.B_Top = dfm.GetDataBase(editGeomBf);
            data.Geometry.Xt = columnType == TypeColumn.CIRCLE ? dfm.GetDataBase(editGeomXcRound) : dfm.GetDataBase(editGeomXcRect);
            data.Geometry.Yt = columnType == TypeColumn.CIRCLE ? dfm.GetDataBase(editGeomYcRound) : dfm.GetDataBase(editGeomYcRect);
            data.Geometry.Xc = dfm.GetDataBase(editGeomAf) + dfm.GetDataBase(editGeomXf) - (columnType == TypeColumn.CIRCLE ? dfm.GetDataBase(editGeomXcRound) : dfm.GetDataBase(editGeomXcRect)) - (columnType == TypeColumn.CIRCLE ? dfm.GetDataBase(editGeomColD) : dfm.GetDataBase(editGeomColA));
            data.Geometry.Yc = dfm.GetDataBase(editGeomBf) + dfm.GetDataBase(editGeomYf) - (columnType == TypeColumn.CIRCLE ? dfm.GetDataBase(editGeomYcRound) : dfm.GetDataBase(editGeomYcRect)) - (columnType == TypeColumn.CIRCLE ? dfm.GetDataBase(editGeomColD) : dfm.GetDataBase(editGeomColB));

            data.Geometry.Hadd = dfm.GetDataBase(editGeomHRect);
            data.Geometry.H = dfm.GetDataBase(editGeomHRect) + dfm.GetDataBase(editGeomHfRect);
            data.Geometry.HaddTrap = dfm.GetDataBase(editGeomHTrap);
            data.Geometry.HTrap = dfm.GetDataBase(editGeomHTrap) + dfm.GetDataBase(editGeomHfTrap);
            data.Geometry.Htc = dfm.GetDataBase(editGeomHtc);
        }
        private void ReadColumnGeometry()
        {
            data.Geometry.typeColumn = columnType;
            data.Geometry.L_Column = dfm.GetDataBase(editGeomColA);
            data.Geometry.B_Column = dfm.GetDataBase(editGeomColB);
            data.Geometry.Rad = dfm.GetDataBase(editGeomColD) * 0.5;
        }

        private void ReadSteelColumn()
        {
            data.Geometry.Hs = dfm.GetDataBase(editGeomColHs);
            data.Geometry.DrawSteelColumn = chkSteelColumn.Checked;
            data.Geometry.SteelSection = cboSteelColumn.Text;
        }

        private bool IsUpdateLocked()
        {
            return !isInitialized || !eventsEnabled;
        }

        private void OnColumnChanged()
        {
            if (!isInitialized)
            {
                return;
            }

            ReadColumnGeometry();

            if (extension.GetReinforcementPanel() != null)
            {
                extension.GetReinforcementPanel().OnColumnChanged();
            }
            if (extension.GetDowelsPanel() != null)
            {
                extension.GetDowelsPanel().OnColumnChanged();
            }
            if (extension.GetBottomBarsPanel() != null)
            {
                extension.GetBottomBarsPanel().OnColumnChanged();
            }
            if (extension.GetTopBarsPanel() != null)
            {
                extension.GetTopBarsPanel().OnColumnChanged();
            }
        }

        private void OnFootingChanged()
        {
            if (!isInitialized)
            {
                return;
            }

            ReadFootingGeometry();

            if (extension.GetReinforcementPanel() != null)
            {
                extension.GetReinforcementPanel().OnFootingChanged();
            }
            if (extension.GetDowelsPanel() != null)
            {
                extension.GetDowelsPanel().OnFootingChanged();
            }
            if (extension.GetBottomBarsPanel() != null)
            {
                extension.GetBottomBarsPanel().OnFootingChanged();
            }
            if (extension.GetTopBarsPanel() != null)
            {
                extension.GetTopBarsPanel().OnFootingChanged();
            }
        }

        private void ShowSteelProfiles()
        {
            ((RebarFootingExtension)extension.GetFootingExtension()).ShowSteelProfilesDialog();
            FillSteelProfiles();
        }

        private void FillSteelProfiles()
        {
            int selectedIndex = ((RebarFootingExtension)extension.GetFootingExtension()).FillSteelProfileCombo(cboSteelColumn, cboSteelColumn.Text);
            if (cboSteelColumn.Items.Count > 0)
            {
                cboSteelColumn.SelectedIndex = selectedIndex;
            }
        }
        internal bool AllUnitsOk()
        {
            List<IUnitObject> list = dfm.GetObjectsOfNotOkState();
            bool b = true;
            for (Int32 i = 0; i < list.Count && b != false; i++)
            {
                REXEditBox a = list[i] as REXEditBox;
                if (a != null)
                {
                    b &= !a.Visible;
                }
            }
            return b;
        }
        #endregion
        #region Events
        private void OnUnitObjectError(IUnitObject a)
        {
        }
        private void OnUnitObjectOk(IUnitObject a)
        {
            if (IsUpdateLocked())
            {
                return;
            }
            REXEditBox b = (REXEditBox)a;
            UpdateLimits(b.Name);
        }
        private void cboimgFootShape_SelectedIndexChanged(object a, EventArgs b)
        {
            if (IsUpdateLocked()) return;
            switch (cboimgFootShape.SelectedIndex)
            {
                case 0:
                    SetTypes(TypeFooting.RECTANGLE, columnType);
                    break;
                case 1:
                    SetTypes(TypeFooting.T_SECTION, columnType);
                    break;
                case 2:
                    SetTypes(TypeFooting.TRAPEZOID, columnType);
                    break;
            }
            UpdateAllLimits();
            OnFootingChanged();
        }
        private void cboimgColumnShape_SelectedIndexChanged(object a, EventArgs b)
        {
            if (IsUpdateLocked()) return;
            switch (cboimgColumnShape.SelectedIndex)
            {
                case 0:
                    SetTypes(footingType, TypeColumn.RECTANGLE);
                    break;
                case 1:
                    SetTypes(footingType, TypeColumn.CIRCLE);
                    break;
                case 2:
                    SetTypes(footingType, TypeColumn.OTHER);
                    break;
            }
            OnColumnChanged();
        }
        private void btnSteelColumn_Click(object a, EventArgs b)
        {
            ShowSteelProfiles();
        }
        #endregion Events
        #region Support Methods

        private void UpdateAllLimits()
        {
            //Set limits
            ResetMinLimits();
            bool a = footingType == TypeFooting.RECTANGLE;

            //Change footing
            UpdateLimits(editGeomA.Name);
            UpdateLimits(editGeomB.Name);

            if (!a)
            {
                UpdateLimits(editGeomAf.Name);
                UpdateLimits(editGeomBf.Name);
                UpdateLimits(editGeomXf.Name);
                UpdateLimits(editGeomYf.Name);
            }

            //Change Column
            UpdateLimits(editGeomColA.Name);
            UpdateLimits(editGeomColB.Name);
            UpdateLimits(editGeomColD.Name);
        }
        private void ResetMinLimits()
        {
            dfm.SetBaseMinValue(editGeomXf, true, 0);
            dfm.SetBaseMinValue(editGeomYf, true, 0);
            dfm.SetBaseMinValue(editGeomXcRect, true, 0);
            dfm.SetBaseMinValue(editGeomXcRound, true, 0);
            dfm.SetBaseMinValue(editGeomYcRect, true, 0);
            dfm.SetBaseMinValue(editGeomYcRound, true, 0);
        }
        private void UpdateLimits(string a)
        {
            bool b = footingType == TypeFooting.RECTANGLE;
            double c = -minimumDimension;

            //footing
            if (a == editGeomA.Name)
            {
                dfm.SetBaseMaxValue(editGeomAf, !b, dfm.GetDataBase(editGeomA) + c);
                dfm.SetBaseMaxValue(editGeomXf, !b, dfm.GetDataBase(editGeomA) - dfm.GetDataBase(editGeomAf) + c);

                if (b)
                {
                    dfm.SetBaseMaxValue(editGeomColA, true, dfm.GetDataBase(editGeomA) + c);
                    dfm.SetBaseMaxValue(editGeomColD, true, Math.Min(dfm.GetDataBase(editGeomA), dfm.GetDataBase(editGeomB)) + c);
                }

            }
            else if (a == editGeomB.Name)
            {
                dfm.SetBaseMaxValue(editGeomBf, !b, dfm.GetDataBase(editGeomB) + c);
                dfm.SetBaseMaxValue(editGeomYf, !b, dfm.GetDataBase(editGeomB) - dfm.GetDataBase(editGeomBf) + c);

                if (b)
                {
                    dfm.SetBaseMaxValue(editGeomColB, true, dfm.GetDataBase(editGeomB) + c);
                    dfm.SetBaseMaxValue(editGeomColD, true, Math.Min(dfm.GetDataBase(editGeomA), dfm.GetDataBase(editGeomB)) + c);
                }
            }
            else if (a == editGeomAf.Name)
            {
                dfm.SetBaseMaxValue(editGeomXf, true, dfm.GetDataBase(editGeomA) - dfm.GetDataBase(editGeomAf) + c);
                dfm.SetBaseMaxValue(editGeomColA, true, dfm.GetDataBase(editGeomAf) + c);
                dfm.SetBaseMaxValue(editGeomColD, true, Math.Min(dfm.GetDataBase(editGeomAf), dfm.GetDataBase(editGeomBf)) + c);

                dfm.SetBaseMaxValue(editGeomXcRect, true, dfm.GetDataBase(editGeomAf) + dfm.GetDataBase(editGeomXf) - dfm.GetDataBase(editGeomColA) + c);
                dfm.SetBaseMaxValue(editGeomXcRound, true, dfm.GetDataBase(editGeomAf) + dfm.GetDataBase(editGeomXf) - dfm.GetDataBase(editGeomColD) + c);
            }
            else if (a == editGeomBf.Name)
            {
                dfm.SetBaseMaxValue(editGeomYf, true, dfm.GetDataBase(editGeomB) - dfm.GetDataBase(editGeomBf) + c);
                dfm.SetBaseMaxValue(editGeomColB, true, dfm.GetDataBase(editGeomBf) + c);
                dfm.SetBaseMaxValue(editGeomColD, true, Math.Min(dfm.GetDataBase(editGeomAf), dfm.GetDataBase(editGeomBf)) + c);

                dfm.SetBaseMaxValue(editGeomYcRect, true, dfm.GetDataBase(editGeomBf) + dfm.GetDataBase(editGeomYf) - dfm.GetDataBase(editGeomColB) + c);
                dfm.SetBaseMaxValue(editGeomYcRound, true, dfm.GetDataBase(editGeomBf) + dfm.GetDataBase(editGeomYf) - dfm.GetDataBase(editGeomColD) + c);
            }
            //column
            else if (a == editGeomXf.Name)
            {
                dfm.SetBaseMinValue(editGeomXcRect, true, dfm.GetDataBase(editGeomXf) + c);
                dfm.SetBaseMinValue(editGeomXcRound, true, dfm.GetDataBase(editGeomXf) + c);

                dfm.SetBaseMaxValue(editGeomXcRect, true, dfm.GetDataBase(editGeomAf) + dfm.GetDataBase(editGeomXf) - dfm.GetDataBase(editGeomColA) + c);
                dfm.SetBaseMaxValue(editGeomXcRound, true, dfm.GetDataBase(editGeomAf) + dfm.GetDataBase(editGeomXf) - dfm.GetDataBase(editGeomColD) + c);
            }
            else if (a == editGeomYf.Name)
            {
                dfm.SetBaseMinValue(editGeomYcRect, true, dfm.GetDataBase(editGeomYf) + c);
                dfm.SetBaseMinValue(editGeomYcRound, true, dfm.GetDataBase(editGeomYf) + c);

                dfm.SetBaseMaxValue(editGeomYcRect, true, dfm.GetDataBase(editGeomBf) + dfm.GetDataBase(editGeomYf) - dfm.GetDataBase(editGeomColB) + c);
                dfm.SetBaseMaxValue(editGeomYcRound, true, dfm.GetDataBase(editGeomBf) + dfm.GetDataBase(editGeomYf) - dfm.GetDataBase(editGeomColD) + c);
            }
            //col size
            else if (a == editGeomColA.Name)
            {
                if (b)
                {
                    dfm.SetBaseMaxValue(editGeomXcRect, true, dfm.GetDataBase(editGeomA) - dfm.GetDataBase(editGeomColA) + c);
                }
                else
                {
                    dfm.SetBaseMaxValue(editGeomXcRect, true, dfm.GetDataBase(editGeomAf) + dfm.GetDataBase(editGeomXf) - dfm.GetDataBase(editGeomColA) + c);
                }
            }
            else if (a == editGeomColB.Name)
            {
                if (b)
                {
                    dfm.SetBaseMaxValue(editGeomYcRect, true, dfm.GetDataBase(editGeomB) - dfm.GetDataBase(editGeomColB) + c);
                }
                else
                {
                    dfm.SetBaseMaxValue(editGeomYcRect, true, dfm.GetDataBase(editGeomBf) + dfm.GetDataBase(editGeomYf) - dfm.GetDataBase(editGeomColB) + c);
                }
            }
            else if (a == editGeomColD.Name)
            {
                if (b)
                {
                    dfm.SetBaseMaxValue(editGeomXcRound, true, dfm.GetDataBase(editGeomA) - dfm.GetDataBase(editGeomColD) + c);
                    dfm.SetBaseMaxValue(editGeomYcRound, true, dfm.GetDataBase(editGeomB) - dfm.GetDataBase(editGeomColD) + c);
                }
                else
                {
                    dfm.SetBaseMaxValue(editGeomXcRound, true, dfm.GetDataBase(editGeomAf) + dfm.GetDataBase(editGeomXf) - dfm.GetDataBase(editGeomColD) + c);
                    dfm.SetBaseMaxValue(editGeomYcRound, true, dfm.GetDataBase(editGeomBf) + dfm.GetDataBase(editGeomYf) - dfm.GetDataBase(editGeomColD) + c);
                }
            }
        }
        #endregion
    }
}
