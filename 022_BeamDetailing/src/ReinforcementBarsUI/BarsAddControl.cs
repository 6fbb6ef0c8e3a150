using System;
using System.ComponentModel;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.CREXEditbox;
using REX.Common;
using REX.Common.Engine.Controls;
using REX.DReinfBeam.Resources.Strings;
using App.SectionDrawing;
using BeamDesign;
using BeamReinforcement;
using ReinforcedBeamBars;
using Stirrup;
using RebarMaterials;
using RebarHooks;
using BarItems;
using ExtensionLaunching;
using BarComboControls;
using BeamParameters;
using ImageResources = REX.DReinfBeam.Resources.Images.Images;

namespace ReinforcementBarsUI
{
    internal class BarsAddControl : REXExtensionControl
    {
        #region Atributes

        /// <summary>
        /// Offset edit boxes of the three groups. LoadModel binds each one to a numbered
        /// ParameterBinder slot, and the handlers and UpdateSpanParameters reach them only through
        /// that slot number, so the field name and the slot do not line up (edLl2, for example, is
        /// slot 9).
        /// </summary>
        private Autodesk.REX.Controls.CREXEditbox.EditBox edLr2;
        private Autodesk.REX.Controls.CREXEditbox.EditBox edDiam2;
        private Autodesk.REX.Controls.CREXEditbox.EditBox edLr3;
        private Autodesk.REX.Controls.CREXEditbox.EditBox edLl2;
        private Autodesk.REX.Controls.CREXEditbox.EditBox edLl3;
        private Autodesk.REX.Controls.CREXEditbox.EditBox edDiam3;
        private Autodesk.REX.Controls.CREXEditbox.EditBox edLpMax;
        /// <summary>
        /// Bound to slot 5 and filled from GetSpanSupportValue for the current span.
        /// UpdateParameters disables it and m_EditBoxList_TextChanged stores nothing for slot 5, so
        /// it only displays a value.
        /// </summary>
        private Autodesk.REX.Controls.CREXEditbox.EditBox edSpanLen;

        #region MS designer

        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        /// <summary>
        /// groupBox1, groupBox2 and groupBox3 hold the left, middle and right groups.
        /// ParemetersEnabledUpdate walks a group box's Controls recursively when its checkbox
        /// changes, so any control added to one of them is enabled, disabled and recoloured
        /// together with that group.
        /// </summary>
        private System.Windows.Forms.GroupBox groupBox1;
        /// <summary>
        /// Each group has three combos: material, bar and hook. Only the material combos carry a
        /// Tag, and ParemetersEnabledUpdate uses the presence of that Tag to keep them disabled
        /// unless m_bPlan is set.
        /// </summary>
        private BarComboBox cboLeftBarMaterial;
        private BarComboBox cboLeftBar;
        private BarComboBox cboLeftBarHook;
        private System.Windows.Forms.CheckBox chkLeftBar;
        private Autodesk.REX.Controls.REXPictureBox pictureBox1;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.CheckBox chkMiddleBar;
        private Autodesk.REX.Controls.REXPictureBox pictureBox2;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.Label label20;
        private BarComboBox cboMiddleBarMaterial;
        private BarComboBox cboMiddleBar;
        private BarComboBox cboMiddleBarHook;
        private System.Windows.Forms.GroupBox groupBox3;
        private System.Windows.Forms.CheckBox chkRightBar;
        private Autodesk.REX.Controls.REXPictureBox pictureBox3;
        private System.Windows.Forms.Label label26;
        private System.Windows.Forms.Label label27;
        private System.Windows.Forms.Label label28;
        private System.Windows.Forms.Label label29;
        private System.Windows.Forms.Label label30;
        private BarComboBox cboRightBarMaterial;
        private BarComboBox cboRightBar;
        private BarComboBox cboRightBarHook;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.Label label35;
        private System.Windows.Forms.Label label31;
        /// <summary>
        /// Selects the span, counted from 1. Its ValueChanged handler sets m_nLevel and reloads
        /// every control from that span's arrays; a value of 0 is ignored there.
        /// </summary>
        private System.Windows.Forms.NumericUpDown updnSpan;
        private System.Windows.Forms.ImageList imageList2;
        /// <summary>
        /// Bar-count spinners of the three groups, writing SpanBarCounts, SideBarCounts and
        /// BottomBarCounts respectively. They are ReadOnly, so a value comes only from the arrows
        /// or from code, and NormalizeSpanValues sets their Increment so the arrows step in whole
        /// multiples of one value.
        /// </summary>
        private System.Windows.Forms.NumericUpDown updnLeftBar;
        private System.Windows.Forms.NumericUpDown updnMiddleBar;
        private System.Windows.Forms.NumericUpDown updnRightBar;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.Label label42;
        private System.Windows.Forms.Label label39;
        private System.Windows.Forms.Label label25;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Label label11;
        private Autodesk.REX.Controls.CREXEditbox.EditBox edLr1;
        private Autodesk.REX.Controls.CREXEditbox.EditBox edLl1;
        private Autodesk.REX.Controls.CREXEditbox.EditBox edDiam1;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.Label label19;
        private System.Windows.Forms.Label label21;
        private System.Windows.Forms.Label label34;
        private System.Windows.Forms.Label label23;
        private System.Windows.Forms.Label label41;
        private System.Windows.Forms.Label label40;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label45;
        private System.Windows.Forms.Label label44;
        private System.Windows.Forms.Label label43;
        private REX.Common.Engine.Controls.REXIndexLabel rilSpanLen;
        private System.Windows.Forms.Label label22;
        private REX.Common.Engine.Controls.REXIndexLabel rexIndexLabel1;

        #endregion

        #region Variables

        /// <summary>
        /// Compared with the host product type. An equal value sets m_bPlan in the constructor; for
        /// any other value m_bPlan is left to LoadModel, which sets it when the beam data is
        /// locked.
        /// </summary>
        private const int RebarProductType = 3;
        /// <summary>
        /// Upper limit that LoadModel gives all four spinners before any value is loaded;
        /// NormalizeSpanValues later narrows the three count spinners to multiples of their step.
        /// </summary>
        private const int MaxCountValue = 300;
        /// <summary>
        /// Region id passed, together with a zero-based span index, to SetRegionValue on the layout
        /// host whenever a stored value should be redrawn.
        /// </summary>
        private const int SectionRegionId = 5;
        /// <summary>
        /// A spacing from the stirrup settings below this is treated as unset and replaced by
        /// DefaultUnitFactor in UpdateSpanParameters.
        /// </summary>
        private const double MinDistance = 1e-05;
        /// <summary>
        /// Name of the layout page on which updnSpan_ValueChanged also pushes the new span to the
        /// layout host; on any other page that push is skipped.
        /// </summary>
        private const string ReinforcementPageName = "L6";
        /// <summary>
        /// Results of GetConnectType: ConnectEnd when the side asked about lies at an end of the
        /// beam, ConnectMid when another span adjoins it. UpdateDefMidBarSet compares the result
        /// with the literals 0 and 1, so these two values have to stay as they are.
        /// </summary>
        private const byte ConnectEnd = 0;
        private const byte ConnectMid = 1;

        /// <summary>
        /// True once LoadModel has finished and outside a span switch. Handlers check it before
        /// asking the layout host to redraw, SetSpanIndex does nothing while it is false, and
        /// IsReady returns it.
        /// </summary>
        private bool m_bLoad;
        /// <summary>
        /// Set by m_EditBoxList_TextChanged when an edit wrote a value into a span array;
        /// m_EditBoxList_FocusLost redraws only while it is set and then clears it.
        /// </summary>
        private bool m_bMaterialLoad;
        /// <summary>
        /// Selected span counted from 1, matching updnSpan. TryGetCurrentIndex turns it into the
        /// array index m_nLevel - 1 and reports failure when that is negative; SaveModel writes it
        /// back as SelectedSpan.
        /// </summary>
        private int m_nLevel;
        /// <summary>
        /// Whether the material combos may be enabled. Only the constructor and LoadModel assign
        /// it, and LoadModel only ever sets it to true, so once set it stays set for the life of
        /// the control.
        /// </summary>
        private bool m_bPlan;

        /// <summary>
        /// Beam data taken from the extension in LoadModel. It is null until then and most methods
        /// here read it directly, so LoadModel has to run before them; SaveModel is the one that
        /// tests it for null.
        /// </summary>
        private BeamDesignData m_ConfML;
        /// <summary>
        /// Maps slot numbers 0 to 9 to the edit boxes. LoadModel creates it, binds the boxes and
        /// attaches the change and edit handlers to it; values, limits and change events all travel
        /// through these slot numbers.
        /// </summary>
        private ParameterBinder m_EditBoxList;

        #endregion

        #endregion


        #region Construction

