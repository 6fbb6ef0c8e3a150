/*
 * Shows a settings page for two groups of bars, each with a hook combo, a bar combo, a material
 * combo, a count spinner and length edit boxes, plus a span-division checkbox with one length box.
 * LoadFromDesignData reads the extension's Shear section data, binds the nine edit boxes to a
 * ParameterBinder by index 0 to 8, sets their limits and values, fills the combos and restores the
 * selections. SaveToDesignData writes the fields and binder values back to the same section data.
 * The chosen hooks, bars and materials live in fields that the combo handlers update, and choosing
 * a bar refills its material combo and writes the bar's diameter into the binder. isLoaded stays
 * false while loading, so the spinner and checkbox handlers do not call other pages before loading
 * is done.
 */
using System;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ExtensionLaunching;
using Autodesk.REX.Controls;
using BarPlacement.Ui;
using BeamDesign;
using BeamReinforcement;
using RebarHooks;
using RebarMaterials;
using BarItems;
using ReinforcementBarsUI;
using REX.Common;
using Stirrup;
using BarComboControls;
using BeamParameters;
using EditBox = Autodesk.REX.Controls.CREXEditbox.EditBox;
using EFractialRound = Autodesk.REX.Controls.CREXEditbox.EFractialRound;

namespace ReinforcedBeamBars
{
	/// <summary>
	/// The constructor casts the extension to BeamReinforcementExtension, so any other extension
	/// type makes it throw InvalidCastException.
	/// </summary>
	internal class BarsMainControl : REXExtensionControl
	{
		private IContainer components;

		private GroupBox groupBox1;

		private REXPictureBox pictureBox1;

		private Label label6;

		private Label label5;

		private Label label4;

		private Label label2;

		private Label label1;

		private Label label3;

		private BarComboBox comboBox4;

		private BarComboBox comboBox2;

		private BarComboBox comboBox1;

		private GroupBox groupBox2;

		private REXPictureBox pictureBox2;

		private Label label14;

		private Label label15;

		private Label label16;

		private Label label17;

		private Label label18;

		private Label label20;

		private BarComboBox comboBox5;

		private BarComboBox comboBox7;

		private BarComboBox comboBox8;

		private ImageList imageList1;

		private Label label26;

		private Label label25;

		private Label label22;

		private Label label21;

		private Label label24;

		private Label label23;

		private NumericUpDown numericUpDown1;

		private NumericUpDown numericUpDown2;

		private EditBox edBottomFi;

		private EditBox edBottomL;

		private EditBox edTopFi;

		private EditBox edTopL;

		private EditBox edTopLb;

		private EditBox edTopLa;

		private EditBox edBottomLb;

		private EditBox edBottomLa;

		private Label label7;

		private Label label8;

		private Label label9;

		private Label label10;

		private Label label11;

		private Label label12;

		private GroupBox grpSpanDivision;

		private CheckBox chkDivision;

		private EditBox edSupLen;

		private Label label13;

		private Label label27;

		/// <summary>
		/// False during LoadFromDesignData; the ValueChanged and CheckedChanged handlers test it to
		/// skip calls into other extension pages while values are set by code.
		/// </summary>
		private bool isLoaded;

		/// <summary>
		/// Set by Binder_CellValueChanged when a length cell (index 4 to 8) changes, then read and
		/// cleared by Binder_CellEdited.
		/// </summary>
		private bool lengthEdited;

		/// <summary>
		/// Enables the two material combos in FillControls.
		/// </summary>
		private bool materialEditable;

		/// <summary>
		/// Copied from the section data on load and written back unchanged on save.
		/// </summary>
		private int sectionCount;

		private HookItem bottomHook;

		private HookItem topHook;

		private BarItem bottomBar;

		private BarItem topBar;

		private MaterialItem bottomMaterial;

		private MaterialItem topMaterial;

		private BeamDesignData designData;

		private ParameterBinder binder;

		private BeamReinforcementExtension extension;

