/*
 * A WinForms panel edits one column reinforcement set: hook presets, bar diameter sets, the bars
 * within them, counts, a coefficient and three lengths. LoadFromSettings copies the extension's
 * ColumnBarParams into the combos, numeric boxes and a six-slot DimensionManager, and only then
 * sets canSetValues. SelectedIndexChanged handlers keep eight selection fields in step with the
 * combos. SaveToSettings writes those fields, catalogue indexes and box values back into the same
 * params object. The shape chosen in the image combo, held in comboImages, drives
 * enableBarsSettings, which decides which combos and length boxes are active and which picture is
 * shown.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using REX.Common.Engine.Controls;
using App.Roles;
using App.Steps;
using ColumnReinforcement.Calculation;
using ControlHelpers;
using GroupedUnitModel;
using DimensionEditing;
using PlainUnitModel;
using RebarModel;
using RebarStirrupDesign;
using ReinforcedColumn;

namespace ReinforcementBars
{
    partial class BarsPanel : REX.Common.REXExtensionControl
    {
        /// <summary>
        /// Runs the designer setup first so every control exists. canSetValues stays false until
        /// LoadFromSettings has bound the data, which keeps RefreshIfInitialized from touching an
        /// unloaded panel.
        /// </summary>
        public BarsPanel(REX.Common.REXExtension Ext) : base(Ext)
        {
            InitializeComponent();

            canSetValues = false;

            // The host product type is read once and cached in isThisRevit, which
            // enableBarsSettings uses when deciding whether the middle bar combo may be enabled.
            Autodesk.REX.Common.REXInterfaceType reI = Ext.ThisApplication.Context2.Product.Type;
            isThisRevit = (reI == Autodesk.REX.Common.REXInterfaceType.Revit);
        }

        /// <summary>
        /// Disposes the designer container, which owns imageList1, only on an explicit dispose and
        /// not on finalization, then lets the base class release the rest.
        /// </summary>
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
        /// Builds both group boxes and the picture box, takes text and layout from resources under
        /// the keys passed to ApplyResources, and wires the change handlers. Because the handlers
        /// are attached here, filling or selecting items later in code raises them just as a user
        /// choice would.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources =
                new System.ComponentModel.ComponentResourceManager(typeof(BarsPanel));
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.label7 = new System.Windows.Forms.Label();
            this.uc_ReinfShear_StartNumber = new System.Windows.Forms.NumericUpDown();
            this.uc_BarShear_Count = new System.Windows.Forms.NumericUpDown();
            this.uc_BarMain_Count = new System.Windows.Forms.NumericUpDown();
            this.uc_SectionDiam = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.label29 = new System.Windows.Forms.Label();
            this.uc_CMB_ShearDiam = new ComboBinding.BindableComboBox();
            this.label23 = new System.Windows.Forms.Label();
            this.label16 = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.label12 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.label10 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.uc_Rebar_Shear = new ComboBinding.BindableComboBox();
            this.uc_Bar_Main = new ComboBinding.BindableComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.uc_CMB_Type = new ComboBinding.BindableComboBox();
            this.label1 = new System.Windows.Forms.Label();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.uc_L3Label = new REX.Common.Engine.Controls.REXIndexLabel();
            this.uc_L3Val = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.uc_L2Label = new REX.Common.Engine.Controls.REXIndexLabel();
            this.uc_L2Val = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.uc_L1Label = new REX.Common.Engine.Controls.REXIndexLabel();
            this.uc_L1Val = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.label3 = new System.Windows.Forms.Label();
            this.uc_ReinfMain_Diameter = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.uc_Coeff = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.label31 = new System.Windows.Forms.Label();
            this.uc_CMB_Bar_Closed_end = new ComboBinding.BindableComboBox();
            this.label27 = new System.Windows.Forms.Label();
            this.uc_CMB_Bar_Closed_middle = new ComboBinding.BindableComboBox();
            this.label6 = new System.Windows.Forms.Label();
            this.uc_CMB_Bar_Closed_start = new ComboBinding.BindableComboBox();
            this.comboBoxImage1 = new ImageComboControls.ImageComboBox();
            this.label5 = new System.Windows.Forms.Label();
            this.uc_CMB_Bar_Ties = new ComboBinding.BindableComboBox();
            this.label20 = new System.Windows.Forms.Label();
            this.label19 = new System.Windows.Forms.Label();
            this.label18 = new System.Windows.Forms.Label();
            this.label17 = new System.Windows.Forms.Label();
            this.pictureBox1 = new Autodesk.REX.Controls.REXPictureBox();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uc_ReinfShear_StartNumber)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uc_BarShear_Count)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.uc_BarMain_Count)).BeginInit();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.label7);
            this.groupBox1.Controls.Add(this.uc_ReinfShear_StartNumber);
            this.groupBox1.Controls.Add(this.uc_BarShear_Count);
            this.groupBox1.Controls.Add(this.uc_BarMain_Count);
            this.groupBox1.Controls.Add(this.uc_SectionDiam);
            this.groupBox1.Controls.Add(this.label29);
            this.groupBox1.Controls.Add(this.uc_CMB_ShearDiam);
            this.groupBox1.Controls.Add(this.label23);
            this.groupBox1.Controls.Add(this.label16);
            this.groupBox1.Controls.Add(this.label13);
            this.groupBox1.Controls.Add(this.label12);
            this.groupBox1.Controls.Add(this.label11);
            this.groupBox1.Controls.Add(this.label10);
            this.groupBox1.Controls.Add(this.label9);
            this.groupBox1.Controls.Add(this.label8);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.uc_Rebar_Shear);
            this.groupBox1.Controls.Add(this.uc_Bar_Main);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.uc_CMB_Type);
            this.groupBox1.Controls.Add(this.label1);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // uc_ReinfShear_StartNumber
            // 
            resources.ApplyResources(this.uc_ReinfShear_StartNumber, "numericUpDown3");
            this.uc_ReinfShear_StartNumber.Name = "numericUpDown3";
            this.uc_ReinfShear_StartNumber.ValueChanged += new System.EventHandler(this.uc_ReinfShear_StartNumber_ValueChanged);
            // 
            // uc_BarShear_Count
            // 
            resources.ApplyResources(this.uc_BarShear_Count, "numericUpDown2");
            this.uc_BarShear_Count.Name = "numericUpDown2";
            // 
            // uc_BarMain_Count
            // 
            resources.ApplyResources(this.uc_BarMain_Count, "numericUpDown1");
            this.uc_BarMain_Count.Name = "numericUpDown1";
            // 
            // uc_SectionDiam
            // 
            this.uc_SectionDiam.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.uc_SectionDiam.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.uc_SectionDiam.CorrectValue = "";
            this.uc_SectionDiam.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.DOUBLE;
            this.uc_SectionDiam.Epsilon = 0;
            this.uc_SectionDiam.InvalidCharacters = "";
            resources.ApplyResources(this.uc_SectionDiam, "editBox5");
            this.uc_SectionDiam.Name = "editBox5";
            this.uc_SectionDiam.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.SHOW_EMPTY;
            this.uc_SectionDiam.RangeMax = 0;
            this.uc_SectionDiam.RangeMin = 0;
            this.uc_SectionDiam.RememberCorrect = false;
            this.uc_SectionDiam.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ROUND_NOTHING;
            this.uc_SectionDiam.RoundingIncrement = 0.01;
            this.uc_SectionDiam.Separator = ".";
            this.uc_SectionDiam.Tag = "UC_SectionDiam";
            // 
            // label29
            // 
            resources.ApplyResources(this.label29, "label29");
            this.label29.Name = "label29";
            // 
            // uc_CMB_ShearDiam
            // 
            this.uc_CMB_ShearDiam.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.uc_CMB_ShearDiam.FormattingEnabled = true;
            resources.ApplyResources(this.uc_CMB_ShearDiam, "comboBox9");
            this.uc_CMB_ShearDiam.Name = "comboBox9";
            this.uc_CMB_ShearDiam.SelectedIndexChanged += new System.EventHandler(this.uc_CMB_ShearDiam_SelectedIndexChanged);
            // 
            // label23
            // 
            resources.ApplyResources(this.label23, "label23");
            this.label23.Name = "label23";
            // 
            // label16
            // 
            resources.ApplyResources(this.label16, "label16");
            this.label16.Name = "label16";
            // 
            // label13
            // 
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // uc_Rebar_Shear
            // 
            this.uc_Rebar_Shear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.uc_Rebar_Shear.FormattingEnabled = true;
            resources.ApplyResources(this.uc_Rebar_Shear, "comboBox4");
            this.uc_Rebar_Shear.Name = "comboBox4";
            this.uc_Rebar_Shear.SelectedIndexChanged += new System.EventHandler(this.uc_Rebar_Shear_SelectedIndexChanged);
            // 
            // uc_Bar_Main
            // 
            this.uc_Bar_Main.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.uc_Bar_Main.FormattingEnabled = true;
            resources.ApplyResources(this.uc_Bar_Main, "comboBox2");
            this.uc_Bar_Main.Name = "comboBox2";
            this.uc_Bar_Main.SelectedIndexChanged += new System.EventHandler(this.uc_Bar_Main_SelectedIndexChanged);
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // uc_CMB_Type
            // 
            this.uc_CMB_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.uc_CMB_Type.ForeColor = System.Drawing.SystemColors.WindowText;
            this.uc_CMB_Type.FormattingEnabled = true;
            resources.ApplyResources(this.uc_CMB_Type, "comboBox1");
            this.uc_CMB_Type.Name = "comboBox1";
            this.uc_CMB_Type.SelectedIndexChanged += new System.EventHandler(this.uc_CMB_Type_SelectedIndexChanged);
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.uc_L3Label);
            this.groupBox2.Controls.Add(this.uc_L3Val);
            this.groupBox2.Controls.Add(this.uc_L2Label);
            this.groupBox2.Controls.Add(this.uc_L2Val);
            this.groupBox2.Controls.Add(this.uc_L1Label);
            this.groupBox2.Controls.Add(this.uc_L1Val);
            this.groupBox2.Controls.Add(this.label3);
            this.groupBox2.Controls.Add(this.uc_ReinfMain_Diameter);
            this.groupBox2.Controls.Add(this.uc_Coeff);
            this.groupBox2.Controls.Add(this.label31);
            this.groupBox2.Controls.Add(this.uc_CMB_Bar_Closed_end);
            this.groupBox2.Controls.Add(this.label27);
            this.groupBox2.Controls.Add(this.uc_CMB_Bar_Closed_middle);
            this.groupBox2.Controls.Add(this.label6);
            this.groupBox2.Controls.Add(this.uc_CMB_Bar_Closed_start);
            this.groupBox2.Controls.Add(this.comboBoxImage1);
            this.groupBox2.Controls.Add(this.label5);
            this.groupBox2.Controls.Add(this.uc_CMB_Bar_Ties);
            this.groupBox2.Controls.Add(this.label20);
            this.groupBox2.Controls.Add(this.label19);
            this.groupBox2.Controls.Add(this.label18);
            this.groupBox2.Controls.Add(this.label17);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // uc_L3Label
            // 
            resources.ApplyResources(this.uc_L3Label, "riL3");
            this.uc_L3Label.IndexCoeff = 0.9;
            this.uc_L3Label.LeftAlign = false;
            this.uc_L3Label.Name = "riL3";
            // 
            // uc_L3Val
            // 
            this.uc_L3Val.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.uc_L3Val.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.uc_L3Val.CorrectValue = "";
            this.uc_L3Val.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.DOUBLE;
            this.uc_L3Val.Epsilon = 0;
            this.uc_L3Val.InvalidCharacters = "";
            resources.ApplyResources(this.uc_L3Val, "edL3");
            this.uc_L3Val.Name = "edL3";
            this.uc_L3Val.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.SHOW_VALUE;
            this.uc_L3Val.RangeMax = 0;
            this.uc_L3Val.RangeMin = 0;
            this.uc_L3Val.RememberCorrect = false;
            this.uc_L3Val.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ROUND_NOTHING;
            this.uc_L3Val.RoundingIncrement = 0.01;
            this.uc_L3Val.Separator = ".";
            this.uc_L3Val.Tag = "UC_SectionDiam";
            this.uc_L3Val.TextChanged += new System.EventHandler(this.uc_L3Val_TextChanged);
            // 
            // uc_L2Label
            // 
            resources.ApplyResources(this.uc_L2Label, "riL2");
            this.uc_L2Label.IndexCoeff = 0.9;
            this.uc_L2Label.LeftAlign = false;
            this.uc_L2Label.Name = "riL2";
            this.uc_L2Label.Click += new System.EventHandler(this.uc_L2Label_Click);
            // 
            // uc_L2Val
            // 
            this.uc_L2Val.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.uc_L2Val.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.uc_L2Val.CorrectValue = "";
            this.uc_L2Val.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.DOUBLE;
            this.uc_L2Val.Epsilon = 0;
            this.uc_L2Val.InvalidCharacters = "";
            resources.ApplyResources(this.uc_L2Val, "edL2");
            this.uc_L2Val.Name = "edL2";
            this.uc_L2Val.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.SHOW_VALUE;
            this.uc_L2Val.RangeMax = 0;
            this.uc_L2Val.RangeMin = 0;
            this.uc_L2Val.RememberCorrect = false;
            this.uc_L2Val.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ROUND_NOTHING;
            this.uc_L2Val.RoundingIncrement = 0.01;
            this.uc_L2Val.Separator = ".";
            this.uc_L2Val.Tag = "UC_SectionDiam";
            // 
            // uc_L1Label
            // 
            this.uc_L1Label.IndexCoeff = 0.9;
            this.uc_L1Label.LeftAlign = false;
            resources.ApplyResources(this.uc_L1Label, "riL1");
            this.uc_L1Label.Name = "riL1";
            // 
            // uc_L1Val
            // 
            this.uc_L1Val.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.uc_L1Val.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.uc_L1Val.CorrectValue = "";
            this.uc_L1Val.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.DOUBLE;
            this.uc_L1Val.Epsilon = 0;
            this.uc_L1Val.InvalidCharacters = "";
            resources.ApplyResources(this.uc_L1Val, "edL1");
            this.uc_L1Val.Name = "edL1";
            this.uc_L1Val.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.SHOW_VALUE;
            this.uc_L1Val.RangeMax = 0;
            this.uc_L1Val.RangeMin = 0;
            this.uc_L1Val.RememberCorrect = false;
            this.uc_L1Val.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ROUND_NOTHING;
            this.uc_L1Val.RoundingIncrement = 0.01;
            this.uc_L1Val.Separator = ".";
            this.uc_L1Val.Tag = "UC_SectionDiam";
            this.uc_L1Val.TextChanged += new System.EventHandler(this.uc_L1Val_TextChanged);
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // uc_ReinfMain_Diameter
            // 
            this.uc_ReinfMain_Diameter.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.uc_ReinfMain_Diameter.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.uc_ReinfMain_Diameter.CorrectValue = "";
            this.uc_ReinfMain_Diameter.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.DOUBLE;
            this.uc_ReinfMain_Diameter.Epsilon = 0;
            this.uc_ReinfMain_Diameter.InvalidCharacters = "";
            resources.ApplyResources(this.uc_ReinfMain_Diameter, "editBox6");
            this.uc_ReinfMain_Diameter.Name = "editBox6";
            this.uc_ReinfMain_Diameter.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.SHOW_VALUE;
            this.uc_ReinfMain_Diameter.RangeMax = 0;
            this.uc_ReinfMain_Diameter.RangeMin = 0;
            this.uc_ReinfMain_Diameter.RememberCorrect = false;
            this.uc_ReinfMain_Diameter.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ROUND_NOTHING;
            this.uc_ReinfMain_Diameter.RoundingIncrement = 0.01;
            this.uc_ReinfMain_Diameter.Separator = ".";
            this.uc_ReinfMain_Diameter.Tag = "UC_SectionDiam";
            // 
            // uc_Coeff
            // 
            this.uc_Coeff.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.uc_Coeff.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.uc_Coeff.CorrectValue = "";
            this.uc_Coeff.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.DOUBLE;
            this.uc_Coeff.Epsilon = 0;
            this.uc_Coeff.InvalidCharacters = "";
            resources.ApplyResources(this.uc_Coeff, "editBox4");
            this.uc_Coeff.Name = "editBox4";
            this.uc_Coeff.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.SHOW_VALUE;
            this.uc_Coeff.RangeMax = 0;
            this.uc_Coeff.RangeMin = 0;
            this.uc_Coeff.RememberCorrect = true;
            this.uc_Coeff.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.ROUND_NOTHING;
            this.uc_Coeff.RoundingIncrement = 0.01;
            this.uc_Coeff.Separator = ".";
            this.uc_Coeff.Tag = "UC_Coeff";
            // 
            // label31
            // 
            resources.ApplyResources(this.label31, "label31");
            this.label31.Name = "label31";
            // 
            // uc_CMB_Bar_Closed_end
            // 
            this.uc_CMB_Bar_Closed_end.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.uc_CMB_Bar_Closed_end.FormattingEnabled = true;
            resources.ApplyResources(this.uc_CMB_Bar_Closed_end, "comboBox10");
            this.uc_CMB_Bar_Closed_end.Name = "comboBox10";
            this.uc_CMB_Bar_Closed_end.SelectedIndexChanged += new System.EventHandler(this.uc_CMB_Bar_Closed_end_SelectedIndexChanged);
            // 
            // label27
            // 
            resources.ApplyResources(this.label27, "label27");
            this.label27.Name = "label27";
            // 
            // uc_CMB_Bar_Closed_middle
            // 
            this.uc_CMB_Bar_Closed_middle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.uc_CMB_Bar_Closed_middle.FormattingEnabled = true;
            resources.ApplyResources(this.uc_CMB_Bar_Closed_middle, "comboBox8");
            this.uc_CMB_Bar_Closed_middle.Name = "comboBox8";
            this.uc_CMB_Bar_Closed_middle.SelectedIndexChanged += new System.EventHandler(this.uc_CMB_Bar_Closed_middle_SelectedIndexChanged);
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // uc_CMB_Bar_Closed_start
            // 
            this.uc_CMB_Bar_Closed_start.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.uc_CMB_Bar_Closed_start.FormattingEnabled = true;
            resources.ApplyResources(this.uc_CMB_Bar_Closed_start, "comboBox6");
            this.uc_CMB_Bar_Closed_start.Name = "comboBox6";
            this.uc_CMB_Bar_Closed_start.SelectedIndexChanged += new System.EventHandler(this.uc_CMB_Bar_Closed_start_SelectedIndexChanged);
            // 
            // comboBoxImage1
            // 
            this.comboBoxImage1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxImage1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxImage1.FormattingEnabled = true;
            resources.ApplyResources(this.comboBoxImage1, "comboBoxImage1");
            this.comboBoxImage1.Name = "comboBoxImage1";
            this.comboBoxImage1.SelectedIndexChanged += new System.EventHandler(this.comboBoxImage1_SelectedIndexChanged);
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // uc_CMB_Bar_Ties
            // 
            this.uc_CMB_Bar_Ties.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.uc_CMB_Bar_Ties.FormattingEnabled = true;
            resources.ApplyResources(this.uc_CMB_Bar_Ties, "comboBox5");
            this.uc_CMB_Bar_Ties.Name = "comboBox5";
            this.uc_CMB_Bar_Ties.SelectedIndexChanged += new System.EventHandler(this.uc_CMB_Bar_Ties_SelectedIndexChanged);
            // 
            // label20
            // 
            resources.ApplyResources(this.label20, "label20");
            this.label20.Name = "label20";
            // 
            // label19
            // 
            resources.ApplyResources(this.label19, "label19");
            this.label19.Name = "label19";
            // 
            // label18
            // 
            resources.ApplyResources(this.label18, "label18");
            this.label18.Name = "label18";
            // 
            // label17
            // 
            resources.ApplyResources(this.label17, "label17");
            this.label17.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label17.Name = "label17";
            // 
            // pictureBox1
            // 
            this.pictureBox1.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            // 
            // imageList1
            // 
            this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
            resources.ApplyResources(this.imageList1, "imageList1");
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pictureBox1);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Name = "UserControlBars";
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.uc_ReinfShear_StartNumber)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uc_BarShear_Count)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.uc_BarMain_Count)).EndInit();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        #region Initialization
        /// <summary>
        /// Passes the panel to the shared helper that applies the extension's labels to its child
        /// controls.
        /// </summary>
        public void CommitChanges()
        {
            ControlUtilities.ApplyUserControlLabels((ColumnReinforcementExtension)ThisExtension, this);
        }
        #endregion // Initialization

        #region Selects and Options

        /// <summary>
        /// Must run before SaveToSettings, ComputeSpacingHeight or RefreshIfInitialized do any
        /// work, because it creates Rudsection and edit_Boxes.
        /// </summary>
        public void LoadFromSettings()
        {
            ColumnReinforcementExtension curEx = ((ColumnReinforcementExtension)ThisExtension);
            Rudsection = curEx.GetExtensionData();
            // Six slots, one per registered edit box below. Slots can be addressed either by
            // number or by the control itself, as the calls further down do.
            edit_Boxes = new DimensionManager(curEx, 6, curEx.ThisApplication.Context2.Product.Type);

            ColumnReinforcementData.ColumnBarParams module_options = Rudsection.SectionParams;

            // Slot 0 is uc_Coeff. Slots 1 and 2 are the read-only diameter boxes that
            // setBarSettings fills with the selected set's diameter.
            edit_Boxes.AddUnitItem(0, uc_Coeff);
            edit_Boxes.AddUnitItem(1, uc_SectionDiam);
            edit_Boxes.AddUnitItem(2, uc_ReinfMain_Diameter);
            edit_Boxes.AddUnitItem(3, uc_L1Val);
            edit_Boxes.AddUnitItem(4, uc_L2Val);
            edit_Boxes.AddUnitItem(5, uc_L3Val);

            // These bounds go to slot 0 only, so the coefficient box is limited to the range
            // between the params' minimum cover and maximum spacing.
            edit_Boxes.SetBaseMaxValue(0, true, module_options.GetMaxSpacing());

            edit_Boxes.SetBaseMinValue(0, true, module_options.GetMinCover());

            edit_Boxes.SetBaseMaxValue(uc_L1Val, true, module_options.GetHalfHeight());
            edit_Boxes.SetBaseMinValue(uc_L1Val, true, 0);

            edit_Boxes.SetBaseMaxValue(uc_L2Val, true, module_options.GetHalfHeightCopy());
            // The lower bound for L2 is the current start spacing, so L2 cannot be set below the
            // value loaded into L1.
            edit_Boxes.SetBaseMinValue(uc_L2Val, true, module_options.SpacingStart);

            edit_Boxes.SetBaseMaxValue(uc_L3Val, true, module_options.GetMaxCornerRadius());
            edit_Boxes.SetBaseMinValue(uc_L3Val, true, 0);

            edit_Boxes.SetDataBase(0, module_options.CoverEnd);

            edit_Boxes.SetDataBase(uc_L1Val, module_options.SpacingStart);
            edit_Boxes.SetDataBase(uc_L2Val, module_options.SpacingEnd);
            edit_Boxes.SetDataBase(uc_L3Val, module_options.SpacingMiddle);

            // Minimum and Maximum are set before Value because NumericUpDown throws
            // ArgumentOutOfRangeException for a value outside its range. The stored counts must
            // therefore fall within 2..1000, or 4..1000 for the third box.
            uc_BarMain_Count.Minimum = 2;
            uc_BarShear_Count.Minimum = 2;
            uc_ReinfShear_StartNumber.Minimum = 4;

            uc_BarMain_Count.Maximum = 1000;
            uc_BarShear_Count.Maximum = 1000;
            uc_ReinfShear_StartNumber.Maximum = 1000;

            // The stored doubles are truncated by the int cast, so a stored 3.7 shows as 3.
            uc_BarMain_Count.Value = (int)module_options.CoverSide;
            uc_BarShear_Count.Value = (int)module_options.CoverTop;
            uc_ReinfShear_StartNumber.Value = (int)module_options.CoverBottom;

            // The lists have to exist before any SetSelectedRecord call below can find its record.
            fillStaticLists();
            hideSectionAtUse();

            //module reinforcement bars
            topBarPreset = module_options.TopBarPreset;
            topDiameter = module_options.TopDiameter;

            // topBarSelected and bottomBarSelected are set before their parent diameter combos are
            // selected. The parent handlers pass them to setBarSettings, which uses them to
            // preselect the matching bar.
            topBarSelected = module_options.TopBarSelected;
            mountPreset = module_options.MountPreset;

            bottomDiameter = module_options.BottomDiameter;

            bottomBarSelected = module_options.BottomBarSelected;
            stirrupPreset = module_options.StirrupPreset;

            tiePreset = module_options.TiePreset;

            // An out-of-range stored shape index is ignored, and comboImages keeps its earlier
            // value, which is 0 on first load.
            if ((module_options.CoverIndex < comboBoxImage1.Items.Count) && (module_options.CoverIndex >= 0))
            {
                comboImages = module_options.CoverIndex;
            }

            // Each selection raises that combo's handler. For the two diameter combos, the handler
            // also fills the dependent bar combo and the matching diameter box.
            if (uc_CMB_Type.Items.Count > 0)
                uc_CMB_Type.SetSelectedRecord(topBarPreset);
            if (uc_Bar_Main.Items.Count > 0)
                uc_Bar_Main.SetSelectedRecord(topDiameter);
            if (uc_CMB_Bar_Ties.Items.Count > 0)
                uc_CMB_Bar_Ties.SetSelectedRecord(mountPreset);
            if (uc_CMB_Bar_Closed_start.Items.Count > 0)
                uc_CMB_Bar_Closed_start.SetSelectedRecord(bottomDiameter);
            if (uc_CMB_ShearDiam.Items.Count > 0)
                uc_CMB_ShearDiam.SetSelectedRecord(stirrupPreset);
            if (uc_CMB_Bar_Closed_end.Items.Count > 0)
                uc_CMB_Bar_Closed_end.SetSelectedRecord(tiePreset);

            // Changing the shape selection raises comboBoxImage1_SelectedIndexChanged, which runs
            // enableBarsSettings against the data just loaded.
            if (comboBoxImage1.Items.Count > 0)
                comboBoxImage1.SelectedIndex = comboImages;

            canSetValues = true;
        }

        /// <summary>
        /// Does nothing until LoadFromSettings has run. It writes straight into the params object
        /// held by Rudsection, so the changes go to the extension's data without a separate store
        /// step.
        /// </summary>
        public void SaveToSettings()
        {
            if ((Rudsection != null) && (edit_Boxes != null))
            {
                ColumnReinforcementData.ColumnBarParams section_options = Rudsection.SectionParams;

                // The shape is stored as the integer value of the RoleKind mapped from the image
                // combo.
                section_options.BarShape = (int)setSectionFromTypeReinf();

                // The counts go back as doubles under the same cover fields they were read from
                // when loading.
                section_options.CoverSide = (double)uc_BarMain_Count.Value;
                section_options.CoverTop = (double)uc_BarShear_Count.Value;
                section_options.CoverBottom = (double)uc_ReinfShear_StartNumber.Value;

                section_options.CoverEnd = edit_Boxes.GetDataBase(0);
                section_options.SpacingStart = edit_Boxes.GetDataBase(uc_L1Val);
                section_options.SpacingEnd = edit_Boxes.GetDataBase(uc_L2Val);
                section_options.SpacingMiddle = edit_Boxes.GetDataBase(uc_L3Val);

                // Each property receives a catalogue index looked up from the current selection
                // fields, under the property names shown. The two bar indexes are positions within
                // their selected diameter set, not within the whole catalogue.
                section_options.TopBarCount = returnSelectedIndexReinfBarName();
                section_options.TopDiameterIndex = returnSelectedIndexReinfBarNameShear();
                section_options.TopDiameterCount = returnSelectedIndexReinfBar_SettingsReinf();
                section_options.BottomBarCount = returnSelectedIndexReinfBar_SettingsReinf_shear_start();
                section_options.BottomDiameterIndex = returnSelectedIndexReinfBarShear();
                section_options.BottomDiameterCount = returnSelectedIndexReinfBar_SettingsReinf_shear_middle();
                section_options.StirrupIndex = returnSelectedIndexSettingsReinf();
                section_options.MountIndex = returnSelectedIndexSettingsReinf_shear_end();
                
                // This uses the cached comboImages rather than reading the combo, so the value is
                // the last shape a handler saw.
                section_options.CoverIndex = comboImages; //comboBoxImage1

                section_options.TopBarSelected = topBarSelected;
                section_options.BottomBarSelected = bottomBarSelected;

                section_options.TopBarPreset = topBarPreset;
                section_options.StirrupPreset = stirrupPreset;
                section_options.MountPreset = mountPreset;
                section_options.TiePreset = tiePreset;

                section_options.TopDiameter = topDiameter;
                section_options.BottomDiameter = bottomDiameter;

                // Names are taken from the selection fields. All six preset, diameter and bar
                // fields must be non-null at this point for these calls to succeed.
                section_options.TopBarName = topBarPreset.GetValue();
                section_options.StirrupName = stirrupPreset.GetValue();
                section_options.TopDiameterName = topDiameter.GetValue();
                section_options.TopDiameterSelection = topBarSelected.GetMaterial().GetName();
                section_options.BottomDiameterName = bottomDiameter.GetValue();
                section_options.BottomDiameterSelection = bottomBarSelected.GetMaterial().GetName();
                section_options.BottomBarName = mountPreset.GetValue();
                section_options.MountName = tiePreset.GetValue();
            }
        }

        #endregion

        #region Additional Functions

        /// <summary>
        /// Gives callers the same shape mapping that SaveToSettings stores.
        /// </summary>
        public RoleKind GetPictureKind()
        {
            return setSectionFromTypeReinf();
        }

        /// <summary>
        /// Subtracts the L2 value in base units from the section height. For example, a height of
        /// 3.0 with L2 at 0.5 gives 2.5. Needs LoadFromSettings to have run first.
        /// </summary>
        public double ComputeSpacingHeight()
        {
            return Rudsection.Geometry.Height - edit_Boxes.GetDataBase(uc_L2Val);
        }

        // methods returning the catalogue index of the selected records
        private int returnSelectedIndexReinfBar_SettingsReinf_shear_start()
        {
            // Each helper returns the position of one hook preset in the catalogue's point list.
            return Rudsection.TopBarSet.IndexOfPoint(mountPreset);
        }

        private int returnSelectedIndexSettingsReinf_shear_end()
        {
            return Rudsection.TopBarSet.IndexOfPoint(tiePreset);
        }

        private int returnSelectedIndexReinfBarName()
        {
            return Rudsection.TopBarSet.IndexOfPoint(topBarPreset);
        }

        private int returnSelectedIndexSettingsReinf()
        {
            return Rudsection.TopBarSet.IndexOfPoint(stirrupPreset);
        }

        /// <summary>
        /// These two return the position of a diameter set in the catalogue's section list.
        /// </summary>
        private int returnSelectedIndexReinfBarNameShear()
        {
            return Rudsection.TopBarSet.IndexOfSection(topDiameter);
        }

        private int returnSelectedIndexReinfBarShear()
        {
            return Rudsection.TopBarSet.IndexOfSection(bottomDiameter);
        }

        /// <summary>
        /// These two look up the selected bar inside its own diameter set, so the result depends on
        /// which set is selected.
        /// </summary>
        private int returnSelectedIndexReinfBar_SettingsReinf()
        {
            return topDiameter.IndexOfBar(topBarSelected);
        }

        private int returnSelectedIndexReinfBar_SettingsReinf_shear_middle()
        {
            return bottomDiameter.IndexOfBar(bottomBarSelected);
        }

        /// <summary>
        /// Maps image items 1 to 3 to their RoleKind. Item 0, no selection (-1) and any other index
        /// all fall to the default.
        /// </summary>
        private RoleKind setSectionFromTypeReinf()
        {
            int sectType = comboBoxImage1.SelectedIndex;

            switch(sectType)
            {
                case 1: return(RoleKind.Families);
                case 2: return(RoleKind.Sections);
                case 3: return(RoleKind.Language);
                default: return(RoleKind.Familly);
            }
        }

        #endregion

        #region Static Data

        /// <summary>
        /// Raises the minimum bar and stirrup counts according to the tie leg setting on the
        /// stirrup panel and the section type.
        /// </summary>
        public void UpdateMinimums()
        {
            StirrupPanel sectMain = ((ColumnReinforcementExtension)ThisExtension).GetBarsControl();

            int minStart = 2;
            int minStirrups = 2;

            // A Design result raises only the start minimum, and a Review result raises only the
            // stirrup minimum. Any other result keeps both at 2.
            if (sectMain.GetTieLegCount() == StepKind.Design)
            {
                minStart = 4;
            }
            else if (sectMain.GetTieLegCount() == StepKind.Review)
            {
                minStirrups = 4;
            }

            REX.DReinfColumn.DataGeometry section = ((ColumnReinforcementExtension)ThisExtension).GetExtensionData().Geometry;

            // Section types 4 and 3 override the leg-based values entirely. With type 3 and a
            // Design result, minStart ends at 3, not 4. This means a minimum can also be lowered
            // here.
            switch( section.SectType )
            {
                case 4:
                    minStart = 4; minStirrups = 3;
                break;
                case 3:
                    minStart = 3; minStirrups = 3;
                break;
            }

            // Must set in increased order
            if (uc_BarMain_Count.Value < minStart)
            {
                uc_BarMain_Count.Value = minStart;
            }
            if (uc_BarShear_Count.Value < minStirrups)
            {
                uc_BarShear_Count.Value = minStirrups;
            }
            // Lowering a minimum leaves the current value as it is. Only values below the new
            // minimum are raised.
            uc_BarMain_Count.Minimum = minStart;
            uc_BarShear_Count.Minimum = minStirrups;
        }

        // fills the combo boxes from the bar catalogue and the images combobox
        private void fillStaticLists()
        {
            // combobox image items
            imageList1.Images.Clear();

            // The four bitmaps take image indexes 0 to 3, which the four ImageComboItem entries
            // below refer to by index.
            imageList1.Images.Add(REX.DReinfColumn.Resources.Images.Images.ComboBar1Bitmap());
            imageList1.Images.Add(REX.DReinfColumn.Resources.Images.Images.ComboBar2Bitmap());
            imageList1.Images.Add(REX.DReinfColumn.Resources.Images.Images.ComboBar3Bitmap());
            imageList1.Images.Add(REX.DReinfColumn.Resources.Images.Images.ComboBar4Bitmap());

            // clear combo boxes
            uc_CMB_Type.Items.Clear();
            // Only the bar combos filled by setBarSettings, uc_Rebar_Shear and
            // uc_CMB_Bar_Closed_middle, get no records here.
            uc_Bar_Main.Items.Clear();
            uc_Rebar_Shear.Items.Clear();
            uc_CMB_Bar_Ties.Items.Clear();
            uc_CMB_Bar_Closed_start.Items.Clear();
            uc_CMB_Bar_Closed_middle.Items.Clear();
            uc_CMB_ShearDiam.Items.Clear();
            uc_CMB_Bar_Closed_end.Items.Clear();

            comboBoxImage1.Items.Clear();

            // fill the images combobox
            comboBoxImage1.SetImageList(imageList1);

            comboBoxImage1.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(0));
            comboBoxImage1.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(1));
            comboBoxImage1.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(2));
            comboBoxImage1.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(3));

            // Both diameter boxes are display-only. setBarSettings writes the selected set's
            // diameter into them through slots 1 and 2.
            uc_SectionDiam.Enabled = false;
            uc_ReinfMain_Diameter.Enabled = false;

            // Without the extended data, the two bar combos start disabled but keep the window
            // background, so they do not look greyed.
            if (Rudsection.IsExtended())
            {
                uc_Rebar_Shear.Enabled = true;
                uc_CMB_Bar_Closed_middle.Enabled = true;
            }
            else
            {
                uc_Rebar_Shear.Enabled = false;
                uc_CMB_Bar_Closed_middle.Enabled = false;

                uc_Rebar_Shear.BackColor = SystemColors.Window;
                uc_CMB_Bar_Closed_middle.BackColor = SystemColors.Window;
            }

            // fill other combo boxes
            System.Collections.ObjectModel.ReadOnlyCollection<RebarHook> m_col = Rudsection.TopBarSet.Points();
            uc_CMB_Type.SetPlainUnitRecords(m_col);
            uc_CMB_Bar_Ties.SetPlainUnitRecords(m_col);
            uc_CMB_ShearDiam.SetPlainUnitRecords(m_col);
            uc_CMB_Bar_Closed_end.SetPlainUnitRecords(m_col);

            System.Collections.ObjectModel.ReadOnlyCollection<BarSet> s_col = Rudsection.TopBarSet.Sections();
            uc_Bar_Main.SetUnitRecords(s_col);
            uc_CMB_Bar_Closed_start.SetUnitRecords(s_col);
        }

        // methods to hide reinforcement at some cases of usage
        private void hideSectionAtUse()
        {
            // Section type 7 shows the third count box and label23, and hides the other count
            // boxes and labels. Every other section type does the opposite.
            bool isShowOnlyReinforcement = true;
            if (Rudsection.Geometry.SectType == 7)
                isShowOnlyReinforcement = false;

            label23.Visible = !isShowOnlyReinforcement; label8.Visible = isShowOnlyReinforcement; label10.Visible = isShowOnlyReinforcement;
            label12.Visible = isShowOnlyReinforcement; label9.Visible = isShowOnlyReinforcement; label11.Visible = isShowOnlyReinforcement;
            label13.Visible = isShowOnlyReinforcement; uc_BarMain_Count.Visible = isShowOnlyReinforcement; uc_BarShear_Count.Visible = isShowOnlyReinforcement;
            uc_ReinfShear_StartNumber.Visible = !isShowOnlyReinforcement;
        }

        /// <summary>
        /// Fills the bar combo with the bars of the set selected in barSetCombo, puts that set's
        /// diameter into edit_Boxes slot boxNumber, and reselects barSetId when it is present in
        /// the list.
        /// </summary>
        private void setBarSettings(ComboBinding.BindableComboBox barSetCombo, ComboBinding.BindableComboBox barCombo,
                                    RebarBend barSetId, int boxNumber)
        {
            BarSet setcmbbar = barSetCombo.GetSelectedRecord() as BarSet;

            // The bar list is cleared even when nothing is selected in the set combo, so clearing
            // a diameter combo also empties its bar combo.
            barCombo.Items.Clear();

            if (setcmbbar != null)
            {
                // With an empty point catalogue, no bars are listed and the diameter slot is set
                // to 0.
                double barshearlen = 0;
                if (Rudsection.TopBarSet.PointCount() > 0)
                {
                    barshearlen = setcmbbar.Diameter();
                    barCombo.SetGroupedUnitRecords(setcmbbar.Bars());
                }

                edit_Boxes.SetDataBase(boxNumber, barshearlen);

                if ((barSetId != null) && (barCombo.Items.Count > 0))
                    barCombo.SetSelectedRecord(barSetId);
                // When the previous bar is not in the new set, the first bar is chosen, and the
                // bar combo's handler then updates the matching selection field.
                if ((barCombo.GetSelectedRecord() == null) && (barCombo.Items.Count > 0))
                    barCombo.SelectedIndex = 0;
            }
        }

        // enable-disable controls that depends on selected reinforcement
        private void enableBarsSettings()
        {
            // Every label is first reset to normal text colour, and each shape branch below greys
            // only what it needs.
            label17.ForeColor = SystemColors.ControlText; label18.ForeColor = SystemColors.ControlText; label19.ForeColor = SystemColors.ControlText;
            label6.ForeColor = SystemColors.ControlText; label20.ForeColor = SystemColors.ControlText; label31.ForeColor = SystemColors.ControlText;
            label3.ForeColor = SystemColors.ControlText; label27.ForeColor = SystemColors.ControlText;

            // construction L_1; L_2, L_3 ; coeff
            uc_L1Label.ForeColor = SystemColors.ControlDark; uc_L2Label.ForeColor = SystemColors.ControlDark; uc_L3Label.ForeColor = SystemColors.ControlDark; // distances

            uc_Coeff.Enabled = true; // coeff
            // Reset here because branches 0 and 1 switch it to SHOW_VALUE. Without the reset, that
            // setting would persist after the shape changes.
            uc_ReinfMain_Diameter.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.SHOW_EMPTY;

            // Gives the same result as checking isThisRevit, and is overridden by the shape
            // branches that follow.
            if (((ColumnReinforcementExtension)ThisExtension).ThisApplication.Context2.Product.Type == Autodesk.REX.Common.REXInterfaceType.Revit) // REVIT
            {
                uc_Rebar_Shear.Enabled = true;
                uc_CMB_Bar_Closed_middle.Enabled = true;
            }
        
            // Shapes 0, 1 and 3 disable the tie, closed-start and closed-end combos and clear
            // their selections. The handlers ignore index -1, so mountPreset, bottomDiameter and
            // tiePreset keep their values for when shape 2 is chosen again.
            if( (comboImages == 0) || (comboImages == 1) || (comboImages == 3) )
            {
                uc_CMB_Bar_Ties.Enabled = false;
                uc_CMB_Bar_Closed_start.Enabled = false;

                if (Rudsection.IsExtended())
                {
                    uc_CMB_Bar_Closed_middle.Enabled = false;
                    // Clearing here leaves bottomBarSelected as it is, because the middle combo's
                    // handler ignores -1.
                    uc_CMB_Bar_Closed_middle.SelectedIndex = -1;
                }
                else
                {
                    if (isThisRevit)
                        uc_CMB_Bar_Closed_middle.Enabled = false;

                    uc_CMB_Bar_Closed_middle.BackColor = SystemColors.Control;
                }

                uc_CMB_Bar_Closed_end.Enabled = false;

                label3.ForeColor = SystemColors.ControlDark; label27.ForeColor = SystemColors.ControlDark;
                
                uc_CMB_Bar_Ties.SelectedIndex = -1;
                // If this changes the selection, the handler runs setBarSettings with no set
                // selected, and that empties the middle bar combo.
                uc_CMB_Bar_Closed_start.SelectedIndex = -1;
                uc_CMB_Bar_Closed_end.SelectedIndex = -1;
            }
            else
            {
                uc_CMB_Bar_Ties.Enabled = true;
                uc_CMB_Bar_Closed_start.Enabled = true;
                uc_CMB_Bar_Closed_end.Enabled = true;

                if (Rudsection.IsExtended())
                {
                    uc_CMB_Bar_Closed_middle.Enabled = true;
                    uc_CMB_Bar_Closed_middle.SetSelectedRecord(bottomBarSelected);
                }
                else
                {
                    if (isThisRevit)
                        uc_CMB_Bar_Closed_middle.Enabled = true;

                    uc_CMB_Bar_Closed_middle.BackColor = SystemColors.Window;
                }
                
                uc_CMB_Bar_Ties.SetSelectedRecord(mountPreset);
                uc_CMB_Bar_Closed_start.SetSelectedRecord(bottomDiameter);
                uc_CMB_Bar_Closed_end.SetSelectedRecord(tiePreset);
            }

            // The three length boxes are only editable for shape 3.
            if (comboImages == 3)
            {
                uc_L1Val.Enabled = true;
                uc_L2Val.Enabled = true;
                uc_L3Val.Enabled = true;
            }
            else
            {
                uc_L1Val.Enabled = false;
                uc_L2Val.Enabled = false;
                uc_L3Val.Enabled = false;
            }

            if (comboImages == 0)
            {
                label6.ForeColor = SystemColors.ControlDark; label20.ForeColor = SystemColors.ControlDark; label31.ForeColor = SystemColors.ControlDark;
                uc_ReinfMain_Diameter.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.SHOW_VALUE;

                // Section types other than 7, 2, 4 and 3 leave the current picture unchanged. The
                // same holds in each shape branch below.
                switch (Rudsection.Geometry.SectType)
                {
                    case 7:
                        {
                            pictureBox1.BackgroundImage =
                                            REX.DReinfColumn.Resources.Images.Images.ShapeBar1WalecBitmap();
                            break;
                        }
                    case 2:
                        {
                            pictureBox1.BackgroundImage =
                                            REX.DReinfColumn.Resources.Images.Images.ShapeBar1Bitmap();
                            break;
                        }
                    case 4:
                        {
                            pictureBox1.BackgroundImage =
                                            REX.DReinfColumn.Resources.Images.Images.ShapeBar1TBitmap();
                            break;
                        }
                    case 3:
                        {
                            pictureBox1.BackgroundImage =
                                            REX.DReinfColumn.Resources.Images.Images.ShapeBar1LBitmap();
                            break;
                        }
                }
            }
            else if (comboImages == 1)
            {
                label17.ForeColor = SystemColors.ControlDark; label18.ForeColor = SystemColors.ControlDark; label19.ForeColor = SystemColors.ControlDark;
                label6.ForeColor = SystemColors.ControlDark; label20.ForeColor = SystemColors.ControlDark; label31.ForeColor = SystemColors.ControlDark;

                // Shape 1 also disables the coefficient box, which still shows its value.
                uc_Coeff.Enabled = false; // coeff
                uc_Coeff.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.SHOW_VALUE;
                uc_ReinfMain_Diameter.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.SHOW_VALUE;

                switch (Rudsection.Geometry.SectType)
                {
                    case 7:
                        {
                            pictureBox1.BackgroundImage =
                                            REX.DReinfColumn.Resources.Images.Images.ShapeBar2WalecBitmap();
                            break;
                        }
                    case 2:
                        {
                            pictureBox1.BackgroundImage =
                                            REX.DReinfColumn.Resources.Images.Images.ShapeBar2Bitmap();
                            break;
                        }
                    case 4:
                        {
                            pictureBox1.BackgroundImage =
                                            REX.DReinfColumn.Resources.Images.Images.ShapeBar2TBitmap();
                            break;
                        }
                    case 3:
                        {
                            pictureBox1.BackgroundImage =
                                            REX.DReinfColumn.Resources.Images.Images.ShapeBar2LBitmap();
                            break;
                        }
                }
            }
            else if (comboImages == 2)
            {
                switch (Rudsection.Geometry.SectType)
                {
                    case 7:
                        {
                            pictureBox1.BackgroundImage =
                                REX.DReinfColumn.Resources.Images.Images.ShapeBar3WalecBitmap();
                            break;
                        }
                    case 2:
                        {
                            pictureBox1.BackgroundImage =
                                REX.DReinfColumn.Resources.Images.Images.ShapeBar3Bitmap();
                            break;
                        }
                    case 4:
                        {
                            pictureBox1.BackgroundImage =
                                REX.DReinfColumn.Resources.Images.Images.ShapeBar3TBitmap();
                            break;
                        }
                    case 3:
                        {
                            pictureBox1.BackgroundImage =
                            REX.DReinfColumn.Resources.Images.Images.ShapeBar3LBitmap();
                            break;
                        }
                }
            }
            else
            {
                // Reached for shape 3 and for any other comboImages value. Only this branch gives
                // the L labels normal text colour.
                switch (Rudsection.Geometry.SectType)
                {
                    case 7:
                        {
                            pictureBox1.BackgroundImage =
                                            REX.DReinfColumn.Resources.Images.Images.ShapeBar4WalecBitmap();
                            break;
                        }
                    case 2:
                        {
                            pictureBox1.BackgroundImage =
                                            REX.DReinfColumn.Resources.Images.Images.ShapeBar4Bitmap();
                            break;
                        }
                    case 4:
                        {
                            pictureBox1.BackgroundImage =
                                            REX.DReinfColumn.Resources.Images.Images.ShapeBar4TBitmap();
                            break;
                        }
                    case 3:
                        {
                            pictureBox1.BackgroundImage =
                                            REX.DReinfColumn.Resources.Images.Images.ShapeBar4LBitmap();
                            break;
                        }
                }

                // construction L_1; L_2, L_3 ; coeff
                uc_L1Label.ForeColor = SystemColors.ControlText;
                uc_L2Label.ForeColor = SystemColors.ControlText;
                uc_L3Label.ForeColor = SystemColors.ControlText;
            }
        }

        #endregion

        #region Events Methods

        /// <summary>
        /// Lets the host reapply visibility and enabling after outside changes, but only once
        /// LoadFromSettings has finished.
        /// </summary>
        public void RefreshIfInitialized()
        {
            if (canSetValues == true)
            {
                hideSectionAtUse();
                enableBarsSettings();
            }
        }

        private void comboBoxImage1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The index is cached before enableBarsSettings runs, because that method and
            // SaveToSettings read comboImages, not the combo itself.
            comboImages = comboBoxImage1.SelectedIndex;
            enableBarsSettings();
        }

        private void uc_CMB_Type_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Each selection handler ignores index -1, so clearing a combo keeps the last chosen
            // record in its field.
            if (uc_CMB_Type.SelectedIndex >= 0)
            {
                topBarPreset = uc_CMB_Type.GetSelectedRecord() as RebarHook;
            }
        }

        private void uc_Bar_Main_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (uc_Bar_Main.SelectedIndex >= 0)
            {
                // Only a real selection refills the bar combo here, and it passes the current
                // topBarSelected so that bar stays selected when it is in the new set.
                topDiameter = uc_Bar_Main.GetSelectedRecord() as BarSet;

                setBarSettings( uc_Bar_Main, uc_Rebar_Shear,
                                topBarSelected, 1);
            }
        }

        private void uc_CMB_Bar_Ties_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (uc_CMB_Bar_Ties.SelectedIndex >= 0)
            {
                mountPreset = uc_CMB_Bar_Ties.GetSelectedRecord() as RebarHook;
            }
        }

        private void uc_CMB_Bar_Closed_start_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (uc_CMB_Bar_Closed_start.SelectedIndex >= 0)
            {
                bottomDiameter = uc_CMB_Bar_Closed_start.GetSelectedRecord() as BarSet;
            }

            // This runs even when the selection is cleared, so the middle bar combo is emptied
            // along with it.
            setBarSettings( uc_CMB_Bar_Closed_start, uc_CMB_Bar_Closed_middle,
                            bottomBarSelected, 2);
        }

        private void uc_CMB_ShearDiam_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (uc_CMB_ShearDiam.SelectedIndex >= 0)
            {
                stirrupPreset = uc_CMB_ShearDiam.GetSelectedRecord() as RebarHook;
            }
        }

        private void uc_CMB_Bar_Closed_end_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (uc_CMB_Bar_Closed_end.SelectedIndex >= 0)
            {
                tiePreset = uc_CMB_Bar_Closed_end.GetSelectedRecord() as RebarHook;
            }
        }

        private void uc_Rebar_Shear_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (uc_Rebar_Shear.SelectedIndex >= 0)
            {
                topBarSelected = uc_Rebar_Shear.GetSelectedRecord() as RebarBend;
            }
        }

        private void uc_CMB_Bar_Closed_middle_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (uc_CMB_Bar_Closed_middle.SelectedIndex >= 0)
            {
                bottomBarSelected = uc_CMB_Bar_Closed_middle.GetSelectedRecord() as RebarBend;
            }
        }

        #endregion

        #region Unused

        private void uc_L3Val_TextChanged(object sender, EventArgs e)
        {
        }

        private void uc_L2Label_Click(object sender, EventArgs e)
        {

        }

        private void uc_ReinfShear_StartNumber_ValueChanged(object sender, EventArgs e)
        {
            
        }

        private void uc_L1Val_TextChanged(object sender, EventArgs e)
        {
        }

        #endregion

        /// <summary>
        /// Enabling turns on every top-level child, such as the group boxes and picture, then
        /// reloads everything. Selection fields and box values are replaced with what the extension
        /// data holds.
        /// </summary>
        public void SetPanelEnabled(bool enabled)
        {
            if (enabled)
            {
                foreach (System.Windows.Forms.Control control in this.Controls)
                {
                    control.Enabled = true;
                }
                LoadFromSettings();
                return;
            }

            // Disabling covers only top-level children. Non-group-box controls are also given the
            // window background so they do not show as greyed.
            foreach (System.Windows.Forms.Control control in this.Controls)
            {
                control.Enabled = false;
                if (!(control is System.Windows.Forms.GroupBox))
                {
                    control.BackColor = SystemColors.Window;
                }
            }
        }
    }
}