        /// <summary>
        /// Create control.
        /// </summary>
        /// <param name="Ext">REXTension</param>
        public BarsAddControl(REXExtension Ext)
            : base(Ext)
        {
            // Cleared so nothing counts as loaded until LoadModel has run.
            m_bLoad = false;
            m_bPlan = ((int)ThisExtension.Context.Product.Type == RebarProductType ? true : false);

            // Inside InitializeComponents every checkbox state and spinner limit is assigned
            // before the matching event handler is attached, so these assignments reach none of
            // the handlers, which all need m_ConfML.
            InitializeComponents();          
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponents()
        {
            // Container passed to both ImageList constructors, so Dispose releases the image lists
            // through it.
            this.components = new System.ComponentModel.Container();
            // Sizes, positions and texts of the controls come from this control's resources
            // through the ApplyResources calls below, keyed by each control's name.
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BarsAddControl));
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.edLr1 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edLl1 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edDiam1 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.label11 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label41 = new System.Windows.Forms.Label();
            this.label40 = new System.Windows.Forms.Label();
            this.label13 = new System.Windows.Forms.Label();
            this.label34 = new System.Windows.Forms.Label();
            this.label23 = new System.Windows.Forms.Label();
            this.updnLeftBar = new System.Windows.Forms.NumericUpDown();
            this.chkLeftBar = new System.Windows.Forms.CheckBox();
            this.pictureBox1 = new Autodesk.REX.Controls.REXPictureBox();
            this.label5 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.cboLeftBarMaterial = new BarComboBox();
            this.cboLeftBar = new BarComboBox();
            this.cboLeftBarHook = new BarComboBox();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.edLr2 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edLl2 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.label7 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.label10 = new System.Windows.Forms.Label();
            this.label14 = new System.Windows.Forms.Label();
            this.label19 = new System.Windows.Forms.Label();
            this.label21 = new System.Windows.Forms.Label();
            this.edDiam2 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.updnMiddleBar = new System.Windows.Forms.NumericUpDown();
            this.chkMiddleBar = new System.Windows.Forms.CheckBox();
            this.pictureBox2 = new Autodesk.REX.Controls.REXPictureBox();
            this.label15 = new System.Windows.Forms.Label();
            this.label16 = new System.Windows.Forms.Label();
            this.label17 = new System.Windows.Forms.Label();
            this.label18 = new System.Windows.Forms.Label();
            this.label20 = new System.Windows.Forms.Label();
            this.cboMiddleBarMaterial = new BarComboBox();
            this.cboMiddleBar = new BarComboBox();
            this.cboMiddleBarHook = new BarComboBox();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.edLr3 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edLl3 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edDiam3 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.label12 = new System.Windows.Forms.Label();
            this.label45 = new System.Windows.Forms.Label();
            this.label44 = new System.Windows.Forms.Label();
            this.label43 = new System.Windows.Forms.Label();
            this.label42 = new System.Windows.Forms.Label();
            this.label39 = new System.Windows.Forms.Label();
            this.label25 = new System.Windows.Forms.Label();
            this.updnRightBar = new System.Windows.Forms.NumericUpDown();
            this.chkRightBar = new System.Windows.Forms.CheckBox();
            this.pictureBox3 = new Autodesk.REX.Controls.REXPictureBox();
            this.label26 = new System.Windows.Forms.Label();
            this.label27 = new System.Windows.Forms.Label();
            this.label28 = new System.Windows.Forms.Label();
            this.label29 = new System.Windows.Forms.Label();
            this.label30 = new System.Windows.Forms.Label();
            this.cboRightBarMaterial = new BarComboBox();
            this.cboRightBar = new BarComboBox();
            this.cboRightBarHook = new BarComboBox();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.rilSpanLen = new REX.Common.Engine.Controls.REXIndexLabel();
            this.label35 = new System.Windows.Forms.Label();
            this.label31 = new System.Windows.Forms.Label();
            this.updnSpan = new System.Windows.Forms.NumericUpDown();
            this.imageList2 = new System.Windows.Forms.ImageList(this.components);
            this.rexIndexLabel1 = new REX.Common.Engine.Controls.REXIndexLabel();
            this.edLpMax = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edSpanLen = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.label22 = new System.Windows.Forms.Label();
            // Layout of the four group boxes and of the control is suspended, and the spinners and
            // picture boxes held in initialization, until every property is set; the matching
            // ResumeLayout and EndInit calls at the end close them in the same pairing.
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.updnLeftBar)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.updnMiddleBar)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).BeginInit();
            this.groupBox3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.updnRightBar)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).BeginInit();
            this.groupBox4.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.updnSpan)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.edLr1);
            this.groupBox1.Controls.Add(this.edLl1);
            this.groupBox1.Controls.Add(this.edDiam1);
            this.groupBox1.Controls.Add(this.label11);
            this.groupBox1.Controls.Add(this.label6);
            this.groupBox1.Controls.Add(this.label41);
            this.groupBox1.Controls.Add(this.label40);
            this.groupBox1.Controls.Add(this.label13);
            this.groupBox1.Controls.Add(this.label34);
            this.groupBox1.Controls.Add(this.label23);
            this.groupBox1.Controls.Add(this.updnLeftBar);
            this.groupBox1.Controls.Add(this.chkLeftBar);
            this.groupBox1.Controls.Add(this.pictureBox1);
            this.groupBox1.Controls.Add(this.label5);
            this.groupBox1.Controls.Add(this.label4);
            this.groupBox1.Controls.Add(this.label2);
            this.groupBox1.Controls.Add(this.label1);
            this.groupBox1.Controls.Add(this.label3);
            this.groupBox1.Controls.Add(this.cboLeftBarMaterial);
            this.groupBox1.Controls.Add(this.cboLeftBar);
            this.groupBox1.Controls.Add(this.cboLeftBarHook);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // edLr1
            // 
            this.edLr1.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edLr1.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edLr1.CorrectValue = "";
            this.edLr1.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ControlType_Double;
            this.edLr1.Epsilon = 0D;
            this.edLr1.InvalidCharacters = "";
            resources.ApplyResources(this.edLr1, "edLr1");
            this.edLr1.Name = "edLr1";
            this.edLr1.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableAction_Nothing;
            this.edLr1.RangeMax = 0D;
            this.edLr1.RangeMin = 0D;
            this.edLr1.RememberCorrect = true;
            this.edLr1.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FractialRound_None;
            this.edLr1.RoundingIncrement = 0.01D;
            this.edLr1.Separator = ".";
            // Edit boxes tagged UC_StructureDim are enabled and disabled with their group by
            // ParemetersEnabledUpdate; the diameter boxes carry UC_SectionDiam instead, which that
            // method checks to leave their Enabled state alone.
            this.edLr1.Tag = "UC_StructureDim";
            // 
            // edLl1
            // 
            this.edLl1.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edLl1.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edLl1.CorrectValue = "";
            this.edLl1.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ControlType_Double;
            this.edLl1.Epsilon = 0D;
            this.edLl1.InvalidCharacters = "";
            resources.ApplyResources(this.edLl1, "edLl1");
            this.edLl1.Name = "edLl1";
            this.edLl1.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableAction_Nothing;
            this.edLl1.RangeMax = 0D;
            this.edLl1.RangeMin = 0D;
            this.edLl1.RememberCorrect = true;
            this.edLl1.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FractialRound_None;
            this.edLl1.RoundingIncrement = 0.01D;
            this.edLl1.Separator = ".";
            this.edLl1.Tag = "UC_StructureDim";
            // 
            // edDiam1
            // 
            this.edDiam1.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edDiam1.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edDiam1.CorrectValue = "";
            this.edDiam1.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ControlType_Double;
            this.edDiam1.Epsilon = 0D;
            this.edDiam1.InvalidCharacters = "";
            resources.ApplyResources(this.edDiam1, "edDiam1");
            this.edDiam1.Name = "edDiam1";
            this.edDiam1.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableAction_Nothing;
            this.edDiam1.RangeMax = 0D;
            this.edDiam1.RangeMin = 0D;
            this.edDiam1.RememberCorrect = true;
            this.edDiam1.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FractialRound_None;
            this.edDiam1.RoundingIncrement = 0.01D;
            this.edDiam1.Separator = ".";
            // UC_SectionDiam marks a diameter box. DimAndImageLoad disables it and
            // ParemetersEnabledUpdate never enables it, so it only shows the diameter that
            // SelectedChangedMidSideBars writes from the chosen bar.
            this.edDiam1.Tag = "UC_SectionDiam";
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // label41
            // 
            resources.ApplyResources(this.label41, "label41");
            this.label41.Name = "label41";
            // 
            // label40
            // 
            resources.ApplyResources(this.label40, "label40");
            this.label40.Name = "label40";
            // 
            // label13
            // 
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            // 
            // label34
            // 
            resources.ApplyResources(this.label34, "label34");
            this.label34.Name = "label34";
            // 
            // label23
            // 
            resources.ApplyResources(this.label23, "label23");
            this.label23.Name = "label23";
            // 
            // updnLeftBar
            // 
            resources.ApplyResources(this.updnLeftBar, "updnLeftBar");
            this.updnLeftBar.BackColor = System.Drawing.SystemColors.Window;
            // The limit set here is replaced by MaxCountValue in LoadModel and by a multiple of
            // the step in NormalizeSpanValues.
            this.updnLeftBar.Maximum = new decimal(new int[] {
            3000,
            0,
            0,
            0});
            this.updnLeftBar.Name = "updnLeftBar";
            this.updnLeftBar.ReadOnly = true;
            this.updnLeftBar.ValueChanged += new System.EventHandler(updnLeftBar_ValueChanged);
            // 
            // chkLeftBar
            // 
            resources.ApplyResources(this.chkLeftBar, "chkLeftBar");
            // Starts checked; the state is later overwritten from SpanHasBars of the current span
            // in UpdateSpanParameters.
            this.chkLeftBar.Checked = true;
            this.chkLeftBar.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkLeftBar.Name = "chkLeftBar";
            this.chkLeftBar.UseVisualStyleBackColor = true;
            this.chkLeftBar.CheckedChanged += new System.EventHandler(chkLeftBar_CheckedChanged);
            // 
            // pictureBox1
            // 
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            this.label2.Tag = "";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // cboLeftBarMaterial
            // 
            this.cboLeftBarMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboLeftBarMaterial.FormattingEnabled = true;
            resources.ApplyResources(this.cboLeftBarMaterial, "cboLeftBarMaterial");
            this.cboLeftBarMaterial.Name = "cboLeftBarMaterial";
            // The Tag text itself is compared nowhere here; ParemetersEnabledUpdate only tests
            // whether Tag is null, which is what sets the material combos apart from the bar and
            // hook combos.
            this.cboLeftBarMaterial.Tag = "Material";
            this.cboLeftBarMaterial.SelectedIndexChanged += new System.EventHandler(cboLeftBarMaterial_SelectedIndexChanged);
            // 
            // cboLeftBar
            // 
            resources.ApplyResources(this.cboLeftBar, "cboLeftBar");
            this.cboLeftBar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboLeftBar.FormattingEnabled = true;
            this.cboLeftBar.Name = "cboLeftBar";
            this.cboLeftBar.SelectedIndexChanged += new System.EventHandler(cboLeftBar_SelectedIndexChanged);
            // 
            // cboLeftBarHook
            // 
            resources.ApplyResources(this.cboLeftBarHook, "cboLeftBarHook");
            this.cboLeftBarHook.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboLeftBarHook.FormattingEnabled = true;
            this.cboLeftBarHook.Name = "cboLeftBarHook";
            this.cboLeftBarHook.SelectedIndexChanged += new System.EventHandler(cboLeftBarHook_SelectedIndexChanged);
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.edLr2);
            this.groupBox2.Controls.Add(this.edLl2);
            this.groupBox2.Controls.Add(this.label7);
            this.groupBox2.Controls.Add(this.label8);
            this.groupBox2.Controls.Add(this.label9);
            this.groupBox2.Controls.Add(this.label10);
            this.groupBox2.Controls.Add(this.label14);
            this.groupBox2.Controls.Add(this.label19);
            this.groupBox2.Controls.Add(this.label21);
            this.groupBox2.Controls.Add(this.edDiam2);
            this.groupBox2.Controls.Add(this.updnMiddleBar);
            this.groupBox2.Controls.Add(this.chkMiddleBar);
            this.groupBox2.Controls.Add(this.pictureBox2);
            this.groupBox2.Controls.Add(this.label15);
            this.groupBox2.Controls.Add(this.label16);
            this.groupBox2.Controls.Add(this.label17);
            this.groupBox2.Controls.Add(this.label18);
            this.groupBox2.Controls.Add(this.label20);
            this.groupBox2.Controls.Add(this.cboMiddleBarMaterial);
            this.groupBox2.Controls.Add(this.cboMiddleBar);
            this.groupBox2.Controls.Add(this.cboMiddleBarHook);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // edLr2
            // 
            this.edLr2.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edLr2.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edLr2.CorrectValue = "";
            this.edLr2.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ControlType_Double;
            this.edLr2.Epsilon = 0D;
            this.edLr2.InvalidCharacters = "";
            resources.ApplyResources(this.edLr2, "edLr2");
            this.edLr2.Name = "edLr2";
            this.edLr2.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableAction_Nothing;
            this.edLr2.RangeMax = 0D;
            this.edLr2.RangeMin = 0D;
            this.edLr2.RememberCorrect = true;
            this.edLr2.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FractialRound_None;
            this.edLr2.RoundingIncrement = 0.01D;
            this.edLr2.Separator = ".";
            this.edLr2.Tag = "UC_StructureDim";
            // 
            // edLl2
            // 
            this.edLl2.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edLl2.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edLl2.CorrectValue = "";
            this.edLl2.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ControlType_Double;
            this.edLl2.Epsilon = 0D;
            this.edLl2.InvalidCharacters = "";
            resources.ApplyResources(this.edLl2, "edLl2");
            this.edLl2.Name = "edLl2";
            this.edLl2.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableAction_Nothing;
            this.edLl2.RangeMax = 0D;
            this.edLl2.RangeMin = 0D;
            this.edLl2.RememberCorrect = true;
            this.edLl2.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FractialRound_None;
            this.edLl2.RoundingIncrement = 0.01D;
            this.edLl2.Separator = ".";
            this.edLl2.Tag = "UC_StructureDim";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // label14
            // 
            resources.ApplyResources(this.label14, "label14");
            this.label14.Name = "label14";
            // 
            // label19
            // 
            resources.ApplyResources(this.label19, "label19");
            this.label19.Name = "label19";
            // 
            // label21
            // 
            resources.ApplyResources(this.label21, "label21");
            this.label21.Name = "label21";
            // 
            // edDiam2
            // 
            this.edDiam2.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edDiam2.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edDiam2.CorrectValue = "";
            this.edDiam2.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ControlType_Double;
            this.edDiam2.Epsilon = 0D;
            this.edDiam2.InvalidCharacters = "";
            resources.ApplyResources(this.edDiam2, "edDiam2");
            this.edDiam2.Name = "edDiam2";
            this.edDiam2.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableAction_Nothing;
            this.edDiam2.RangeMax = 0D;
            this.edDiam2.RangeMin = 0D;
            this.edDiam2.RememberCorrect = true;
            this.edDiam2.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FractialRound_None;
            this.edDiam2.RoundingIncrement = 0.01D;
            this.edDiam2.Separator = ".";
            this.edDiam2.Tag = "UC_SectionDiam";
            // 
            // updnMiddleBar
            // 
            resources.ApplyResources(this.updnMiddleBar, "updnMiddleBar");
            this.updnMiddleBar.BackColor = System.Drawing.SystemColors.Window;
            this.updnMiddleBar.Maximum = new decimal(new int[] {
            3000,
            0,
            0,
            0});
            this.updnMiddleBar.Name = "updnMiddleBar";
            this.updnMiddleBar.ReadOnly = true;
            this.updnMiddleBar.ValueChanged += new System.EventHandler(updnMiddleBar_ValueChanged);
            // 
            // chkMiddleBar
            // 
            resources.ApplyResources(this.chkMiddleBar, "chkMiddleBar");
            this.chkMiddleBar.Checked = true;
            this.chkMiddleBar.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkMiddleBar.Name = "chkMiddleBar";
            this.chkMiddleBar.UseVisualStyleBackColor = true;
            this.chkMiddleBar.CheckedChanged += new System.EventHandler(chkMiddleBar_CheckedChanged);
            // 
            // pictureBox2
            // 
            resources.ApplyResources(this.pictureBox2, "pictureBox2");
            this.pictureBox2.Name = "pictureBox2";
            this.pictureBox2.TabStop = false;
            // 
            // label15
            // 
            resources.ApplyResources(this.label15, "label15");
            this.label15.Name = "label15";
            // 
            // label16
            // 
            resources.ApplyResources(this.label16, "label16");
            this.label16.Name = "label16";
            // 
            // label17
            // 
            resources.ApplyResources(this.label17, "label17");
            this.label17.Name = "label17";
            // 
            // label18
            // 
            resources.ApplyResources(this.label18, "label18");
            this.label18.Name = "label18";
            // 
            // label20
            // 
            resources.ApplyResources(this.label20, "label20");
            this.label20.Name = "label20";
            // 
            // cboMiddleBarMaterial
            // 
            this.cboMiddleBarMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboMiddleBarMaterial.FormattingEnabled = true;
            resources.ApplyResources(this.cboMiddleBarMaterial, "cboMiddleBarMaterial");
            this.cboMiddleBarMaterial.Name = "cboMiddleBarMaterial";
            this.cboMiddleBarMaterial.Tag = "Material";
            this.cboMiddleBarMaterial.SelectedIndexChanged += new System.EventHandler(cboMiddleBarMaterial_SelectedIndexChanged);
            // 
            // cboMiddleBar
            // 
            resources.ApplyResources(this.cboMiddleBar, "cboMiddleBar");
            this.cboMiddleBar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboMiddleBar.FormattingEnabled = true;
            this.cboMiddleBar.Name = "cboMiddleBar";
            this.cboMiddleBar.SelectedIndexChanged += new System.EventHandler(cboMiddleBar_SelectedIndexChanged);
            // 
            // cboMiddleBarHook
            // 
            resources.ApplyResources(this.cboMiddleBarHook, "cboMiddleBarHook");
            this.cboMiddleBarHook.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboMiddleBarHook.FormattingEnabled = true;
            this.cboMiddleBarHook.Name = "cboMiddleBarHook";
            this.cboMiddleBarHook.SelectedIndexChanged += new System.EventHandler(cboMiddleBarHook_SelectedIndexChanged);
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.edLr3);
            this.groupBox3.Controls.Add(this.edLl3);
            this.groupBox3.Controls.Add(this.edDiam3);
            this.groupBox3.Controls.Add(this.label12);
            this.groupBox3.Controls.Add(this.label45);
            this.groupBox3.Controls.Add(this.label44);
            this.groupBox3.Controls.Add(this.label43);
            this.groupBox3.Controls.Add(this.label42);
            this.groupBox3.Controls.Add(this.label39);
            this.groupBox3.Controls.Add(this.label25);
            this.groupBox3.Controls.Add(this.updnRightBar);
            this.groupBox3.Controls.Add(this.chkRightBar);
            this.groupBox3.Controls.Add(this.pictureBox3);
            this.groupBox3.Controls.Add(this.label26);
            this.groupBox3.Controls.Add(this.label27);
            this.groupBox3.Controls.Add(this.label28);
            this.groupBox3.Controls.Add(this.label29);
            this.groupBox3.Controls.Add(this.label30);
            this.groupBox3.Controls.Add(this.cboRightBarMaterial);
            this.groupBox3.Controls.Add(this.cboRightBar);
            this.groupBox3.Controls.Add(this.cboRightBarHook);
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            // 
            // edLr3
            // 
            this.edLr3.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edLr3.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edLr3.CorrectValue = "";
            this.edLr3.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ControlType_Double;
            this.edLr3.Epsilon = 0D;
            this.edLr3.InvalidCharacters = "";
            resources.ApplyResources(this.edLr3, "edLr3");
            this.edLr3.Name = "edLr3";
            this.edLr3.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableAction_Nothing;
            this.edLr3.RangeMax = 0D;
            this.edLr3.RangeMin = 0D;
            this.edLr3.RememberCorrect = true;
            this.edLr3.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FractialRound_None;
            this.edLr3.RoundingIncrement = 0.01D;
            this.edLr3.Separator = ".";
            this.edLr3.Tag = "UC_StructureDim";
            // 
            // edLl3
            // 
            this.edLl3.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edLl3.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edLl3.CorrectValue = "";
            this.edLl3.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ControlType_Double;
            this.edLl3.Epsilon = 0D;
            this.edLl3.InvalidCharacters = "";
            resources.ApplyResources(this.edLl3, "edLl3");
            this.edLl3.Name = "edLl3";
            this.edLl3.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableAction_Nothing;
            this.edLl3.RangeMax = 0D;
            this.edLl3.RangeMin = 0D;
            this.edLl3.RememberCorrect = true;
            this.edLl3.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FractialRound_None;
            this.edLl3.RoundingIncrement = 0.01D;
            this.edLl3.Separator = ".";
            this.edLl3.Tag = "UC_StructureDim";
            // 
            // edDiam3
            // 
            this.edDiam3.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edDiam3.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edDiam3.CorrectValue = "";
            this.edDiam3.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ControlType_Double;
            this.edDiam3.Epsilon = 0D;
            this.edDiam3.InvalidCharacters = "";
            resources.ApplyResources(this.edDiam3, "edDiam3");
            this.edDiam3.Name = "edDiam3";
            this.edDiam3.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableAction_Nothing;
            this.edDiam3.RangeMax = 0D;
            this.edDiam3.RangeMin = 0D;
            this.edDiam3.RememberCorrect = true;
            this.edDiam3.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FractialRound_None;
            this.edDiam3.RoundingIncrement = 0.01D;
            this.edDiam3.Separator = ".";
            this.edDiam3.Tag = "UC_SectionDiam";
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            // 
            // label45
            // 
            resources.ApplyResources(this.label45, "label45");
            this.label45.Name = "label45";
            // 
            // label44
            // 
            resources.ApplyResources(this.label44, "label44");
            this.label44.Name = "label44";
            // 
            // label43
            // 
            resources.ApplyResources(this.label43, "label43");
            this.label43.Name = "label43";
            // 
            // label42
            // 
            resources.ApplyResources(this.label42, "label42");
            this.label42.Name = "label42";
            // 
            // label39
            // 
            resources.ApplyResources(this.label39, "label39");
            this.label39.Name = "label39";
            // 
            // label25
            // 
            resources.ApplyResources(this.label25, "label25");
            this.label25.Name = "label25";
            // 
            // updnRightBar
            // 
            resources.ApplyResources(this.updnRightBar, "updnRightBar");
            this.updnRightBar.BackColor = System.Drawing.SystemColors.Window;
            this.updnRightBar.Maximum = new decimal(new int[] {
            3000,
            0,
            0,
            0});
            this.updnRightBar.Name = "updnRightBar";
            this.updnRightBar.ReadOnly = true;
            this.updnRightBar.ValueChanged += new System.EventHandler(updnRightBar_ValueChanged);
            // 
            // chkRightBar
            // 
            resources.ApplyResources(this.chkRightBar, "chkRightBar");
            this.chkRightBar.Checked = true;
            this.chkRightBar.CheckState = System.Windows.Forms.CheckState.Checked;
            this.chkRightBar.Name = "chkRightBar";
            this.chkRightBar.UseVisualStyleBackColor = true;
            this.chkRightBar.CheckedChanged += new System.EventHandler(chkRightBar_CheckedChanged);
            // 
            // pictureBox3
            // 
            resources.ApplyResources(this.pictureBox3, "pictureBox3");
            this.pictureBox3.Name = "pictureBox3";
            this.pictureBox3.TabStop = false;
            // 
            // label26
            // 
            resources.ApplyResources(this.label26, "label26");
            this.label26.Name = "label26";
            // 
            // label27
            // 
            resources.ApplyResources(this.label27, "label27");
            this.label27.Name = "label27";
            // 
            // label28
            // 
            resources.ApplyResources(this.label28, "label28");
            this.label28.Name = "label28";
            // 
            // label29
            // 
            resources.ApplyResources(this.label29, "label29");
            this.label29.Name = "label29";
            // 
            // label30
            // 
            resources.ApplyResources(this.label30, "label30");
            this.label30.Name = "label30";
            // 
            // cboRightBarMaterial
            // 
            this.cboRightBarMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboRightBarMaterial.FormattingEnabled = true;
            resources.ApplyResources(this.cboRightBarMaterial, "cboRightBarMaterial");
            this.cboRightBarMaterial.Name = "cboRightBarMaterial";
            this.cboRightBarMaterial.Tag = "Material";
            this.cboRightBarMaterial.SelectedIndexChanged += new System.EventHandler(cboRightBarMaterial_SelectedIndexChanged);
            // 
            // cboRightBar
            // 
            resources.ApplyResources(this.cboRightBar, "cboRightBar");
            this.cboRightBar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboRightBar.FormattingEnabled = true;
            this.cboRightBar.Name = "cboRightBar";
            this.cboRightBar.SelectedIndexChanged += new System.EventHandler(cboRightBar_SelectedIndexChanged);
            // 
            // cboRightBarHook
            // 
            resources.ApplyResources(this.cboRightBarHook, "cboRightBarHook");
            this.cboRightBarHook.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboRightBarHook.FormattingEnabled = true;
            this.cboRightBarHook.Name = "cboRightBarHook";
            this.cboRightBarHook.SelectedIndexChanged += new System.EventHandler(cboRightBarHook_SelectedIndexChanged);
            // 
            // imageList1
            // 
            this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
            resources.ApplyResources(this.imageList1, "imageList1");
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.rexIndexLabel1);
            this.groupBox4.Controls.Add(this.edLpMax);
            this.groupBox4.Controls.Add(this.label22);
            this.groupBox4.Controls.Add(this.rilSpanLen);
            this.groupBox4.Controls.Add(this.edSpanLen);
            this.groupBox4.Controls.Add(this.label35);
            this.groupBox4.Controls.Add(this.label31);
            this.groupBox4.Controls.Add(this.updnSpan);
            resources.ApplyResources(this.groupBox4, "groupBox4");
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.TabStop = false;
            // 
            // rilSpanLen
            // 
            resources.ApplyResources(this.rilSpanLen, "rilSpanLen");
            this.rilSpanLen.IndexCoeff = 0.9D;
            this.rilSpanLen.LeftAlign = false;
            this.rilSpanLen.Name = "rilSpanLen";
            // 
            // label35
            // 
            resources.ApplyResources(this.label35, "label35");
            this.label35.Name = "label35";
            // 
            // label31
            // 
            resources.ApplyResources(this.label31, "label31");
            this.label31.Name = "label31";
            // 
            // updnSpan
            // 
            resources.ApplyResources(this.updnSpan, "updnSpan");
            // No range is set here; LoadModel first allows 0 to MaxCountValue and UpdateParameters
            // then narrows it to 1 through the number of spans.
            this.updnSpan.Name = "updnSpan";
            this.updnSpan.ValueChanged += new System.EventHandler(updnSpan_ValueChanged);
            // 
            // imageList2
            // 
            this.imageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
            resources.ApplyResources(this.imageList2, "imageList2");
            this.imageList2.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // rexIndexLabel1
            // 
            resources.ApplyResources(this.rexIndexLabel1, "rexIndexLabel1");
            this.rexIndexLabel1.IndexCoeff = 0.9D;
            this.rexIndexLabel1.LeftAlign = false;
            this.rexIndexLabel1.Name = "rexIndexLabel1";
            // 
            // edLpMax
            // 
            this.edLpMax.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edLpMax.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edLpMax.CorrectValue = "";
            this.edLpMax.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ControlType_Double;
            this.edLpMax.Epsilon = 0D;
            this.edLpMax.InvalidCharacters = "";
            resources.ApplyResources(this.edLpMax, "edLpMax");
            this.edLpMax.Name = "edLpMax";
            this.edLpMax.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableAction_Nothing;
            this.edLpMax.RangeMax = 0D;
            this.edLpMax.RangeMin = 0D;
            this.edLpMax.RememberCorrect = true;
            this.edLpMax.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FractialRound_None;
            this.edLpMax.RoundingIncrement = 0.01D;
            this.edLpMax.Separator = ".";
            this.edLpMax.Tag = "UC_StructureDim";
            // 
            // edSpanLen
            // 
            this.edSpanLen.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edSpanLen.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edSpanLen.CorrectValue = "";
            this.edSpanLen.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.ControlType_Double;
            this.edSpanLen.Epsilon = 0D;
            this.edSpanLen.InvalidCharacters = "";
            resources.ApplyResources(this.edSpanLen, "edSpanLen");
            this.edSpanLen.Name = "edSpanLen";
            this.edSpanLen.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableAction_Nothing;
            this.edSpanLen.RangeMax = 0D;
            this.edSpanLen.RangeMin = 0D;
            this.edSpanLen.RememberCorrect = true;
            this.edSpanLen.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FractialRound_None;
            this.edSpanLen.RoundingIncrement = 0.01D;
            this.edSpanLen.Separator = ".";
            this.edSpanLen.Tag = "UC_StructureDim";
            // 
            // label22
            // 
            resources.ApplyResources(this.label22, "label22");
            this.label22.Name = "label22";
            // 
            // BarsAddControl
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBox4);
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox2);
            this.Controls.Add(this.groupBox1);
            this.Name = "UserControlBarsAdd";
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.updnLeftBar)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.updnMiddleBar)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).EndInit();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.updnRightBar)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).EndInit();
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.updnSpan)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        #region Public methods

        public void RegisterControl()
        {
            // The extension is cast to BeamReinforcementExtension; with an extension of any other
            // type the cast throws InvalidCastException.
            ExtensionLauncher.ApplyLabels((BeamReinforcementExtension)this.ThisExtension, this);
        }

        public void LoadModel()
        {
            // Cleared for the whole load, so handlers raised while values are filled in send no
            // redraw requests and SetSpanIndex ignores calls.
            m_bLoad = false;
            // Minimum and Maximum are set before Value, because NumericUpDown throws
            // ArgumentOutOfRangeException for a Value outside its range. Parking updnSpan at 0
            // makes the later move to the stored span a real change, so its handler runs; the
            // handler ignores 0, so this step does not touch m_ConfML, which is still null on the
            // first load.
            updnSpan.Minimum = 0;
            updnLeftBar.Minimum = 0;
            updnMiddleBar.Minimum = 0;
            updnRightBar.Minimum = 0;
            updnSpan.Maximum = MaxCountValue;
            updnLeftBar.Maximum = MaxCountValue;
            updnMiddleBar.Maximum = MaxCountValue;
            updnRightBar.Maximum = MaxCountValue;
            updnSpan.Value = 0;
            BeamReinforcementExtension thisECExtension = (BeamReinforcementExtension)ThisExtension;
            m_ConfML = thisECExtension.GetBeamData();
            // For any host product other than RebarProductType, locked beam data also enables the
            // material combos.
            if ((int)ThisExtension.Context.Product.Type != RebarProductType && m_ConfML.GetLocked()) m_bPlan = true;

            // A fresh binder with ten slots is built on every load, one slot for each Bind call
            // below.
            m_EditBoxList = new ParameterBinder(thisECExtension, 10, thisECExtension.ThisApplication.Context2.Product.Type);

            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            // SelectedSpan may be 0 or above the span count; UpdateParameters clamps it before it
            // is used.
            m_nLevel = steelConfig.SelectedSpan;

            // Slot numbers are what the handlers switch on: 0 and 1 are the left group's offsets,
            // 9 and 2 the middle group's, 3 and 4 the right group's, 5 the span length and 6 to 8
            // the three diameters. Moving a box to another slot means changing the matching cases
            // in m_EditBoxList_TextChanged, m_EditBoxList_FocusLost and UpdateSpanParameters.
            m_EditBoxList.Bind(0, edLl1);
            m_EditBoxList.Bind(1, edLr1);
            m_EditBoxList.Bind(2, edLr2);
            m_EditBoxList.Bind(3, edLl3);
            m_EditBoxList.Bind(4, edLr3);
            m_EditBoxList.Bind(5, edSpanLen);
            m_EditBoxList.Bind(6, edDiam1);
            m_EditBoxList.Bind(7, edDiam2);
            m_EditBoxList.Bind(8, edDiam3);
            m_EditBoxList.Bind(9, edLl2);

            // The combos have to be filled before UpdateParameters, because moving updnSpan there
            // reloads the span, and UpdateBarSelection only selects a stored index that is below
            // the combo's item count.
            DimAndImageLoad();
            // Clamps the level and moves updnSpan onto it; the spinner's ValueChanged handler then
            // loads that span's offsets, counts, selections and checkboxes. Example: a stored
            // SelectedSpan of 0 becomes level 1, the spinner moves from 0 to 1, and span index 0
            // is loaded.
            UpdateParameters();

            // The counts are read at m_nLevel - 1, already clamped. Each must lie within 0 and
            // MaxCountValue or the Value assignment throws. An assignment that changes a value
            // raises the spinner's ValueChanged handler, which writes the value back; the left and
            // right handlers also copy it to the neighbouring span.
            updnLeftBar.Value = m_ConfML.SpanData.SpanBarCounts[m_nLevel - 1];
            updnMiddleBar.Value = m_ConfML.SpanData.SideBarCounts[m_nLevel - 1];
            updnRightBar.Value = m_ConfML.SpanData.BottomBarCounts[m_nLevel - 1];

            // The checkboxes were set from the span arrays during the span load, but
            // CheckedChanged fires only on a change, so each group's enabled state is applied here
            // explicitly for the unchanged case.
            ParemetersEnabledUpdate(groupBox1.Controls, chkLeftBar.Checked);
            ParemetersEnabledUpdate(groupBox2.Controls, chkMiddleBar.Checked);
            ParemetersEnabledUpdate(groupBox3.Controls, chkRightBar.Checked);

            // Attached last, so values pushed into the boxes during the load reach neither
            // handler.
            m_EditBoxList.CellValueChanged += new ParameterBinder.CellValueChangedHandler(m_EditBoxList_TextChanged);
            m_EditBoxList.CellEdited += new ParameterBinder.CellEditedHandler(m_EditBoxList_FocusLost);

            m_bLoad = true;
        }

        /// <summary>
        /// Copies the objects selected for each span back into the key and spec arrays, for every
        /// index up to the count returned by GetCount. The selected span is stored too. Nothing
        /// happens before a load has set m_ConfML.
        /// </summary>
        public void SaveModel()
        {
            if (m_ConfML != null)
            {
                BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
                // Stored counted from 1, as m_nLevel holds it.
                steelConfig.SelectedSpan = m_nLevel;
                Int32 nBarNum = steelConfig.GetCount();
                for (int j = 0; j < nBarNum; j++)
                {
                    // The key arrays are named after other groups than the objects they come from:
                    // TopBarKeys, LinkKeys and MiddleBarKeys take the hooks of the left, middle
                    // and right groups, and the three bar-key arrays below take the bars. Every
                    // hook and bar object below the count must be non-null, or GetKey throws
                    // NullReferenceException.
                    steelConfig.TopBarKeys[j] = steelConfig.SpanBarGroups[j].GetKey();
                    steelConfig.LinkKeys[j] = steelConfig.SideBarGroups[j].GetKey();
                    steelConfig.MiddleBarKeys[j] = steelConfig.BottomBarGroups[j].GetKey();

                    steelConfig.SpanBarKeys[j] = steelConfig.SpanBarSets[j].GetKey();
                    steelConfig.SideBarKeys[j] = steelConfig.SideBarSets[j].GetKey();
                    steelConfig.BottomBarKeys[j] = steelConfig.BottomBarSets[j].GetKey();

                    // For materials the name of the item's entry is stored rather than a key.
                    steelConfig.SpanBarSpecs[j] = steelConfig.SpanStirrupSets[j].GetEntry().GetName();
                    steelConfig.SideBarSpecs[j] = steelConfig.SideStirrupSets[j].GetEntry().GetName();
                    steelConfig.BottomBarSpecs[j] = steelConfig.BottomStirrupSets[j].GetEntry().GetName();
                }
            }
        }

        /// <param name="bIsEditable"></param>
        public void SetEnabledState(bool bIsEditable)
        {
            // Enabling turns the top-level controls back on and then reloads the whole model
            // through LoadModel, so every control shows the stored data again and each group's
            // enabled state is reapplied from its checkbox.
            if (bIsEditable)
            {
                foreach (System.Windows.Forms.Control ctrl in this.Controls)
                {
                    ctrl.Enabled = true;
                }

                LoadModel();
            }
            else
            {
                // Disabling the top-level controls is enough to make everything inside them
                // unusable, since a disabled container disables the controls it holds.
                foreach (System.Windows.Forms.Control ctrl in this.Controls)
                {
                    ctrl.Enabled = false;
                    if (!(ctrl is System.Windows.Forms.GroupBox))
                    {
                        ctrl.BackColor = System.Drawing.SystemColors.Window;
                    }
                }
            }
        }

        /// <summary>
        /// Reselects the hook index stored for span nLvl in TopBarIndexes and returns that item as
        /// a HookItem. The handler calls it right after storing the same index, so the reselection
        /// changes nothing and raises no second SelectedIndexChanged. The result is null when the
        /// combo had no selection on entry or the item is not a HookItem.
        /// </summary>
        HookItem GetLeftBarHook(Int32 nLvl)
        {
            HookItem pReo = null;

            if (cboLeftBarHook.GetSelectedItem() != null)
            {
                BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
                cboLeftBarHook.SelectedIndex = steelConfig.TopBarIndexes[nLvl];
                pReo = cboLeftBarHook.GetSelectedItem() as HookItem;
            }
            return pReo;
        }

        /// <summary>
        /// Same as GetLeftBarHook for the middle group, whose hook index is kept in LinkIndexes.
        /// </summary>
        HookItem GetMiddleBarHook(Int32 nLvl)
        {
            HookItem pReo = null;

            if (cboMiddleBarHook.GetSelectedItem() != null)
            {
                BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
                cboMiddleBarHook.SelectedIndex = steelConfig.LinkIndexes[nLvl];
                pReo = cboMiddleBarHook.GetSelectedItem() as HookItem;
            }
            return pReo;
        }

        /// <summary>
        /// Same for the right group, whose hook index is kept in MiddleBarIndexes.
        /// </summary>
        HookItem GetRightBarHook(Int32 nLvl)
        {
            HookItem pReo = null;

            if (cboRightBarHook.GetSelectedItem() != null)
            {
                BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
                cboRightBarHook.SelectedIndex = steelConfig.MiddleBarIndexes[nLvl];
                pReo = cboRightBarHook.GetSelectedItem() as HookItem;
            }
            return pReo;
        }

        /// <summary>
        /// Reselects the bar index stored for span nLvl in SpanBarIndexes and returns the selected
        /// BarItem, or null when the combo had no selection on entry.
        /// </summary>
        BarItem GetLeftBarItem(Int32 nLvl)
        {
            BarItem pReo = null;

            if (cboLeftBar.GetSelectedItem() != null)
            {
                BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
                ((System.Windows.Forms.ListControl)cboLeftBar).SelectedIndex = steelConfig.SpanBarIndexes[nLvl];
                pReo = cboLeftBar.GetSelectedItem() as BarItem;
            }
            return pReo;
        }

        /// <summary>
        /// Same for the middle group, whose bar index is kept in SideBarIndexes.
        /// </summary>
        BarItem GetMiddleBarItem(Int32 nLvl)
        {
            BarItem pReo = null;

            if (cboMiddleBar.GetSelectedItem() != null)
            {
                BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
                ((System.Windows.Forms.ListControl)cboMiddleBar).SelectedIndex = steelConfig.SideBarIndexes[nLvl];
                pReo = cboMiddleBar.GetSelectedItem() as BarItem;
            }
            return pReo;
        }

        /// <summary>
        /// Same for the right group, whose bar index is kept in BottomBarIndexes.
        /// </summary>
        BarItem GetRightBarItem(Int32 nLvl)
        {
            BarItem pReo = null;

            if (cboRightBar.GetSelectedItem() != null)
            {
                BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
                ((System.Windows.Forms.ListControl)cboRightBar).SelectedIndex = steelConfig.BottomBarIndexes[nLvl];
                pReo = cboRightBar.GetSelectedItem() as BarItem;
            }
            return pReo;
        }

        /// <summary>
        /// Returns whatever the material combo currently shows, or null when nothing is selected or
        /// the item is not a MaterialItem.
        /// </summary>
        MaterialItem GetLeftBarMaterial(int nLvl)
        {
            return cboLeftBarMaterial.GetSelectedItem() as MaterialItem;
        }

        MaterialItem GetMiddleBarMaterial(int nLvl)
        {
            return cboMiddleBarMaterial.GetSelectedItem() as MaterialItem;
        }

        MaterialItem GetRightBarMaterial(int nLvl)
        {
            return cboRightBarMaterial.GetSelectedItem() as MaterialItem;
        }

        /// <summary>
        /// Rounds the three bar counts of every span down to a whole multiple of iDim, never below
        /// one multiple, then makes the count spinners step, start and end on multiples of iDim.
        /// Example with BottomCount() returning 4, so iDim is 3: a count of 7 gives 2.33, is cut to
        /// 2 and stored as 6; 9 gives exactly 3 and stays; 2 gives 0.67, is raised to 1 and stored
        /// as 3; 0 is first set to 3 and stays.
        /// </summary>
        public void NormalizeSpanValues()
        {
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;

            BarsMainControl modConfig = ((BeamReinforcementExtension)ThisExtension).GetSupportControl();

            // One less than BottomCount of the support control; it becomes both the step and the
            // smallest allowed value of every count.
            Int32 iDim = modConfig.BottomCount() - 1;
            // Runs over GeomNumberSpan spans, so each count array needs at least that many
            // entries.
            for (int j = 0; j < m_ConfML.SpanGeometry.GeomNumberSpan; j++)
            {
                if (steelConfig.SideBarCounts[j] == 0) steelConfig.SideBarCounts[j] = iDim;
                double dValue = (Double)steelConfig.SideBarCounts[j] / (Double)iDim;
                Int32 iValue = (Int32)dValue;
                if (iValue == 0) iValue = 1;
                // Only a count that is not already an exact multiple is rewritten.
                if (iValue != dValue) steelConfig.SideBarCounts[j] = iValue * iDim;

                if (steelConfig.SpanBarCounts[j] == 0) steelConfig.SpanBarCounts[j] = iDim;
                dValue = (Double)steelConfig.SpanBarCounts[j] / (Double)iDim;
                iValue = (Int32)dValue;
                if (iValue == 0) iValue = 1;
                if (iValue != dValue) steelConfig.SpanBarCounts[j] = iValue * iDim;

                if (steelConfig.BottomBarCounts[j] == 0) steelConfig.BottomBarCounts[j] = iDim;
                dValue = (Double)steelConfig.BottomBarCounts[j] / (Double)iDim;
                iValue = (Int32)dValue;
                if (iValue == 0) iValue = 1;
                if (iValue != dValue) steelConfig.BottomBarCounts[j] = iValue * iDim;

            }

            // The spinners now range from one to fifty steps; with iDim 3 that is 3 to 150.
            updnMiddleBar.Increment = iDim;
            updnMiddleBar.Minimum = updnMiddleBar.Increment * 1;
            updnMiddleBar.Maximum = updnMiddleBar.Increment * 50;

            updnLeftBar.Increment = iDim;
            updnRightBar.Increment = iDim;
            updnLeftBar.Minimum = updnLeftBar.Increment * 1;
            updnRightBar.Minimum = updnRightBar.Increment * 1;
            updnLeftBar.Maximum = updnLeftBar.Increment * 50;
            updnRightBar.Maximum = updnRightBar.Increment * 50;

            Int32 iIndex = 0;

            // The current span's counts are shown clamped with Math.Min, because a count above
            // fifty steps would make the Value assignment throw; the lower limit already holds,
            // since the loop left every count at one step or more.
            if (TryGetCurrentIndex(out iIndex))
            {
                updnMiddleBar.Value = Math.Min(updnMiddleBar.Maximum, (decimal)steelConfig.SideBarCounts[iIndex]);
                updnLeftBar.Value = Math.Min(updnLeftBar.Maximum, (decimal)steelConfig.SpanBarCounts[iIndex]);
                updnRightBar.Value = Math.Min(updnRightBar.Maximum, (decimal)steelConfig.BottomBarCounts[iIndex]);
            }
        }

        public void SetSpanMaximum(int nCount)
        {
            // Sets how many spans the selector offers. If the current value is above the new
            // maximum, NumericUpDown pulls it down, which raises updnSpan_ValueChanged and
            // switches span.
            updnSpan.Maximum = nCount;
        }

        public void SetSpanIndex(Int32 nLevel)
        {
            // Moves the selector to zero-based span nLevel, shown counted from 1: nLevel 2 shows
            // span 3. Before LoadModel has finished the call is ignored. A value change runs
            // updnSpan_ValueChanged, which loads the span; a value equal to the current one raises
            // nothing.
            if (m_bLoad)
            {
                // Held false so the handlers raised by the span load send no redraw requests;
                // updnSpan_ValueChanged does the same itself and sets it back to true on exit.
                m_bLoad = false;
                updnSpan.Value = nLevel + 1;
                m_bLoad = true;
            }
        }

        public void RefreshSpanLength()
        {
            // Reloads the current span's values into the controls without changing span.
            UpdateSpanParameters();
        }

        public bool IsReady()
        {
            return m_bLoad;
        }

        /// <summary>
        /// Takes a support index: support i lies between span i-1 and span i. At the first support
        /// the left offset of span 0 is added to the full support position; at the last support the
        /// left offset of the last span's right group is added to the full position; at an inner
        /// support it is added to half of it. Example: inner support 2 with BottomLeftCover[1] 0.3
        /// and support position 0.4 gives 0.3 + 0.2 = 0.5. An index failing the count check gives
        /// 0.
        /// </summary>
        public double GetSpanStartCoord(Int32 iLeftBar)
        {
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;

            if (iLeftBar - 1 <= steelConfig.GetCount())
            {
                if (iLeftBar == m_ConfML.SpanGeometry.GeomNumberSupp - 1)
                    return steelConfig.BottomLeftCover[iLeftBar - 1] + m_ConfML.GetSupportPosition(iLeftBar);
                else if (iLeftBar == 0)
                    return steelConfig.SpanLeftCover[iLeftBar] + m_ConfML.GetSupportPosition(iLeftBar);
                else return steelConfig.BottomLeftCover[iLeftBar - 1] + m_ConfML.GetSupportPosition(iLeftBar) / 2.0;
            }
            return 0;
        }

        /// <summary>
        /// Same support indexing as GetSpanStartCoord, but with the right offset of the right group
        /// of the span before: that offset plus half the support position at an inner or the last
        /// support, and the left offset of span 0 plus the full position at the first support.
        /// </summary>
        public double GetSpanMidCoord(Int32 iMidLeft)
        {
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;

            if (iMidLeft - 1 <= steelConfig.GetCount())
            {
                if (iMidLeft == m_ConfML.SpanGeometry.GeomNumberSupp - 1)
                    return steelConfig.BottomRightCover[iMidLeft - 1] + m_ConfML.GetSupportPosition(iMidLeft) / 2.0;
                else if (iMidLeft == 0)
                    return steelConfig.SpanLeftCover[iMidLeft] + m_ConfML.GetSupportPosition(iMidLeft);
                else return steelConfig.BottomRightCover[iMidLeft - 1] + m_ConfML.GetSupportPosition(iMidLeft) / 2.0;
            }
            return 0;
        }

        /// <summary>
        /// Non-zero only for the last support, where it returns the right offset of the last span's
        /// right group; every other index gives 0.
        /// </summary>
        public double GetSpanEndLoad(Int32 iMidRight)
        {
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;

            if (iMidRight - 1 <= steelConfig.GetCount())
            {
                if (iMidRight == m_ConfML.SpanGeometry.GeomNumberSupp - 1)
                    return steelConfig.BottomRightCover[iMidRight - 1];
                else return 0;
            }
            return 0;
        }

        /// <summary>
        /// Non-zero only for support 0, where it returns the right offset of the first span's left
        /// group; any other index gives 0.
        /// </summary>
        public double GetStartLoad(Int32 iRightBar)
        {
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;

            if (iRightBar - 1 <= steelConfig.GetCount())
            {
                if (iRightBar == 0)
                    return steelConfig.SpanRightCover[iRightBar];
                else return 0;
            }
            return 0;
        }

        /// <summary>
        /// Returns the middle group's left offset of span nLvl, the value held in slot 9 (edLl2),
        /// or 0 when nLvl is above the count.
        /// </summary>
        public double GetSpanValue(Int32 nLvl)
        {
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (nLvl <= steelConfig.GetCount())
                return steelConfig.SideLeftCover[nLvl];
            else return 0;
        }

        /// <summary>
        /// Returns SideRightCover of span nLvl, the value held in slot 2 (edLr2), or 0 when nLvl is
        /// above the count.
        /// </summary>
        public double GetSpanDiameter(Int32 nLvl)
        {
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (nLvl <= steelConfig.GetCount())
                return steelConfig.SideRightCover[nLvl];
            else return 0;
        }

        /// <summary>
        /// Takes a support index. Support 0 reports the left group of span 0; any other support
        /// reports the right group of the span before it, which BarListUpdate keeps equal to the
        /// left group of the span after.
        /// </summary>
        public bool HasLeftBar(Int32 nLvl)
        {
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (nLvl - 1 <= steelConfig.GetCount())
            {
                if (nLvl == 0)
                    return steelConfig.SpanHasBars[nLvl];
                else return steelConfig.BottomHasBars[nLvl - 1];
            }

            return false;
        }

        /// <summary>
        /// Reports whether span nLvl's middle group is switched on; an index above the count gives
        /// false.
        /// </summary>
        public bool HasMiddleBar(Int32 nLvl)
        {
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (nLvl <= steelConfig.GetCount())
                return steelConfig.SideHasBars[nLvl];
            return false;
        }

        #endregion

        #region Private methods

        /// <summary>
        /// Resets the pictures and combo contents from the beam results. Both image lists are
        /// refilled in a fixed order, because UpdateDefMidBarSet picks pictures by position: the
        /// same index is read from imageList1 when a group has bars and from imageList2 when it has
        /// none. Adding, removing or reordering an image shifts every later index in that table.
        /// </summary>
        private void DimAndImageLoad()
        {

            // Clearing first keeps repeated loads from appending a second copy of every image.
            imageList1.Images.Clear();
            imageList2.Images.Clear();

            imageList1.Images.Add(ImageResources.BarsAdd11());//0
            imageList1.Images.Add(ImageResources.BarsAddGroup21());//1
            imageList1.Images.Add(ImageResources.BarsAddGroup31());//2
            imageList1.Images.Add(ImageResources.BarsAddGroup41());//3
            imageList1.Images.Add(ImageResources.BarsAdd51());//4
            imageList1.Images.Add(ImageResources.BarsAdd61());//5
            imageList1.Images.Add(ImageResources.BarsAdd71());//6
            imageList1.Images.Add(ImageResources.BarsAddGroup81());//7
            imageList1.Images.Add(ImageResources.BarsAddGroup91());//8

            imageList1.Images.Add(ImageResources.BarsAdd101());//9

            imageList1.Images.Add(ImageResources.BarsAdd111());//10
            imageList1.Images.Add(ImageResources.BarsAdd121());//11
            imageList1.Images.Add(ImageResources.BarsAdd131());//12

            imageList1.Images.Add(ImageResources.BarsAdd141());//13


            imageList2.Images.Add(ImageResources.BarsAdd12());//0
            imageList2.Images.Add(ImageResources.BarsAddGroup22());//1
            imageList2.Images.Add(ImageResources.BarsAdd32());//2
            imageList2.Images.Add(ImageResources.BarsAdd42());//3
            imageList2.Images.Add(ImageResources.BarsAdd52());//4          
            imageList2.Images.Add(ImageResources.BarsAdd62());//5
            imageList2.Images.Add(ImageResources.BarsAdd72());//6
            imageList2.Images.Add(ImageResources.BarsAddGroup82());//7

            imageList2.Images.Add(ImageResources.BarsAdd92());//8

            imageList2.Images.Add(ImageResources.BarsAdd102());//9
            imageList2.Images.Add(ImageResources.BarsAdd112());//10
            imageList2.Images.Add(ImageResources.BarsAdd122());//11
            imageList2.Images.Add(ImageResources.BarsAdd132());//12
            imageList2.Images.Add(ImageResources.BarsAdd142());//13


            // All nine combos are emptied; the material combos are refilled only when a bar is
            // chosen, by SelectedChangedMidSideBars.
            cboLeftBarHook.Items.Clear();
            cboLeftBar.Items.Clear();
            cboLeftBarMaterial.Items.Clear();

            cboMiddleBarMaterial.Items.Clear();
            cboMiddleBar.Items.Clear();
            cboMiddleBarHook.Items.Clear();

            cboRightBarMaterial.Items.Clear();
            cboRightBar.Items.Clear();
            cboRightBarHook.Items.Clear();

            // Material combos start enabled only when m_bPlan is set; ParemetersEnabledUpdate
            // keeps to the same rule.
            cboLeftBarMaterial.Enabled = m_bPlan;
            cboMiddleBarMaterial.Enabled = m_bPlan;
            cboRightBarMaterial.Enabled = m_bPlan;

            edDiam1.Enabled = false;
            edDiam2.Enabled = false;
            edDiam3.Enabled = false;

            // The same bar list feeds all three bar combos and the same hook list all three hook
            // combos, so an index names the same item in every group. BarListUpdate and
            // UpdateSelectedByPosition rely on this when they copy indexes from one group to
            // another.
            System.Collections.ObjectModel.ReadOnlyCollection<BarItem> aMD = m_ConfML.Results.GetSections();
            cboLeftBar.FillBars(aMD);
            cboMiddleBar.FillBars(aMD);
            cboRightBar.FillBars(aMD);

            System.Collections.ObjectModel.ReadOnlyCollection<HookItem> hMD = m_ConfML.Results.GetConnections();
            cboLeftBarHook.FillHooks(hMD);
            cboMiddleBarHook.FillHooks(hMD);
            cboRightBarHook.FillHooks(hMD);
        }

        /// <summary>
        /// Stores checkbox nBar (1 left, 2 middle, 3 right) for the current span and carries it to
        /// the neighbouring span: the left group's state to the previous span's right group through
        /// BarListUpdate, the right group's to the next span's left group through
        /// UpdateSelectedByPosition. The middle group has no neighbour. A redraw is requested only
        /// while m_bLoad is set.
        /// </summary>
        private void OnBarActivated(Int32 nBar)
        {
            Int32 nLevelId;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;

            if (TryGetCurrentIndex(out nLevelId))
            {
                switch (nBar)
                {
                    case 1:
                        steelConfig.SpanHasBars[nLevelId] = chkLeftBar.Checked;
                        BarListUpdate(nLevelId);
                        if (m_bLoad)
                            ((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(SectionRegionId, nLevelId);
                        break;
                    case 2:
                        steelConfig.SideHasBars[nLevelId] = chkMiddleBar.Checked;
                        if (m_bLoad)
                            ((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(SectionRegionId, nLevelId);
                        break;
                    case 3:
                        steelConfig.BottomHasBars[nLevelId] = chkRightBar.Checked;
                        UpdateSelectedByPosition(nLevelId);
                        if (m_bLoad)
                            ((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(SectionRegionId, nLevelId);
                        break;
                    default:
                        break;
                }

                // For an unchecked group this clears both combos to -1; the combo handlers skip
                // storing a -1 index, so the stored selections survive and come back when the
                // group is checked again. Any other nBar reaches this call too and touches no
                // combo.
                UpdateBarSelection(nBar);
                // The pictures depend on the HasBars flags just written, so they are chosen after
                // them.
                UpdateDefMidBarSet(nLevelId);
            }
        }

        /// <summary>
        /// Chooses the three pictures, the titles of the group boxes and which dimension labels
        /// show, from where span iIndex lies in the beam (GetConnectType) and whether the support
        /// at each of its ends has position 0.0. Each picture comes from imageList1 when its group
        /// has bars and from the same index of imageList2 when it has none.
        /// </summary>
        private void UpdateDefMidBarSet(Int32 iIndex)
        {

            // Labels are reset to their inner-span state first, because the beam-end branches
            // below change them; without the reset a label hidden for the first span would stay
            // hidden after switching to an inner span.
            label34.Text = "L";
            label40.Text = "R";
            label42.Text = "L";
            label43.Text = "R";

            label6.Visible = true;
            label44.Visible = true;

            label34.Visible = true;
            label42.Visible = true;
            label11.Visible = false;
            label12.Visible = false;


            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            // Middle picture index: a span at both beam ends gives 11, 12, 13 or 0 for both
            // supports at 0.0, only the left, only the right, or neither; a first span gives 9 or
            // 4 by its left support; a last span gives 10 or 6 by its right support; an inner span
            // gives 5. Example: the first of three spans with its left support at 0.0 takes index
            // 9.
            if (GetConnectType(0, iIndex) == 0 && GetConnectType(1, iIndex) == 0)
            {
                // Positions are compared for exact equality with 0.0, so only a support stored as
                // exactly zero counts.
                if (m_ConfML.GetSupportPosition(iIndex) == 0.0 && m_ConfML.GetSupportPosition(iIndex + 1) == 0.0)
                {
                    if (steelConfig.SideHasBars[iIndex])
                        pictureBox2.BackgroundImage = imageList1.Images[11];
                    else pictureBox2.BackgroundImage = imageList2.Images[11];
                }
                else if (m_ConfML.GetSupportPosition(iIndex) == 0.0)
                {
                    if (steelConfig.SideHasBars[iIndex])
                        pictureBox2.BackgroundImage = imageList1.Images[12];
                    else pictureBox2.BackgroundImage = imageList2.Images[12];
                }
                else if (m_ConfML.GetSupportPosition(iIndex + 1) == 0.0)
                {
                    if (steelConfig.SideHasBars[iIndex])
                        pictureBox2.BackgroundImage = imageList1.Images[13];
                    else pictureBox2.BackgroundImage = imageList2.Images[13];
                }
                else
                {
                    if (steelConfig.SideHasBars[iIndex])
                        pictureBox2.BackgroundImage = imageList1.Images[0];
                    else pictureBox2.BackgroundImage = imageList2.Images[0];

                }
            }
            else if (GetConnectType(0, iIndex) == 0)
            {
                if (m_ConfML.GetSupportPosition(iIndex) == 0.0)
                {
                    if (steelConfig.SideHasBars[iIndex])
                        pictureBox2.BackgroundImage = imageList1.Images[9];
                    else pictureBox2.BackgroundImage = imageList2.Images[9];

                }
                else
                {
                    if (steelConfig.SideHasBars[iIndex])
                        pictureBox2.BackgroundImage = imageList1.Images[4];
                    else pictureBox2.BackgroundImage = imageList2.Images[4];

                }
            }
            else if (GetConnectType(1, iIndex) == 0)
            {
                if (m_ConfML.GetSupportPosition(iIndex + 1) == 0.0)
                {
                    if (steelConfig.SideHasBars[iIndex])
                        pictureBox2.BackgroundImage = imageList1.Images[10];
                    else pictureBox2.BackgroundImage = imageList2.Images[10];
                }
                else
                {
                    if (steelConfig.SideHasBars[iIndex])
                        pictureBox2.BackgroundImage = imageList1.Images[6];
                    else pictureBox2.BackgroundImage = imageList2.Images[6];
                }

            }
            else
            {
                if (steelConfig.SideHasBars[iIndex])
                    pictureBox2.BackgroundImage = imageList1.Images[5];
                else pictureBox2.BackgroundImage = imageList2.Images[5];
            }

            // The middle group's title is the same for every span.
            groupBox2.Text = Texts.FormTypeBarAddC();

            // Left group: at the beam's start the picture is 7 or 2 by the left support, label40
            // reads "a" and label6 and label34 give way to label11; elsewhere the picture is 1 and
            // the labels keep their reset state.
            if (GetConnectType(0, iIndex) == 0)
            {

                if (m_ConfML.GetSupportPosition(iIndex) == 0.0)
                {
                    if (steelConfig.SpanHasBars[iIndex])
                        pictureBox1.BackgroundImage = imageList1.Images[7];
                    else pictureBox1.BackgroundImage = imageList2.Images[7];

                }
                else
                {
                    if (steelConfig.SpanHasBars[iIndex])
                        pictureBox1.BackgroundImage = imageList1.Images[2];
                    else pictureBox1.BackgroundImage = imageList2.Images[2];
                }

                label6.Visible = false;
                label34.Visible = false;
                label11.Visible = true;


                label40.Text = "a";
                groupBox1.Text = Texts.FormTypeBarAddEL();
            }
            else if (GetConnectType(0, iIndex) == 1)
            {
                if (steelConfig.SpanHasBars[iIndex])
                    pictureBox1.BackgroundImage = imageList1.Images[1];
                else pictureBox1.BackgroundImage = imageList2.Images[1];

                groupBox1.Text = Texts.FormTypeBarAddL();
            }

            // The right group mirrors the left: 8 or 3 by the right support at the beam's end,
            // with label43 reading "b" and label12 shown; elsewhere picture 1.
            if (GetConnectType(1, iIndex) == 0)
            {

                if (m_ConfML.GetSupportPosition(iIndex + 1) == 0.0)
                {
                    if (steelConfig.BottomHasBars[iIndex])
                        pictureBox3.BackgroundImage = imageList1.Images[8];
                    else pictureBox3.BackgroundImage = imageList2.Images[8];
                }
                else
                {
                    if (steelConfig.BottomHasBars[iIndex])
                        pictureBox3.BackgroundImage = imageList1.Images[3];
                    else pictureBox3.BackgroundImage = imageList2.Images[3];
                }

                label44.Visible = false;
                label42.Visible = false;
                label12.Visible = true;


                label43.Text = "b";
                groupBox3.Text = Texts.FormTypeBarAddER();

            }
            else if (GetConnectType(1, iIndex) == 1)
            {
                if (steelConfig.BottomHasBars[iIndex])
                    pictureBox3.BackgroundImage = imageList1.Images[1];
                else pictureBox3.BackgroundImage = imageList2.Images[1];

                groupBox3.Text = Texts.FormTypeBarAddR();
            }
        }

        /// <summary>
        /// Clamps m_nLevel into 1 to GeomNumberSpan and moves updnSpan onto it. Example with 4
        /// spans: a level of 0 becomes 1 and a level of 7 becomes 4.
        /// </summary>
        private void UpdateParameters()
        {

            edSpanLen.Enabled = false;

            m_nLevel = m_nLevel > 0 ? m_nLevel : 1;
            m_nLevel = m_nLevel <= m_ConfML.SpanGeometry.GeomNumberSpan ? m_nLevel : m_ConfML.SpanGeometry.GeomNumberSpan;

            // Any exception from the range or value assignments is caught and ignored, so the
            // spinner keeps whatever range and value it had reached by then.
            try
            {
                this.updnSpan.Minimum = 1;
                this.updnSpan.Maximum = m_ConfML.SpanGeometry.GeomNumberSpan;

                // LoadModel left the spinner at 0, so reaching m_nLevel is a change and
                // updnSpan_ValueChanged runs and loads the span.
                updnSpan.Value = m_nLevel;
            }
            catch (Exception)
            { }
        }

        /// <summary>
        /// Applies one on/off state to every control of a group, recursing into child controls.
        /// Spinners and tagless combos are enabled or disabled with a matching background; labels
        /// change only their text colour; material combos change background always but Enabled only
        /// when m_bPlan is set; edit boxes follow the state unless tagged UC_SectionDiam.
        /// </summary>
        private void ParemetersEnabledUpdate(Control.ControlCollection ctrls, bool bEnable)
        {

            foreach (Control ctrl in ctrls)
            {
                Autodesk.REX.Controls.CREXEditbox.EditBox edBox = ctrl as Autodesk.REX.Controls.CREXEditbox.EditBox;
                System.Windows.Forms.NumericUpDown updnCtrl = ctrl as NumericUpDown;

                // Spinners take the state directly, with a Window background when on and a Control
                // background when off.
                if (updnCtrl != null)
                {
                    if (bEnable)
                    {
                        updnCtrl.Enabled = bEnable;
                        updnCtrl.BackColor = System.Drawing.SystemColors.Window;
                    }
                    else
                    {
                        updnCtrl.Enabled = bEnable;
                        updnCtrl.BackColor = System.Drawing.SystemColors.Control;
                    }
                }
                else if (edBox != null)
                {
                    // Every edit box first gets KeepCorrect as its disable action; a diameter box
                    // gets Nothing back when the group is enabled and keeps KeepCorrect when it is
                    // disabled.
                    edBox.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableAction_KeepCorrect;
                    // Tag is read without a null test, so every edit box inside a group box needs
                    // a Tag.
                    if (ctrl.Tag.ToString() != "UC_SectionDiam")
                        edBox.Enabled = bEnable;
                    else
                    {
                        if (bEnable)
                            edBox.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableAction_Nothing;
                    }
                }

                System.Windows.Forms.Label lblCtrl = ctrl as System.Windows.Forms.Label;
                if (lblCtrl != null)
                {
                    if (bEnable) lblCtrl.ForeColor = System.Drawing.SystemColors.ControlText;
                    else lblCtrl.ForeColor = System.Drawing.SystemColors.ControlDark;
                }

                System.Windows.Forms.ComboBox cboCtrl = ctrl as System.Windows.Forms.ComboBox;
                if (cboCtrl != null)
                {
                    // A non-null Tag marks a material combo. Its background follows the state, but
                    // its Enabled flag changes only when m_bPlan is set, so without m_bPlan it
                    // stays as DimAndImageLoad left it.
                    if (cboCtrl.Tag != null)
                    {
                        if (bEnable) cboCtrl.BackColor = System.Drawing.SystemColors.Window;
                        else cboCtrl.BackColor = System.Drawing.SystemColors.Control;
                        if (m_bPlan) cboCtrl.Enabled = bEnable;
                    }
                    else
                    {
                        if (bEnable)
                        {
                            cboCtrl.Enabled = bEnable;
                            cboCtrl.BackColor = System.Drawing.SystemColors.Window;
                        }
                        else
                        {
                            cboCtrl.Enabled = bEnable;
                            cboCtrl.BackColor = System.Drawing.SystemColors.Control;
                        }
                    }
                }
                // Child controls are visited as well, so nested controls follow the same rules.
                if (ctrl.Controls.Count > 0)
                {
                    ParemetersEnabledUpdate(ctrl.Controls, bEnable);
                }
            }
        }

        /// <summary>
        /// Refills the material combo for the chosen bar and writes the bar's diameter into
        /// edit-box slot nLvl (6, 7 or 8). The previously stored material is kept when it is still
        /// offered; otherwise the first entry is selected. With no bar selected the material list
        /// is left empty. The diameter stays 0.0 unless SectionCount on the results returns more than
        /// zero.
        /// </summary>
        private void SelectedChangedMidSideBars(BarComboBox cbBar, BarComboBox cbMaterial, MaterialItem sMaterial, Int32 nLvl)
        {
            BarItem rOItem0 = cbBar.GetSelectedItem() as BarItem;
            cbMaterial.Items.Clear();

            if (rOItem0 != null)
            {
                double nTempDim = 0.0;
                // Diameter and materials are taken from the bar only when the results hold at
                // least one section.
                if (m_ConfML.Results.SectionCount() > 0)
                {
                    nTempDim = rOItem0.GetDiameter();
                    cbMaterial.FillMaterials(rOItem0.GetMaterials());
                }

                m_EditBoxList.SetValue(nLvl, nTempDim);

                if (sMaterial != null && cbMaterial.Items.Count > 0)
                {
                    // Selecting an item raises the material combo's SelectedIndexChanged when the
                    // index changes, which stores the material for the current span, so choosing a
                    // bar also updates the span's material.
                    cbMaterial.SelectItem(sMaterial);
                }
                // If the stored material is not in the new list, or none was stored, the first
                // material is selected instead; an empty list leaves the combo without a
                // selection.
                if (cbMaterial.GetSelectedItem() == null)
                {
                    if (cbMaterial.Items.Count > 0)
                        ((System.Windows.Forms.ListControl)cbMaterial).SelectedIndex = 0;
                }
            }
        }

        /// <summary>
        /// Puts span nLevelId back to one bar per group, selects the stored indexes in all nine
        /// combos, copies each selected object into the span's object arrays and then passes the
        /// concrete's spacing and bar set to SetDesignSettingValues. Each stored index must be -1
        /// or below its combo's item count, or the SelectedIndex assignment throws
        /// ArgumentOutOfRangeException.
        /// </summary>
        public void ResetSpanDefaults(Int32 nLevelId)
        {

            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;

            steelConfig.SpanBarCounts[nLevelId] = 1;
            steelConfig.SideBarCounts[nLevelId] = 1;
            steelConfig.BottomBarCounts[nLevelId] = 1;

            ((System.Windows.Forms.ListControl)cboLeftBar).SelectedIndex = steelConfig.SpanBarIndexes[nLevelId];
            // Each object entry is whatever the combo shows after the assignment, or null when the
            // stored index is -1.
            steelConfig.SpanBarSets[nLevelId] = cboLeftBar.GetSelectedItem() as BarItem;

            ((System.Windows.Forms.ListControl)cboMiddleBar).SelectedIndex = steelConfig.SideBarIndexes[nLevelId];
            steelConfig.SideBarSets[nLevelId] = cboMiddleBar.GetSelectedItem() as BarItem;

            ((System.Windows.Forms.ListControl)cboRightBar).SelectedIndex = steelConfig.BottomBarIndexes[nLevelId];
            steelConfig.BottomBarSets[nLevelId] = cboRightBar.GetSelectedItem() as BarItem;

            ((System.Windows.Forms.ListControl)cboLeftBarMaterial).SelectedIndex = steelConfig.SpanBarStyles[nLevelId];
            // Materials are selected only after all three bars: selecting a bar can run its combo
            // handler, which refills that group's material list, so each material index applies to
            // the list of the bar just chosen. The right group's material index is read from
            // LinkStyles.
            steelConfig.SpanStirrupSets[nLevelId] = cboLeftBarMaterial.GetSelectedItem() as MaterialItem;

            ((System.Windows.Forms.ListControl)cboMiddleBarMaterial).SelectedIndex = steelConfig.SideBarStyles[nLevelId];
            steelConfig.SideStirrupSets[nLevelId] = cboMiddleBarMaterial.GetSelectedItem() as MaterialItem;

            ((System.Windows.Forms.ListControl)cboRightBarMaterial).SelectedIndex = steelConfig.LinkStyles[nLevelId];
            steelConfig.BottomStirrupSets[nLevelId] = cboRightBarMaterial.GetSelectedItem() as MaterialItem;

            ((System.Windows.Forms.ListControl)cboLeftBarHook).SelectedIndex = steelConfig.TopBarIndexes[nLevelId];
            steelConfig.SpanBarGroups[nLevelId] = cboLeftBarHook.GetSelectedItem() as HookItem;

            ((System.Windows.Forms.ListControl)cboMiddleBarHook).SelectedIndex = steelConfig.LinkIndexes[nLevelId];
            steelConfig.SideBarGroups[nLevelId] = cboMiddleBarHook.GetSelectedItem() as HookItem;

            ((System.Windows.Forms.ListControl)cboRightBarHook).SelectedIndex = steelConfig.MiddleBarIndexes[nLevelId];
            steelConfig.BottomBarGroups[nLevelId] = cboRightBarHook.GetSelectedItem() as HookItem;

            // The concrete's MiddleSpacing and SpanBarSet go to SetDesignSettingValues here, where
            // UpdateSpanParameters passes the stirrup control's spacing and main bar item instead.
            steelConfig.SetDesignSettingValues(nLevelId, m_ConfML.Concrete.MiddleSpacing, m_ConfML.Concrete.SpanBarSet);
        }

        /// <summary>
        /// Stores an edited offset into the current span. iID is the slot passed to Bind in
        /// LoadModel: 0 edLl1, 1 edLr1, 2 edLr2, 3 edLl3, 4 edLr3, 9 edLl2. The slots for the span
        /// length and the diameters (5 to 8) store nothing. m_bMaterialLoad records that a stored
        /// value changed, so the following focus-lost event knows whether to redraw.
        /// </summary>
        private void m_EditBoxList_TextChanged(object sender, Int32 iID, String sMessage)
        {
            // Cleared first so an edit in a slot that stores nothing leaves no redraw pending.
            m_bMaterialLoad = false;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            Int32 nIndex;
            if (TryGetCurrentIndex(out nIndex))
            {
                switch (iID)
                {
                    case 0:
                        steelConfig.SpanLeftCover[nIndex] = m_EditBoxList.GetValue(iID);
                        // The left group's offsets also go to the previous span's right group.
                        BarListUpdate(nIndex);
                        m_bMaterialLoad = true;
                        break;
                    case 1:
                        steelConfig.SpanRightCover[nIndex] = m_EditBoxList.GetValue(iID);
                        BarListUpdate(nIndex);
                        m_bMaterialLoad = true;
                        break;
                    case 2:
                        steelConfig.SideRightCover[nIndex] = m_EditBoxList.GetValue(iID);
                        m_bMaterialLoad = true;
                        break;
                    case 3:
                        steelConfig.BottomLeftCover[nIndex] = m_EditBoxList.GetValue(iID);
                        // The right group's offsets also go to the next span's left group.
                        UpdateSelectedByPosition(nIndex);
                        m_bMaterialLoad = true;
                        break;
                    case 4:
                        steelConfig.BottomRightCover[nIndex] = m_EditBoxList.GetValue(iID);
                        UpdateSelectedByPosition(nIndex);
                        m_bMaterialLoad = true;
                        break;
                    case 9:
                        steelConfig.SideLeftCover[nIndex] = m_EditBoxList.GetValue(iID);
                        m_bMaterialLoad = true;
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Redraws the current span once editing of a slot ends, but only when loading is finished
        /// and the change just before stored a value; every slot from 0 to 9 follows that same
        /// rule. The flag is cleared afterwards, so leaving a box without a new edit does not
        /// redraw.
        /// </summary>
        private void m_EditBoxList_FocusLost(object sender, Int32 iID)
        {
            Int32 nIndex;
            if (TryGetCurrentIndex(out nIndex))
            {
                switch (iID)
                {
                    case 0:
                        if (m_bLoad && m_bMaterialLoad)
                            ((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(SectionRegionId, nIndex);
                        break;
                    case 1:
                        if (m_bLoad && m_bMaterialLoad)
                            ((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(SectionRegionId, nIndex);
                        break;
                    case 2:
                        if (m_bLoad && m_bMaterialLoad)
                            ((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(SectionRegionId, nIndex);
                        break;
                    case 3:
                        if (m_bLoad && m_bMaterialLoad)
                            ((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(SectionRegionId, nIndex);
                        break;
                    case 4:
                        if (m_bLoad && m_bMaterialLoad)
                            ((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(SectionRegionId, nIndex);
                        break;
                    case 5:
                        if (m_bLoad && m_bMaterialLoad)
                            ((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(SectionRegionId, nIndex);
                        break;
                    case 6:
                        if (m_bLoad && m_bMaterialLoad)
                            ((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(SectionRegionId, nIndex);
                        break;
                    case 7:
                        if (m_bLoad && m_bMaterialLoad)
                            ((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(SectionRegionId, nIndex);
                        break;
                    case 8:
                        if (m_bLoad && m_bMaterialLoad)
                            ((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(SectionRegionId, nIndex);
                        break;
                    case 9:
                        if (m_bLoad && m_bMaterialLoad)
                            ((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(SectionRegionId, nIndex);
                        break;
                    default:
                        break;
                }
                m_bMaterialLoad = false;
            }
        }

        /// <summary>
        /// Greys or enables the whole group before OnBarActivated stores the new state and updates
        /// neighbour, combos and pictures; the middle and right handlers below do the same for
        /// their groups.
        /// </summary>
        private void chkLeftBar_CheckedChanged(object sender, EventArgs e)
        {
            ParemetersEnabledUpdate(groupBox1.Controls, chkLeftBar.Checked);
            OnBarActivated(1);
        }
        private void chkMiddleBar_CheckedChanged(object sender, EventArgs e)
        {
            ParemetersEnabledUpdate(groupBox2.Controls, chkMiddleBar.Checked);
            OnBarActivated(2);
        }

        private void chkRightBar_CheckedChanged(object sender, EventArgs e)
        {
            ParemetersEnabledUpdate(groupBox3.Controls, chkRightBar.Checked);
            OnBarActivated(3);
        }

        /// <summary>
        /// Stores the chosen hook index and object for the current span and copies the left group
        /// to the previous span's right group. A -1 index, as set when the group is switched off,
        /// stores nothing.
        /// </summary>
        private void cboLeftBarHook_SelectedIndexChanged(object sender, EventArgs e)
        {
            Int32 iIndex = 0;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (TryGetCurrentIndex(out iIndex) && cboLeftBarHook.SelectedIndex >= 0)
            {
                steelConfig.TopBarIndexes[iIndex] = cboLeftBarHook.SelectedIndex;
                steelConfig.SpanBarGroups[iIndex] = GetLeftBarHook(iIndex);
                BarListUpdate(iIndex);
            }
        }

        /// <summary>
        /// With a selection, stores the bar index and object, refreshes the material list and the
        /// diameter in slot 6 and copies the left group to the previous span. Without one only the
        /// refresh runs, which empties the material list and leaves the stored index as it was. The
        /// return keeps the refresh from running twice.
        /// </summary>
        private void cboLeftBar_SelectedIndexChanged(object sender, EventArgs e)
        {
            Int32 iIndex = 0;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (TryGetCurrentIndex(out iIndex))
            {
                if (cboLeftBar.SelectedIndex >= 0)
                {
                    steelConfig.SpanBarIndexes[iIndex] = cboLeftBar.SelectedIndex;
                    steelConfig.SpanBarSets[iIndex] = GetLeftBarItem(iIndex);
                    SelectedChangedMidSideBars(cboLeftBar, cboLeftBarMaterial, steelConfig.SpanStirrupSets[iIndex], 6);
                    BarListUpdate(iIndex);
                    return;
                }
                SelectedChangedMidSideBars(cboLeftBar, cboLeftBarMaterial, steelConfig.SpanStirrupSets[iIndex], 6);
            }
        }

        /// <summary>
        /// Stores the left group's material index in SpanBarStyles and its object in
        /// SpanStirrupSets, then copies the group to the previous span.
        /// </summary>
        private void cboLeftBarMaterial_SelectedIndexChanged(object sender, EventArgs e)
        {
            Int32 iIndex = 0;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (TryGetCurrentIndex(out iIndex) && cboLeftBarMaterial.SelectedIndex >= 0)
            {
                steelConfig.SpanBarStyles[iIndex] = cboLeftBarMaterial.SelectedIndex;
                steelConfig.SpanStirrupSets[iIndex] = GetLeftBarMaterial(iIndex);
                BarListUpdate(iIndex);
            }
        }

        /// <summary>
        /// The middle group belongs to one span only, so nothing is copied to a neighbour.
        /// </summary>
        private void cboMiddleBarHook_SelectedIndexChanged(object sender, EventArgs e)
        {
            Int32 iIndex = 0;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (TryGetCurrentIndex(out iIndex) && cboMiddleBarHook.SelectedIndex >= 0)
            {
                steelConfig.LinkIndexes[iIndex] = cboMiddleBarHook.SelectedIndex;
                steelConfig.SideBarGroups[iIndex] = GetMiddleBarHook(iIndex);
            }
        }

        /// <summary>
        /// Stores the bar when one is selected, and refreshes the material list and the diameter in
        /// slot 7 in either case.
        /// </summary>
        private void cboMiddleBar_SelectedIndexChanged(object sender, EventArgs e)
        {
            Int32 iIndex = 0;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (TryGetCurrentIndex(out iIndex))
            {
                if (cboMiddleBar.SelectedIndex >= 0)
                {
                    steelConfig.SideBarIndexes[iIndex] = cboMiddleBar.SelectedIndex;
                    steelConfig.SideBarSets[iIndex] = GetMiddleBarItem(iIndex);
                }

                SelectedChangedMidSideBars(cboMiddleBar, cboMiddleBarMaterial, steelConfig.SideStirrupSets[iIndex], 7);
            }
        }

        /// <summary>
        /// Stores the right group's hook in MiddleBarIndexes and BottomBarGroups and copies the
        /// group to the next span's left group.
        /// </summary>
        private void cboRightBarHook_SelectedIndexChanged(object sender, EventArgs e)
        {
            Int32 iIndex = 0;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (TryGetCurrentIndex(out iIndex) && cboRightBarHook.SelectedIndex >= 0)
            {
                steelConfig.MiddleBarIndexes[iIndex] = cboRightBarHook.SelectedIndex;
                steelConfig.BottomBarGroups[iIndex] = GetRightBarHook(iIndex);
                UpdateSelectedByPosition(iIndex);
            }
        }

        /// <summary>
        /// Mirror of cboLeftBar_SelectedIndexChanged for the right group, writing the diameter to
        /// slot 8 and copying to the next span.
        /// </summary>
        private void cboRightBar_SelectedIndexChanged(object sender, EventArgs e)
        {
            Int32 iIndex = 0;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (TryGetCurrentIndex(out iIndex))
            {
                if (cboRightBar.SelectedIndex >= 0)
                {
                    steelConfig.BottomBarIndexes[iIndex] = cboRightBar.SelectedIndex;
                    steelConfig.BottomBarSets[iIndex] = GetRightBarItem(iIndex);
                    SelectedChangedMidSideBars(cboRightBar, cboRightBarMaterial, steelConfig.BottomStirrupSets[iIndex], 8);
                    UpdateSelectedByPosition(iIndex);
                }
                else SelectedChangedMidSideBars(cboRightBar, cboRightBarMaterial, steelConfig.BottomStirrupSets[iIndex], 8);
            }
        }

        /// <summary>
        /// The right group's material index is kept in LinkStyles; the group is then copied to the
        /// next span.
        /// </summary>
        private void cboRightBarMaterial_SelectedIndexChanged(object sender, EventArgs e)
        {
            Int32 iIndex = 0;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (TryGetCurrentIndex(out iIndex) && cboRightBarMaterial.SelectedIndex >= 0)
            {
                steelConfig.LinkStyles[iIndex] = cboRightBarMaterial.SelectedIndex;
                steelConfig.BottomStirrupSets[iIndex] = GetRightBarMaterial(iIndex);
                UpdateSelectedByPosition(iIndex);
            }
        }

        /// <summary>
        /// Stores the middle group's material; no neighbour is updated.
        /// </summary>
        private void cboMiddleBarMaterial_SelectedIndexChanged(object sender, EventArgs e)
        {
            Int32 iIndex = 0;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (TryGetCurrentIndex(out iIndex) && cboMiddleBarMaterial.SelectedIndex >= 0)
            {
                steelConfig.SideBarStyles[iIndex] = cboMiddleBarMaterial.SelectedIndex;
                steelConfig.SideStirrupSets[iIndex] = GetMiddleBarMaterial(iIndex);
            }
        }

        /// <summary>
        /// Switches to the span shown, counted from 1; 0 is ignored, which is the value LoadModel
        /// parks the spinner on.
        /// </summary>
        private void updnSpan_ValueChanged(object sender, EventArgs e)
        {
            Int32 nIndex = (int)updnSpan.Value;
            if (nIndex > 0)
            {
                m_nLevel = nIndex;
                // Held false while the span's values are loaded into the controls, so the handlers
                // those assignments raise send no redraw requests. It is set true on exit whatever
                // it was on entry, including when this runs from within LoadModel.
                m_bLoad = false;
                UpdateSpanParameters();
                BeamReinforcementExtension thisECExtension = (BeamReinforcementExtension)ThisExtension;
                SectionDrawPanel webobjects = thisECExtension.GetLayoutHost();

                // The bars control and the section viewer take the zero-based span index.
                thisECExtension.GetBarsControl().SelectSpan(m_nLevel - 1);
                thisECExtension.GetGeomSectionControl().SetCurrentSpanOnViewer(m_nLevel - 1);

                if (thisECExtension.Layout.Current.Name == ReinforcementPageName)
                    webobjects.SetRegionValue(SectionRegionId, m_nLevel - 1);

                m_bLoad = true;
            }
        }

        /// <summary>
        /// Stores the left count and copies it to the previous span's right group.
        /// </summary>
        private void updnLeftBar_ValueChanged(object sender, EventArgs e)
        {
            Int32 nIndex = 0;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (TryGetCurrentIndex(out nIndex))
            {
                steelConfig.SpanBarCounts[nIndex] = (int)updnLeftBar.Value;
                BarListUpdate(nIndex);
            }
        }
     
        /// <summary>
        /// The middle count is stored for the current span only.
        /// </summary>
        private void updnMiddleBar_ValueChanged(object sender, EventArgs e)
        {
            Int32 nIndex = 0;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (TryGetCurrentIndex(out nIndex))
            {
                steelConfig.SideBarCounts[nIndex] = (int)updnMiddleBar.Value;
            }
        }


        /// <summary>
        /// Stores the right count and copies it to the next span's left group.
        /// </summary>
        private void updnRightBar_ValueChanged(object sender, EventArgs e)
        {
            Int32 nIndex = 0;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (TryGetCurrentIndex(out nIndex))
            {
                steelConfig.BottomBarCounts[nIndex] = (int)updnRightBar.Value;
                UpdateSelectedByPosition(nIndex);
            }
        }

        /// <summary>
        /// Loads span m_nLevel - 1 into the controls in this order: counts, design settings,
        /// edit-box limits and values, combo selections, checkboxes and pictures.
        /// </summary>
        private void UpdateSpanParameters()
        {
            int nIndex = 0;
            if (TryGetCurrentIndex(out nIndex))
            {
                BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
                StirrupSettingsControl defConfig = ((BeamReinforcementExtension)ThisExtension).GetBeamControl();

                // A stored count is shown only when it lies inside the spinner's range, since an
                // out-of-range Value throws; otherwise the spinner keeps the value it already had.
                if ((decimal)steelConfig.SpanBarCounts[nIndex] >= updnLeftBar.Minimum && (decimal)steelConfig.SpanBarCounts[nIndex] <= updnLeftBar.Maximum)
                    updnLeftBar.Value = (decimal)steelConfig.SpanBarCounts[nIndex];
                if ((decimal)steelConfig.SideBarCounts[nIndex] >= updnMiddleBar.Minimum && (decimal)steelConfig.SideBarCounts[nIndex] <= updnMiddleBar.Maximum)
                    updnMiddleBar.Value = (decimal)steelConfig.SideBarCounts[nIndex];
                if ((decimal)steelConfig.BottomBarCounts[nIndex] >= updnRightBar.Minimum && (decimal)steelConfig.BottomBarCounts[nIndex] <= updnRightBar.Maximum)
                    updnRightBar.Value = (decimal)steelConfig.BottomBarCounts[nIndex];

                // A spacing below MinDistance, such as 0, is replaced by DefaultUnitFactor before
                // it is used for the design settings and for every bound below.
                double nDefMinDist = defConfig.GetSpacingValue();
                if (nDefMinDist < MinDistance)
                    nDefMinDist = m_ConfML.DefaultUnitFactor;
                // The design settings of the span are set from the spacing and the stirrup
                // control's main bar item before the bounds below are read from the same span
                // data.
                steelConfig.SetDesignSettingValues(nIndex, nDefMinDist, defConfig.GetMainBarItem());
                double nDistSup = 0.0, nDistInf = 0.0;
                nDistSup = steelConfig.GetMaximalCoverPlateSup1(nIndex, nDefMinDist);
                nDistInf = steelConfig.Get_xLengthLeft(nIndex, nDefMinDist);
                // Each limit is applied only when the first bound is below the second; otherwise
                // the slot keeps its previous limit. Slots 0, 9, 2 and 3 get a minimum only, while
                // slots 1 and 4 get both a minimum and a maximum.
                if (nDistSup < nDistInf)
                    m_EditBoxList.SetMinValue(0, true, nDistSup);
                nDistSup = steelConfig.GetMaximalPocketOffsetRight(nIndex, nDefMinDist);
                nDistInf = steelConfig.GetMaximalPocketOffsetLeft(nIndex, nDefMinDist, defConfig.GetMainBarItem());
                if (nDistSup < nDistInf)
                {
                    m_EditBoxList.SetMinValue(1, true, nDistSup);
                    m_EditBoxList.SetMaxValue(1, true, nDistInf);
                }
                nDistSup = steelConfig.Get_minMaxOffsetSupportPlateSup1(nIndex, nDefMinDist);
                nDistInf = steelConfig.Get_xMinimalLengthLeft(nIndex, nDefMinDist);
                if (nDistSup < nDistInf)
                    m_EditBoxList.SetMinValue(9, true, nDistSup);
                nDistSup = steelConfig.GetMinOffsetSupportPlateSup2(nIndex, nDefMinDist);
                nDistInf = steelConfig.Get_xLengthRight(nIndex, nDefMinDist);
                if (nDistSup < nDistInf)
                    m_EditBoxList.SetMinValue(2, true, nDistSup);
                nDistSup = steelConfig.GetMaxOffsetPlateSup1(nIndex, nDefMinDist);
                nDistInf = steelConfig.Get_xLengthSpan(nIndex, nDefMinDist);
                if (nDistSup < nDistInf)
                    m_EditBoxList.SetMinValue(3, true, nDistSup);
                nDistSup = steelConfig.GetMaxOffsetPocketSup2(nIndex, nDefMinDist);
                nDistInf = steelConfig.Get_xMinimalLengthRight(nIndex, nDefMinDist, defConfig.GetMainBarItem());
                if (nDistSup < nDistInf)
                {
                    m_EditBoxList.SetMinValue(4, true, nDistSup);
                    m_EditBoxList.SetMaxValue(4, true, nDistInf);
                }

                // Slot 5 shows GetSpanSupportValue rather than a cover array; slots 6 to 8 are
                // filled by the bar combos' handlers.
                m_EditBoxList.SetValue(0, steelConfig.SpanLeftCover[nIndex]);
                m_EditBoxList.SetValue(1, steelConfig.SpanRightCover[nIndex]);
                m_EditBoxList.SetValue(2, steelConfig.SideRightCover[nIndex]);
                m_EditBoxList.SetValue(3, steelConfig.BottomLeftCover[nIndex]);
                m_EditBoxList.SetValue(4, steelConfig.BottomRightCover[nIndex]);
                m_EditBoxList.SetValue(5, m_ConfML.GetSpanSupportValue(nIndex));
                m_EditBoxList.SetValue(9, steelConfig.SideLeftCover[nIndex]);

                // Combos are reselected before the checkboxes change; a checkbox that does change
                // then runs OnBarActivated, which reselects or clears its group's combos once
                // more.
                UpdateBarSelection(1);
                UpdateBarSelection(2);
                UpdateBarSelection(3);

                // Assigning Checked raises CheckedChanged only when the state differs, which is
                // why LoadModel applies each group's enabled state itself.
                chkLeftBar.Checked = steelConfig.SpanHasBars[nIndex];
                chkMiddleBar.Checked = steelConfig.SideHasBars[nIndex];
                chkRightBar.Checked = steelConfig.BottomHasBars[nIndex];

                // Pictures are redrawn here in every case, since OnBarActivated redraws them only
                // for a checkbox that changed.
                UpdateDefMidBarSet(nIndex);
            }
        }

        /// <summary>
        /// Touches only group nBar (1 left, 2 middle, 3 right). With the group on, it selects the
        /// stored hook and bar indexes when each is below its combo's item count; an index at or
        /// above the count leaves that combo as it was. With the group off both combos are cleared
        /// to -1. Example: a TopBarIndexes value of 5 with three hooks listed leaves the hook combo
        /// unchanged.
        /// </summary>
        private void UpdateBarSelection(Int32 nBar)
        {
            Int32 iBarIndex = 0;
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (TryGetCurrentIndex(out iBarIndex))
            {
                if (steelConfig.SpanHasBars[iBarIndex] && nBar == 1)
                {
                    if (steelConfig.TopBarIndexes[iBarIndex] < cboLeftBarHook.Items.Count)
                        ((System.Windows.Forms.ListControl)cboLeftBarHook).SelectedIndex = steelConfig.TopBarIndexes[iBarIndex];
                    if (steelConfig.SpanBarIndexes[iBarIndex] < cboLeftBar.Items.Count)
                        ((System.Windows.Forms.ListControl)cboLeftBar).SelectedIndex = steelConfig.SpanBarIndexes[iBarIndex];
                }
                else if (nBar == 1)
                {
                    ((System.Windows.Forms.ListControl)cboLeftBarHook).SelectedIndex = -1;
                    ((System.Windows.Forms.ListControl)cboLeftBar).SelectedIndex = -1;
                }

                if (steelConfig.SideHasBars[iBarIndex] && nBar == 2)
                {
                    if (steelConfig.LinkIndexes[iBarIndex] < cboMiddleBarHook.Items.Count)
                        ((System.Windows.Forms.ListControl)cboMiddleBarHook).SelectedIndex = steelConfig.LinkIndexes[iBarIndex];
                    if (steelConfig.SideBarIndexes[iBarIndex] < cboMiddleBar.Items.Count)
                        ((System.Windows.Forms.ListControl)cboMiddleBar).SelectedIndex = steelConfig.SideBarIndexes[iBarIndex];
                }
                else if (nBar == 2)
                {
                    ((System.Windows.Forms.ListControl)cboMiddleBarHook).SelectedIndex = -1;
                    ((System.Windows.Forms.ListControl)cboMiddleBar).SelectedIndex = -1;
                }

                if (steelConfig.BottomHasBars[iBarIndex] && nBar == 3)
                {
                    if (steelConfig.MiddleBarIndexes[iBarIndex] < cboRightBarHook.Items.Count)
                        ((System.Windows.Forms.ListControl)cboRightBarHook).SelectedIndex = steelConfig.MiddleBarIndexes[iBarIndex];
                    if (steelConfig.BottomBarIndexes[iBarIndex] < cboRightBar.Items.Count)
                        ((System.Windows.Forms.ListControl)cboRightBar).SelectedIndex = steelConfig.BottomBarIndexes[iBarIndex];
                }
                else if (nBar == 3)
                {
                    ((System.Windows.Forms.ListControl)cboRightBarHook).SelectedIndex = -1;
                    ((System.Windows.Forms.ListControl)cboRightBar).SelectedIndex = -1;
                }
            }
        }

        /// <summary>
        /// Converts the level counted from 1 into an array index: level 1 gives 0 and true, level 0
        /// gives -1 and false. The upper end is not tested here; UpdateParameters clamps it.
        /// </summary>
        public bool TryGetCurrentIndex(out Int32 nLvl)
        {
            nLvl = m_nLevel - 1;
            if (0 <= nLvl) return true;
            else
                return false;
        }

        /// <summary>
        /// Dir 0 asks about a span's left side, Dir 1 about its right side. The left side of span 0
        /// and the right side of the last span are ConnectEnd, every other side ConnectMid, and any
        /// other Dir returns ConnectEnd. Example with three spans: span 2 on Dir 1 is ConnectEnd,
        /// span 1 on Dir 1 is ConnectMid; a single span is ConnectEnd on both sides.
        /// </summary>
        private byte GetConnectType(byte Dir, Int32 Index)
        {
            switch (Dir)
            {
                case 0:
                    if (Index == 0) { return ConnectEnd; }
                    return ConnectMid;

                case 1:
                    if (Index == m_ConfML.SpanGeometry.GeomNumberSpan - 1) { return ConnectEnd; }
                    return ConnectMid;

                default: return ConnectEnd;
            }
        }

        /// <summary>
        /// Copies the left group of span iCurInd into the right group of span iCurInd - 1, the
        /// other side of the support they share: on/off state, bar and hook indexes, count, both
        /// offsets and the bar, hook and material objects. Span 0 has no span before it, so nothing
        /// is copied for it. Example: iCurInd 2 writes the Bottom fields at index 1 from the Span
        /// fields at index 2.
        /// </summary>
        private void BarListUpdate(int iCurInd)
        {
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            if (iCurInd != 0)
            {
                steelConfig.BottomHasBars[iCurInd - 1] = steelConfig.SpanHasBars[iCurInd];
                steelConfig.BottomBarIndexes[iCurInd - 1] = steelConfig.SpanBarIndexes[iCurInd];
                steelConfig.MiddleBarIndexes[iCurInd - 1] = steelConfig.TopBarIndexes[iCurInd];
                steelConfig.BottomBarCounts[iCurInd - 1] = steelConfig.SpanBarCounts[iCurInd];
                steelConfig.BottomLeftCover[iCurInd - 1] = steelConfig.SpanLeftCover[iCurInd];
                steelConfig.BottomRightCover[iCurInd - 1] = steelConfig.SpanRightCover[iCurInd];
                steelConfig.BottomBarGroups[iCurInd - 1] = steelConfig.SpanBarGroups[iCurInd];
                steelConfig.BottomBarSets[iCurInd - 1] = steelConfig.SpanBarSets[iCurInd];
                steelConfig.BottomStirrupSets[iCurInd - 1] = steelConfig.SpanStirrupSets[iCurInd];
            }
        }

        /// <summary>
        /// Mirror of BarListUpdate going the other way. The right-group fields of span Index are
        /// copied into the left-group fields of span Index+1. This only happens while Index+1 is
        /// still below the bound returned by GetCount, so the last span never writes past its
        /// neighbour.
        /// </summary>
        private void UpdateSelectedByPosition(int Index)
        {
            BeamDesignData.SpanArrays steelConfig = m_ConfML.SpanData;
            // Example: with GetCount() at 4, Index 2 writes span 3 and Index 3 writes nothing.
            if (Index < steelConfig.GetCount() - 1)
            {
                steelConfig.SpanHasBars[Index + 1] = steelConfig.BottomHasBars[Index];
                steelConfig.SpanBarIndexes[Index + 1] = steelConfig.BottomBarIndexes[Index];
                steelConfig.TopBarIndexes[Index + 1] = steelConfig.MiddleBarIndexes[Index];
                steelConfig.SpanBarCounts[Index + 1] = steelConfig.BottomBarCounts[Index];
                steelConfig.SpanLeftCover[Index + 1] = steelConfig.BottomLeftCover[Index];
                steelConfig.SpanRightCover[Index + 1] = steelConfig.BottomRightCover[Index];
                steelConfig.SpanBarGroups[Index + 1] = steelConfig.BottomBarGroups[Index];
                steelConfig.SpanBarSets[Index + 1] = steelConfig.BottomBarSets[Index];
                steelConfig.SpanStirrupSets[Index + 1] = steelConfig.BottomStirrupSets[Index];
            }
        }

        #endregion
    }
}