		public BarsMainControl(REXExtension Ext)
			: base(Ext)
		{
			isLoaded = false;
			extension = (BeamReinforcementExtension)Ext;
			// The material combos start editable only for this one interface type;
			// LoadFromDesignData can also turn them on for other products when the data is locked.
			materialEditable = base.ThisExtension.Context.Product.Type == Autodesk.REX.Common.REXInterfaceType.AutocadLT;
			// Runs while isLoaded is already false, so a spinner value set during layout does not
			// reach other pages.
			InitializeComponent();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			components = new Container();
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(BarsMainControl));
			groupBox1 = new GroupBox();
			edBottomLb = new EditBox();
			edBottomLa = new EditBox();
			label7 = new Label();
			label8 = new Label();
			label9 = new Label();
			label10 = new Label();
			label11 = new Label();
			label12 = new Label();
			edBottomL = new EditBox();
			edBottomFi = new EditBox();
			numericUpDown1 = new NumericUpDown();
			pictureBox1 = new REXPictureBox();
			label6 = new Label();
			label5 = new Label();
			label4 = new Label();
			label2 = new Label();
			label1 = new Label();
			label3 = new Label();
			comboBox4 = new BarComboBox();
			comboBox2 = new BarComboBox();
			comboBox1 = new BarComboBox();
			groupBox2 = new GroupBox();
			edTopLb = new EditBox();
			edTopLa = new EditBox();
			edTopL = new EditBox();
			edTopFi = new EditBox();
			numericUpDown2 = new NumericUpDown();
			label24 = new Label();
			label23 = new Label();
			label26 = new Label();
			label25 = new Label();
			label22 = new Label();
			label21 = new Label();
			pictureBox2 = new REXPictureBox();
			label14 = new Label();
			label15 = new Label();
			label16 = new Label();
			label17 = new Label();
			label18 = new Label();
			label20 = new Label();
			comboBox5 = new BarComboBox();
			comboBox7 = new BarComboBox();
			comboBox8 = new BarComboBox();
			imageList1 = new ImageList(components);
			grpSpanDivision = new GroupBox();
			chkDivision = new CheckBox();
			edSupLen = new EditBox();
			label13 = new Label();
			label27 = new Label();
			groupBox1.SuspendLayout();
			((ISupportInitialize)numericUpDown1).BeginInit();
			((ISupportInitialize)pictureBox1).BeginInit();
			groupBox2.SuspendLayout();
			((ISupportInitialize)numericUpDown2).BeginInit();
			((ISupportInitialize)pictureBox2).BeginInit();
			grpSpanDivision.SuspendLayout();
			SuspendLayout();
			groupBox1.Controls.Add(edBottomLb);
			groupBox1.Controls.Add(edBottomLa);
			groupBox1.Controls.Add(label7);
			groupBox1.Controls.Add(label8);
			groupBox1.Controls.Add(label9);
			groupBox1.Controls.Add(label10);
			groupBox1.Controls.Add(label11);
			groupBox1.Controls.Add(label12);
			groupBox1.Controls.Add(edBottomL);
			groupBox1.Controls.Add(edBottomFi);
			groupBox1.Controls.Add(numericUpDown1);
			groupBox1.Controls.Add(pictureBox1);
			groupBox1.Controls.Add(label6);
			groupBox1.Controls.Add(label5);
			groupBox1.Controls.Add(label4);
			groupBox1.Controls.Add(label2);
			groupBox1.Controls.Add(label1);
			groupBox1.Controls.Add(label3);
			groupBox1.Controls.Add(comboBox4);
			groupBox1.Controls.Add(comboBox2);
			groupBox1.Controls.Add(comboBox1);
			componentResourceManager.ApplyResources(groupBox1, "groupBox1");
			groupBox1.Name = "groupBox1";
			groupBox1.TabStop = false;
			edBottomLb.ColorBackgroundDisabled = SystemColors.Control;
			edBottomLb.ColorBackgroundStandard = SystemColors.Window;
			edBottomLb.CorrectValue = "";
			edBottomLb.DataType = EditBox.EControlType.GeneralText;
			edBottomLb.Epsilon = 0.0;
			edBottomLb.InvalidCharacters = "";
			componentResourceManager.ApplyResources(edBottomLb, "edBottomLb");
			edBottomLb.Name = "edBottomLb";
			edBottomLb.OnDisableAction = EditBox.EOnDisable.NothingDo;
			edBottomLb.RangeMax = 0.0;
			edBottomLb.RangeMin = 0.0;
			edBottomLb.RememberCorrect = true;
			edBottomLb.RoundingFractional = EFractialRound.Special;
			edBottomLb.RoundingIncrement = 0.01;
			edBottomLb.Separator = ".";
			edBottomLb.Tag = "UC_StructureDim";
			edBottomLa.ColorBackgroundDisabled = SystemColors.Control;
			edBottomLa.ColorBackgroundStandard = SystemColors.Window;
			edBottomLa.CorrectValue = "";
			edBottomLa.DataType = EditBox.EControlType.GeneralText;
			edBottomLa.Epsilon = 0.0;
			edBottomLa.InvalidCharacters = "";
			componentResourceManager.ApplyResources(edBottomLa, "edBottomLa");
			edBottomLa.Name = "edBottomLa";
			edBottomLa.OnDisableAction = EditBox.EOnDisable.NothingDo;
			edBottomLa.RangeMax = 0.0;
			edBottomLa.RangeMin = 0.0;
			edBottomLa.RememberCorrect = true;
			edBottomLa.RoundingFractional = EFractialRound.Special;
			edBottomLa.RoundingIncrement = 0.01;
			edBottomLa.Separator = ".";
			edBottomLa.Tag = "UC_StructureDim";
			componentResourceManager.ApplyResources(label7, "label7");
			label7.Name = "label7";
			componentResourceManager.ApplyResources(label8, "label8");
			label8.Name = "label8";
			componentResourceManager.ApplyResources(label9, "label9");
			label9.Name = "label9";
			componentResourceManager.ApplyResources(label10, "label10");
			label10.Name = "label10";
			componentResourceManager.ApplyResources(label11, "label11");
			label11.Name = "label11";
			componentResourceManager.ApplyResources(label12, "label12");
			label12.Name = "label12";
			edBottomL.ColorBackgroundDisabled = SystemColors.Control;
			edBottomL.ColorBackgroundStandard = SystemColors.Window;
			edBottomL.CorrectValue = "";
			edBottomL.DataType = EditBox.EControlType.GeneralText;
			edBottomL.Epsilon = 0.0;
			edBottomL.InvalidCharacters = "";
			componentResourceManager.ApplyResources(edBottomL, "edBottomL");
			edBottomL.Name = "edBottomL";
			edBottomL.OnDisableAction = EditBox.EOnDisable.NothingDo;
			edBottomL.RangeMax = 0.0;
			edBottomL.RangeMin = 0.0;
			edBottomL.RememberCorrect = true;
			edBottomL.RoundingFractional = EFractialRound.Special;
			edBottomL.RoundingIncrement = 0.01;
			edBottomL.Separator = ".";
			edBottomL.Tag = "UC_StructureDim";
			edBottomFi.ColorBackgroundDisabled = SystemColors.Control;
			edBottomFi.ColorBackgroundStandard = SystemColors.Window;
			edBottomFi.CorrectValue = "";
			edBottomFi.DataType = EditBox.EControlType.GeneralText;
			edBottomFi.Epsilon = 0.0;
			edBottomFi.InvalidCharacters = "";
			componentResourceManager.ApplyResources(edBottomFi, "edBottomFi");
			edBottomFi.Name = "edBottomFi";
			edBottomFi.OnDisableAction = EditBox.EOnDisable.NothingDo;
			edBottomFi.RangeMax = 0.0;
			edBottomFi.RangeMin = 0.0;
			edBottomFi.RememberCorrect = true;
			edBottomFi.RoundingFractional = EFractialRound.Special;
			edBottomFi.RoundingIncrement = 0.01;
			edBottomFi.Separator = ".";
			edBottomFi.Tag = "UC_SectionDiam";
			componentResourceManager.ApplyResources(numericUpDown1, "numericUpDown1");
			numericUpDown1.BackColor = SystemColors.Window;
			numericUpDown1.Maximum = new decimal(new int[4] { 50, 0, 0, 0 });
			numericUpDown1.Minimum = new decimal(new int[4] { 1, 0, 0, 0 });
			numericUpDown1.Name = "numericUpDown1";
			numericUpDown1.ReadOnly = true;
			numericUpDown1.Value = new decimal(new int[4] { 1, 0, 0, 0 });
			numericUpDown1.ValueChanged += numericUpDown1_ValueChanged;
			componentResourceManager.ApplyResources(pictureBox1, "pictureBox1");
			pictureBox1.Name = "pictureBox1";
			pictureBox1.TabStop = false;
			componentResourceManager.ApplyResources(label6, "label6");
			label6.Name = "label6";
			componentResourceManager.ApplyResources(label5, "label5");
			label5.Name = "label5";
			componentResourceManager.ApplyResources(label4, "label4");
			label4.Name = "label4";
			componentResourceManager.ApplyResources(label2, "label2");
			label2.Name = "label2";
			componentResourceManager.ApplyResources(label1, "label1");
			label1.Name = "label1";
			componentResourceManager.ApplyResources(label3, "label3");
			label3.Name = "label3";
			comboBox4.DropDownStyle = ComboBoxStyle.DropDownList;
			comboBox4.FormattingEnabled = true;
			componentResourceManager.ApplyResources(comboBox4, "comboBox4");
			comboBox4.Name = "comboBox4";
			comboBox4.Tag = "Material";
			comboBox4.SelectedIndexChanged += comboBox4_SelectedIndexChanged;
			comboBox2.DropDownStyle = ComboBoxStyle.DropDownList;
			comboBox2.FormattingEnabled = true;
			componentResourceManager.ApplyResources(comboBox2, "comboBox2");
			comboBox2.Name = "comboBox2";
			comboBox2.SelectedIndexChanged += comboBox2_SelectedIndexChanged;
			comboBox1.DropDownStyle = ComboBoxStyle.DropDownList;
			comboBox1.FormattingEnabled = true;
			componentResourceManager.ApplyResources(comboBox1, "comboBox1");
			comboBox1.Name = "comboBox1";
			comboBox1.SelectedIndexChanged += comboBox1_SelectedIndexChanged;
			groupBox2.Controls.Add(edTopLb);
			groupBox2.Controls.Add(edTopLa);
			groupBox2.Controls.Add(edTopL);
			groupBox2.Controls.Add(edTopFi);
			groupBox2.Controls.Add(numericUpDown2);
			groupBox2.Controls.Add(label24);
			groupBox2.Controls.Add(label23);
			groupBox2.Controls.Add(label26);
			groupBox2.Controls.Add(label25);
			groupBox2.Controls.Add(label22);
			groupBox2.Controls.Add(label21);
			groupBox2.Controls.Add(pictureBox2);
			groupBox2.Controls.Add(label14);
			groupBox2.Controls.Add(label15);
			groupBox2.Controls.Add(label16);
			groupBox2.Controls.Add(label17);
			groupBox2.Controls.Add(label18);
			groupBox2.Controls.Add(label20);
			groupBox2.Controls.Add(comboBox5);
			groupBox2.Controls.Add(comboBox7);
			groupBox2.Controls.Add(comboBox8);
			componentResourceManager.ApplyResources(groupBox2, "groupBox2");
			groupBox2.Name = "groupBox2";
			groupBox2.TabStop = false;
			edTopLb.ColorBackgroundDisabled = SystemColors.Control;
			edTopLb.ColorBackgroundStandard = SystemColors.Window;
			edTopLb.CorrectValue = "";
			edTopLb.DataType = EditBox.EControlType.GeneralText;
			edTopLb.Epsilon = 0.0;
			edTopLb.InvalidCharacters = "";
			componentResourceManager.ApplyResources(edTopLb, "edTopLb");
			edTopLb.Name = "edTopLb";
			edTopLb.OnDisableAction = EditBox.EOnDisable.NothingDo;
			edTopLb.RangeMax = 0.0;
			edTopLb.RangeMin = 0.0;
			edTopLb.RememberCorrect = true;
			edTopLb.RoundingFractional = EFractialRound.Special;
			edTopLb.RoundingIncrement = 0.01;
			edTopLb.Separator = ".";
			edTopLb.Tag = "UC_StructureDim";
			edTopLa.ColorBackgroundDisabled = SystemColors.Control;
			edTopLa.ColorBackgroundStandard = SystemColors.Window;
			edTopLa.CorrectValue = "";
			edTopLa.DataType = EditBox.EControlType.GeneralText;
			edTopLa.Epsilon = 0.0;
			edTopLa.InvalidCharacters = "";
			componentResourceManager.ApplyResources(edTopLa, "edTopLa");
			edTopLa.Name = "edTopLa";
			edTopLa.OnDisableAction = EditBox.EOnDisable.NothingDo;
			edTopLa.RangeMax = 0.0;
			edTopLa.RangeMin = 0.0;
			edTopLa.RememberCorrect = true;
			edTopLa.RoundingFractional = EFractialRound.Special;
			edTopLa.RoundingIncrement = 0.01;
			edTopLa.Separator = ".";
			edTopLa.Tag = "UC_StructureDim";
			edTopL.ColorBackgroundDisabled = SystemColors.Control;
			edTopL.ColorBackgroundStandard = SystemColors.Window;
			edTopL.CorrectValue = "";
			edTopL.DataType = EditBox.EControlType.GeneralText;
			edTopL.Epsilon = 0.0;
			edTopL.InvalidCharacters = "";
			componentResourceManager.ApplyResources(edTopL, "edTopL");
			edTopL.Name = "edTopL";
			edTopL.OnDisableAction = EditBox.EOnDisable.NothingDo;
			edTopL.RangeMax = 0.0;
			edTopL.RangeMin = 0.0;
			edTopL.RememberCorrect = true;
			edTopL.RoundingFractional = EFractialRound.Special;
			edTopL.RoundingIncrement = 0.01;
			edTopL.Separator = ".";
			edTopL.Tag = "UC_StructureDim";
			edTopFi.ColorBackgroundDisabled = SystemColors.Control;
			edTopFi.ColorBackgroundStandard = SystemColors.Window;
			edTopFi.CorrectValue = "";
			edTopFi.DataType = EditBox.EControlType.GeneralText;
			edTopFi.Epsilon = 0.0;
			edTopFi.InvalidCharacters = "";
			componentResourceManager.ApplyResources(edTopFi, "edTopFi");
			edTopFi.Name = "edTopFi";
			edTopFi.OnDisableAction = EditBox.EOnDisable.NothingDo;
			edTopFi.RangeMax = 0.0;
			edTopFi.RangeMin = 0.0;
			edTopFi.RememberCorrect = true;
			edTopFi.RoundingFractional = EFractialRound.Special;
			edTopFi.RoundingIncrement = 0.01;
			edTopFi.Separator = ".";
			edTopFi.Tag = "UC_SectionDiam";
			componentResourceManager.ApplyResources(numericUpDown2, "numericUpDown2");
			numericUpDown2.BackColor = SystemColors.Window;
			numericUpDown2.Maximum = new decimal(new int[4] { 50, 0, 0, 0 });
			numericUpDown2.Minimum = new decimal(new int[4] { 1, 0, 0, 0 });
			numericUpDown2.Name = "numericUpDown2";
			numericUpDown2.ReadOnly = true;
			numericUpDown2.Value = new decimal(new int[4] { 1, 0, 0, 0 });
			numericUpDown2.ValueChanged += numericUpDown2_ValueChanged;
			componentResourceManager.ApplyResources(label24, "label24");
			label24.Name = "label24";
			componentResourceManager.ApplyResources(label23, "label23");
			label23.Name = "label23";
			componentResourceManager.ApplyResources(label26, "label26");
			label26.Name = "label26";
			componentResourceManager.ApplyResources(label25, "label25");
			label25.Name = "label25";
			componentResourceManager.ApplyResources(label22, "label22");
			label22.Name = "label22";
			componentResourceManager.ApplyResources(label21, "label21");
			label21.Name = "label21";
			componentResourceManager.ApplyResources(pictureBox2, "pictureBox2");
			pictureBox2.Name = "pictureBox2";
			pictureBox2.TabStop = false;
			componentResourceManager.ApplyResources(label14, "label14");
			label14.Name = "label14";
			componentResourceManager.ApplyResources(label15, "label15");
			label15.Name = "label15";
			componentResourceManager.ApplyResources(label16, "label16");
			label16.Name = "label16";
			componentResourceManager.ApplyResources(label17, "label17");
			label17.Name = "label17";
			componentResourceManager.ApplyResources(label18, "label18");
			label18.Name = "label18";
			componentResourceManager.ApplyResources(label20, "label20");
			label20.Name = "label20";
			comboBox5.DropDownStyle = ComboBoxStyle.DropDownList;
			comboBox5.FormattingEnabled = true;
			componentResourceManager.ApplyResources(comboBox5, "comboBox5");
			comboBox5.Name = "comboBox5";
			comboBox5.Tag = "Material";
			comboBox5.SelectedIndexChanged += comboBox5_SelectedIndexChanged;
			comboBox7.DropDownStyle = ComboBoxStyle.DropDownList;
			comboBox7.FormattingEnabled = true;
			componentResourceManager.ApplyResources(comboBox7, "comboBox7");
			comboBox7.Name = "comboBox7";
			comboBox7.SelectedIndexChanged += comboBox7_SelectedIndexChanged;
			comboBox8.DropDownStyle = ComboBoxStyle.DropDownList;
			comboBox8.FormattingEnabled = true;
			componentResourceManager.ApplyResources(comboBox8, "comboBox8");
			comboBox8.Name = "comboBox8";
			comboBox8.SelectedIndexChanged += comboBox8_SelectedIndexChanged;
			imageList1.ColorDepth = ColorDepth.Depth24Bit;
			componentResourceManager.ApplyResources(imageList1, "imageList1");
			imageList1.TransparentColor = Color.Transparent;
			grpSpanDivision.Controls.Add(chkDivision);
			grpSpanDivision.Controls.Add(edSupLen);
			grpSpanDivision.Controls.Add(label13);
			grpSpanDivision.Controls.Add(label27);
			componentResourceManager.ApplyResources(grpSpanDivision, "grpSpanDivision");
			grpSpanDivision.Name = "grpSpanDivision";
			grpSpanDivision.TabStop = false;
			componentResourceManager.ApplyResources(chkDivision, "chkDivision");
			chkDivision.Name = "chkDivision";
			chkDivision.UseVisualStyleBackColor = true;
			chkDivision.CheckedChanged += chkDivision_CheckedChanged;
			edSupLen.ColorBackgroundDisabled = SystemColors.Control;
			edSupLen.ColorBackgroundStandard = SystemColors.Window;
			edSupLen.CorrectValue = "";
			edSupLen.DataType = EditBox.EControlType.GeneralText;
			edSupLen.Epsilon = 0.0;
			edSupLen.InvalidCharacters = "";
			componentResourceManager.ApplyResources(edSupLen, "edSupLen");
			edSupLen.Name = "edSupLen";
			edSupLen.OnDisableAction = EditBox.EOnDisable.NothingDo;
			edSupLen.RangeMax = 0.0;
			edSupLen.RangeMin = 0.0;
			edSupLen.RememberCorrect = true;
			edSupLen.RoundingFractional = EFractialRound.Special;
			edSupLen.RoundingIncrement = 0.01;
			edSupLen.Separator = ".";
			edSupLen.Tag = "UC_SectionDim";
			componentResourceManager.ApplyResources(label13, "label13");
			label13.Name = "label13";
			componentResourceManager.ApplyResources(label27, "label27");
			label27.Name = "label27";
			componentResourceManager.ApplyResources(this, "$this");
			AutoScaleMode = AutoScaleMode.Font;
			Controls.Add(grpSpanDivision);
			Controls.Add(groupBox2);
			Controls.Add(groupBox1);
			Name = "UserControlBarsMain";
			groupBox1.ResumeLayout(false);
			groupBox1.PerformLayout();
			((ISupportInitialize)numericUpDown1).EndInit();
			((ISupportInitialize)pictureBox1).EndInit();
			groupBox2.ResumeLayout(false);
			groupBox2.PerformLayout();
			((ISupportInitialize)numericUpDown2).EndInit();
			((ISupportInitialize)pictureBox2).EndInit();
			grpSpanDivision.ResumeLayout(false);
			grpSpanDivision.PerformLayout();
			ResumeLayout(false);
		}

		public void RegisterControl()
		{
			ExtensionLauncher.ApplyLabels((BeamReinforcementExtension)ThisExtension, this);
		}

		public void LoadFromDesignData()
		{
			BeamReinforcementExtension obj = (BeamReinforcementExtension)base.ThisExtension;
			designData = obj.GetBeamData();
			isLoaded = false;
			// materialEditable is set to true here and never reset, so once locked data has been
			// loaded the material combos stay editable for the life of the control.
			if (base.ThisExtension.Context.Product.Type != Autodesk.REX.Common.REXInterfaceType.AutocadLT && designData.GetLocked())
			{
				materialEditable = true;
			}
			// A new nine-cell binder replaces any earlier one on each call; its indices 0 to 8 map
			// to the edit boxes bound below, and every other method reaches those boxes by these
			// indices.
			binder = new ParameterBinder(obj, 9, obj.ThisApplication.Context2.Product.Type);
			BeamDesignData.SectionData kPage = designData.Shear;
			sectionCount = kPage.Count;
			binder.Bind(0, edBottomFi);
			binder.Bind(1, edBottomL);
			binder.Bind(2, edTopFi);
			binder.Bind(3, edTopL);
			binder.Bind(4, edTopLa);
			binder.Bind(5, edTopLb);
			binder.Bind(6, edBottomLa);
			binder.Bind(7, edBottomLb);
			binder.Bind(8, edSupLen);
			// Limits for cells 4 to 8 come from the section data; UpdateLengthValues may later
			// lower the maxima of cells 4 to 7.
			binder.SetMaxValue(4, true, kPage.TopMaxOffset());
			binder.SetMaxValue(5, true, kPage.BottomMaxOffset());
			binder.SetMinValue(4, true, kPage.MinimumClearance());
			binder.SetMinValue(5, true, kPage.ExtraClearance());
			binder.SetMaxValue(6, true, kPage.ClearWebDepth());
			binder.SetMaxValue(7, true, kPage.NetWebDepth());
			binder.SetMinValue(6, true, kPage.MinimumClearance());
			binder.SetMinValue(7, true, kPage.ExtraClearance());
			binder.SetMinValue(8, true, 0.0);
			// Cells 1 and 3 show the span length less twice the concrete spacing; for example, a
			// length of 6.0 with spacing 0.05 gives 5.9.
			binder.SetValue(1, designData.SpanGeometry.GeomLength - 2.0 * designData.Concrete.MiddleSpacing);
			binder.SetValue(3, designData.SpanGeometry.GeomLength - 2.0 * designData.Concrete.MiddleSpacing);
			binder.SetValue(4, kPage.TopStartOffset);
			binder.SetValue(5, kPage.Depth);
			binder.SetValue(6, kPage.BottomStartOffset);
			binder.SetValue(7, kPage.BottomEndOffset);
			binder.SetValue(8, kPage.SpacingOffset);
			chkDivision.Checked = kPage.HasStirrups;
			// FillControls clears and refills every combo, so selections can be restored only
			// after it, from the section fields read next.
			FillControls();
			SetPictures();
			// The section's Top fields feed the bottom-group fields, and its Bottom and Stirrup
			// fields feed the top group; SaveToDesignData writes them back with the same pairing.
			bottomHook = kPage.TopSection;
			topHook = kPage.StirrupSection;
			bottomBar = kPage.TopBarItem;
			bottomMaterial = kPage.TopBarInfo;
			topBar = kPage.BottomBarItem;
			topMaterial = kPage.BottomBarInfo;
			// The materials are assigned above before the bar combos are selected. If SelectItem
			// changes a bar combo's index, its handler runs UpdateMaterialCombo with that stored
			// material. The count checks skip selection on empty lists.
			if (comboBox1.Items.Count > 0)
			{
				comboBox1.SelectItem(bottomHook);
			}
			if (comboBox2.Items.Count > 0)
			{
				comboBox2.SelectItem(bottomBar);
			}
			if (comboBox7.Items.Count > 0)
			{
				comboBox7.SelectItem(topBar);
			}
			if (comboBox8.Items.Count > 0)
			{
				comboBox8.SelectItem(topHook);
			}
			// Minimums are reset to 1 because ClampCountMinimums may have raised them to 2 or 4.
			// Math.Max keeps a stored count such as 0 from being set below Minimum, which
			// NumericUpDown rejects with ArgumentOutOfRangeException.
			numericUpDown1.Minimum = new decimal(1);
			numericUpDown2.Minimum = new decimal(1);
			numericUpDown1.Value = Math.Max(kPage.Index, numericUpDown1.Minimum);
			numericUpDown2.Value = Math.Max(kPage.Order, numericUpDown2.Minimum);
			// Called directly so the checkbox state is applied to edSupLen and the labels even
			// when Checked did not change; isLoaded is still false, so it does not reach other
			// pages.
			chkDivision_CheckedChanged(this, new EventArgs());
			// Handlers are attached after the values are set, so any events raised by the SetValue
			// calls above are not handled.
			binder.CellValueChanged += Binder_CellValueChanged;
			binder.CellEdited += Binder_CellEdited;
			isLoaded = true;
		}

		public void SaveToDesignData()
		{
			// Does nothing until LoadFromDesignData has run at least once.
			if (designData != null && binder != null)
			{
				BeamDesignData.SectionData kPage = designData.Shear;
				// Stores each selected item's position in the results lists and each material's
				// position within its bar, next to their keys and the objects themselves.
				kPage.Position = GetBottomHookIndex();
				kPage.BottomBarCount = GetBottomBarIndex();
				kPage.StirrupCount = GetBottomMaterialIndex();
				kPage.LayerIndex = GetTopMaterialIndex();
				kPage.Kind = GetTopBarIndex();
				kPage.Level = GetTopHookIndex();
				kPage.Name = bottomHook.GetKey();
				kPage.Material = bottomBar.GetKey();
				kPage.TopBarSize = bottomMaterial.GetEntry().GetName();
				kPage.BottomBarSize = topMaterial.GetEntry().GetName();
				kPage.BottomMaterial = topBar.GetKey();
				kPage.Label = topHook.GetKey();
				kPage.TopSection = bottomHook;
				kPage.StirrupSection = topHook;
				kPage.TopBarItem = bottomBar;
				kPage.BottomBarItem = topBar;
				kPage.TopBarInfo = bottomMaterial;
				kPage.BottomBarInfo = topMaterial;
				kPage.Count = sectionCount;
				kPage.Index = (int)numericUpDown1.Value;
				kPage.Order = (int)numericUpDown2.Value;
				kPage.TopStartOffset = binder.GetValue(4);
				kPage.Depth = binder.GetValue(5);
				kPage.HasStirrups = chkDivision.Checked;
				kPage.BottomStartOffset = binder.GetValue(6);
				kPage.BottomEndOffset = binder.GetValue(7);
				kPage.SpacingOffset = binder.GetValue(8);
			}
		}

		/// <summary>
		/// Enabling turns each top-level control back on and then reloads all values from the
		/// design data, replacing anything not saved. Disabling only turns the controls off and
		/// paints the non-group ones with the window colour.
		/// </summary>
		public void SetControlsEnabled(bool enabled)
		{
			if (enabled)
			{
				Control.ControlCollection controls = Controls;
				foreach (Control item in controls)
				{
					item.Enabled = true;
				}
				LoadFromDesignData();
				return;
			}
			foreach (Control control in Controls)
			{
				control.Enabled = false;
				if (!(control is GroupBox))
				{
					control.BackColor = SystemColors.Window;
				}
			}
		}

		private int GetBottomHookIndex()
		{
			return designData.Results.IndexOfConnection(bottomHook);
		}

		private int GetTopHookIndex()
		{
			return designData.Results.IndexOfConnection(topHook);
		}

		private int GetTopBarIndex()
		{
			return designData.Results.IndexOfSection(topBar);
		}

		private int GetBottomBarIndex()
		{
			return designData.Results.IndexOfSection(bottomBar);
		}

		private int GetTopMaterialIndex()
		{
			return topBar.IndexOfMaterial(topMaterial);
		}

		private int GetBottomMaterialIndex()
		{
			return bottomBar.IndexOfMaterial(bottomMaterial);
		}

		/// <summary>
		/// The spinners' minimum becomes 4 for the ClosedStirrupGroups arrangement and 2 otherwise;
		/// for example, a count of 1 under ClosedStirrupGroups is raised to 4. Raising Value fires
		/// ValueChanged, which calls other pages once isLoaded is true.
		/// </summary>
		public void ClampCountMinimums()
		{
			StirrupSettingsControl kItem = ((BeamReinforcementExtension)base.ThisExtension).GetBeamControl();
			((BeamReinforcementExtension)base.ThisExtension).GetBarsAddControl();
			decimal d = new decimal(0);
			decimal d2 = new decimal(0);
			switch (kItem.GetArrangement())
			{
			case DesignModes.DesignMode.ClosedStirrupGroups:
				d = new decimal(4);
				d2 = new decimal(4);
				break;
			default:
				d = new decimal(2);
				d2 = new decimal(2);
				break;
			}
			if (numericUpDown1.Value < d)
			{
				numericUpDown1.Value = d;
			}
			if (numericUpDown2.Value < d2)
			{
				numericUpDown2.Value = d2;
			}
			numericUpDown1.Minimum = d;
			numericUpDown2.Minimum = d2;
		}

		public void UpdateLengthValues()
		{
			StirrupSettingsControl kItem = ((BeamReinforcementExtension)base.ThisExtension).GetBeamControl();
			// Uses the spacing from the stirrup settings control, not the concrete spacing used at
			// load. For example, height 0.5, spacing 0.03 and diameter 0.02 give 0.5 - 0.06 - 0.02
			// - 0.005 = 0.415.
			double barLength = designData.SpanGeometry.GeomLength - 2.0 * kItem.GetSpacingValue();
			double maxEndLength = designData.SpanGeometry.GeomHBeam - 2.0 * kItem.GetSpacingValue() - kItem.GetMainBarItem().GetDiameter() - kItem.GetMainBarItem().GetDiameter() / 4.0;
			// Clamped to zero so a shallow beam cannot produce a negative maximum.
			if (maxEndLength < 0.0)
			{
				maxEndLength = 0.0;
			}
			binder.SetValue(1, barLength);
			binder.SetValue(3, barLength);
			// Only a separated first support caps cells 4 and 6, and only a separated last support
			// caps cells 5 and 7. Each value is lowered to the cap first, and then the maximum is
			// set.
			if (designData.IsSupportSeparated(0))
			{
				if (binder.GetValue(4) > maxEndLength)
				{
					binder.SetValue(4, maxEndLength);
				}
				binder.SetMaxValue(4, true, maxEndLength);
				if (binder.GetValue(6) > maxEndLength)
				{
					binder.SetValue(6, maxEndLength);
				}
				binder.SetMaxValue(6, true, maxEndLength);
			}
			if (designData.IsSupportSeparated(designData.SpanGeometry.GeomNumberSupp - 1))
			{
				if (binder.GetValue(5) > maxEndLength)
				{
					binder.SetValue(5, maxEndLength);
				}
				binder.SetMaxValue(5, true, maxEndLength);
				if (binder.GetValue(7) > maxEndLength)
				{
					binder.SetValue(7, maxEndLength);
				}
				binder.SetMaxValue(7, true, maxEndLength);
			}
			// Cell 8's maximum comes from Shear.MinSpanLength().
			binder.SetMaxValue(8, true, designData.Shear.MinSpanLength());
		}

		public bool IsDataLoaded()
		{
			return isLoaded;
		}

		public int BottomCount()
		{
			return (int)numericUpDown1.Value;
		}

		public int TopCount()
		{
			return (int)numericUpDown2.Value;
		}

		/// <summary>
		/// This getter and the three after it return 0.0 before the first load, when no binder
		/// exists yet.
		/// </summary>
		public double BottomFirstLength()
		{
			if (binder != null)
			{
				return binder.GetValue(4);
			}
			return 0.0;
		}

		public double TopFirstLength()
		{
			if (binder != null)
			{
				return binder.GetValue(5);
			}
			return 0.0;
		}

		public double BottomSecondLength()
		{
			if (binder != null)
			{
				return binder.GetValue(6);
			}
			return 0.0;
		}

		public double TopSecondLength()
		{
			if (binder != null)
			{
				return binder.GetValue(7);
			}
			return 0.0;
		}

		public double SupportSpanLength()
		{
			if (binder != null)
			{
				return binder.GetValue(8);
			}
			return 0.0;
		}

		public bool IsDivisionChecked()
		{
			return chkDivision.Checked;
		}

		private void FillControls()
		{
			// Edit boxes 0 to 3 are for display only; their values are written through the binder.
			edBottomFi.Enabled = false;
			edBottomL.Enabled = false;
			edTopFi.Enabled = false;
			edTopL.Enabled = false;
			// SetPictures uses image 0 for the bottom picture and image 1 for the top, so the add
			// order matters.
			imageList1.Images.Clear();
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsMainGroup1());
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsMain2());
			// All combos are cleared first so repeated loads do not duplicate entries; both bar
			// combos get the same section list, and both hook combos the same connection list.
			comboBox1.Items.Clear();
			comboBox2.Items.Clear();
			comboBox4.Items.Clear();
			comboBox5.Items.Clear();
			comboBox7.Items.Clear();
			comboBox8.Items.Clear();
			comboBox4.Enabled = materialEditable;
			comboBox5.Enabled = materialEditable;
			comboBox4.BackColor = SystemColors.Window;
			comboBox5.BackColor = SystemColors.Window;
			ReadOnlyCollection<BarItem> sections = designData.Results.GetSections();
			comboBox2.FillBars(sections);
			comboBox7.FillBars(sections);
			ReadOnlyCollection<HookItem> items = designData.Results.GetConnections();
			comboBox1.FillHooks(items);
			comboBox8.FillHooks(items);
		}

		private void SetPictures()
		{
			pictureBox1.BackgroundImage = imageList1.Images[0];
			pictureBox2.BackgroundImage = imageList1.Images[1];
		}

		/// <summary>
		/// Refills materialCombo from the bar chosen in barCombo, writes the bar's diameter to
		/// binder cell index (0 bottom, 2 top), then reselects the stored material or falls back to
		/// the first entry. When the results hold no sections, the diameter written is 0.0 and the
		/// material combo stays empty.
		/// </summary>
		private void UpdateMaterialCombo(BarComboBox barCombo, BarComboBox materialCombo, MaterialItem material, int index)
		{
			BarItem barItem = barCombo.GetSelectedItem() as BarItem;
			materialCombo.Items.Clear();
			if (barItem != null)
			{
				double diameter = 0.0;
				if (designData.Results.SectionCount() > 0)
				{
					diameter = barItem.GetDiameter();
					materialCombo.FillMaterials(barItem.GetMaterials());
				}
				binder.SetValue(index, diameter);
				if (material != null && materialCombo.Items.Count > 0)
				{
					materialCombo.SelectItem(material);
				}
				// Fallback for when the stored material is null or SelectItem left nothing
				// selected.
				if (materialCombo.GetSelectedItem() == null && materialCombo.Items.Count > 0)
				{
					materialCombo.SelectedIndex = 0;
				}
			}
		}

		private void Binder_CellValueChanged(object sender, int index, string text)
		{
			((BeamReinforcementExtension)base.ThisExtension).GetBarsAddControl();
			// Any cell outside 4 to 8 clears the flag.
			lengthEdited = false;
			switch (index)
			{
			case 4:
			case 5:
			case 6:
			case 7:
			case 8:
				lengthEdited = true;
				break;
			}
		}

		/// <summary>
		/// A finished edit of a length cell whose value changed asks the layout host to select
		/// region 3. The flag is cleared in every case, so a later edit with no value change does
		/// not trigger it.
		/// </summary>
		private void Binder_CellEdited(object sender, int index)
		{
			switch (index)
			{
			case 4:
			case 5:
			case 6:
			case 7:
			case 8:
				if (lengthEdited)
				{
					((BeamReinforcementExtension)base.ThisExtension).GetLayoutHost().SelectRegion(3);
				}
				break;
			}
			lengthEdited = false;
		}

		private void comboBox1_SelectedIndexChanged(object sender, EventArgs e)
		{
			// A negative index means nothing is selected, for example after Items.Clear; the
			// stored item is then kept.
			if (comboBox1.SelectedIndex >= 0)
			{
				bottomHook = comboBox1.GetSelectedItem() as HookItem;
			}
		}

		private void comboBox8_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (comboBox8.SelectedIndex >= 0)
			{
				topHook = comboBox8.GetSelectedItem() as HookItem;
			}
		}

		private void comboBox2_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (comboBox2.SelectedIndex >= 0)
			{
				bottomBar = comboBox2.GetSelectedItem() as BarItem;
				// Passes the stored material so that it is reselected if SelectItem finds it among
				// the new bar's materials.
				UpdateMaterialCombo(comboBox2, comboBox4, bottomMaterial, 0);
			}
		}

		private void comboBox7_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (comboBox7.SelectedIndex >= 0)
			{
				topBar = comboBox7.GetSelectedItem() as BarItem;
				UpdateMaterialCombo(comboBox7, comboBox5, topMaterial, 2);
			}
		}

		private void comboBox4_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (comboBox4.SelectedIndex >= 0)
			{
				bottomMaterial = comboBox4.GetSelectedItem() as MaterialItem;
			}
		}

		private void comboBox5_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (comboBox5.SelectedIndex >= 0)
			{
				topMaterial = comboBox5.GetSelectedItem() as MaterialItem;
			}
		}

		private void numericUpDown1_ValueChanged(object sender, EventArgs e)
		{
			// Ignored during loading; after that, each change makes the BarsAddControl normalise
			// its span values.
			if (isLoaded)
			{
				BarsAddControl barsAddControl = ((BeamReinforcementExtension)base.ThisExtension).GetBarsAddControl();
				barsAddControl.NormalizeSpanValues();
			}
		}

		private void numericUpDown2_ValueChanged(object sender, EventArgs e)
		{
			// Ignored during loading; after that, each change refreshes the increments on the bars
			// page.
			if (isLoaded)
			{
				BarsAddUserControl barsAddUserControl = ((BeamReinforcementExtension)base.ThisExtension).GetBarsControl();
				barsAddUserControl.RefreshIncrements();
			}
		}

		private void chkDivision_CheckedChanged(object sender, EventArgs e)
		{
			edSupLen.Enabled = chkDivision.Checked;
			// Set on every call, replacing the NothingDo action from InitializeComponent with
			// RestoreCorrect.
			edSupLen.OnDisableAction = EditBox.EOnDisable.RestoreCorrect;
			if (chkDivision.Checked)
			{
				label13.ForeColor = SystemColors.ControlText;
				label27.ForeColor = SystemColors.ControlText;
				// CheckAllSpans runs only when division is switched on after loading.
				if (isLoaded)
				{
					extension.GetBarsControl().CheckAllSpans();
				}
			}
			else
			{
				label13.ForeColor = SystemColors.ControlDark;
				label27.ForeColor = SystemColors.ControlDark;
			}
			// Each toggle after loading selects region 3 of the layout host, the same as a
			// finished length edit.
			if (isLoaded)
			{
				((BeamReinforcementExtension)base.ThisExtension).GetLayoutHost().SelectRegion(3);
			}
		}
	}
}
