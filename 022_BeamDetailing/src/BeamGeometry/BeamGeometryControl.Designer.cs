namespace BeamGeometry
{
	partial class BeamGeometryControl
	{
		/// <summary>
		/// Vyžaduje se proměnná návrháře.
		/// </summary>
		private System.ComponentModel.IContainer components;

		/// <summary>
		/// Uvolněte všechny používané prostředky.
		/// </summary>
		/// <param name="disposing">true, když by se měl spravovaný prostředek odstranit; jinak false.</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (this.components != null))
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Kód vygenerovaný pomocí Návrháře komponent

		/// <summary>
		/// Metoda vyžadovaná pro Návrháře - neupravovat
		/// obsah této metody v editoru kódu.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources =
				new System.ComponentModel.ComponentResourceManager(typeof(BeamGeometryControl));
			this.pictureBox3 = new Autodesk.REX.Controls.REXPictureBox();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.rilHs = new REX.Common.Engine.Controls.REXIndexLabel();
			this.edHs = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edLb = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edH = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edB = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edSpanCount = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.label22 = new System.Windows.Forms.Label();
			this.label20 = new System.Windows.Forms.Label();
			this.label18 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.edE1 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edE0 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edLevel = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edCount = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.label23 = new System.Windows.Forms.Label();
			this.label16 = new System.Windows.Forms.Label();
			this.label14 = new System.Windows.Forms.Label();
			this.label13 = new System.Windows.Forms.Label();
			this.label12 = new System.Windows.Forms.Label();
			this.label10 = new System.Windows.Forms.Label();
			this.label9 = new System.Windows.Forms.Label();
			this.label8 = new System.Windows.Forms.Label();
			this.label21 = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.edType = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edFamily = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.chkContentGenerator = new System.Windows.Forms.CheckBox();
			this.chkSaveDataOnly = new System.Windows.Forms.CheckBox();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).BeginInit();
			this.groupBox2.SuspendLayout();
			this.groupBox3.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// pictureBox3
			// 
			this.pictureBox3.BackColor = System.Drawing.Color.White;
			resources.ApplyResources(this.pictureBox3, "pictureBox3");
			this.pictureBox3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.pictureBox3.Name = "pictureBox3";
			this.pictureBox3.TabStop = false;
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.rilHs);
			this.groupBox2.Controls.Add(this.edHs);
			this.groupBox2.Controls.Add(this.edLb);
			this.groupBox2.Controls.Add(this.edH);
			this.groupBox2.Controls.Add(this.edB);
			this.groupBox2.Controls.Add(this.edSpanCount);
			this.groupBox2.Controls.Add(this.label22);
			this.groupBox2.Controls.Add(this.label20);
			this.groupBox2.Controls.Add(this.label18);
			this.groupBox2.Controls.Add(this.label5);
			this.groupBox2.Controls.Add(this.label4);
			this.groupBox2.Controls.Add(this.label3);
			resources.ApplyResources(this.groupBox2, "groupBox2");
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.TabStop = false;
			// 
			// rilHs
			// 
			resources.ApplyResources(this.rilHs, "rilHs");
			this.rilHs.IndexCoeff = 0.9D;
			this.rilHs.LeftAlign = false;
			this.rilHs.Name = "rilHs";
			// 
			// edHs
			// 
			this.edHs.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edHs.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edHs.CorrectValue = "";
			this.edHs.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Numeric;
			this.edHs.Epsilon = 0;
			this.edHs.InvalidCharacters = @"";
			resources.ApplyResources(this.edHs, "edHs");
			this.edHs.Name = "edHs";
			this.edHs.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.BackToCorrect;
			this.edHs.RangeMax = 0;
			this.edHs.RangeMin = 0;
			this.edHs.RememberCorrect = false;
			this.edHs.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.edHs.RoundingIncrement = 0.01D;
			this.edHs.Separator = ".";
			this.edHs.Tag = "UC_SectionDim";
			// 
			// edLb
			// 
			this.edLb.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edLb.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edLb.CorrectValue = "";
			this.edLb.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Numeric;
			this.edLb.Epsilon = 0;
			this.edLb.InvalidCharacters = @"";
			resources.ApplyResources(this.edLb, "edLb");
			this.edLb.Name = "edLb";
			this.edLb.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.BackToCorrect;
			this.edLb.RangeMax = 0;
			this.edLb.RangeMin = 0;
			this.edLb.RememberCorrect = false;
			this.edLb.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.edLb.RoundingIncrement = 0.01D;
			this.edLb.Separator = ".";
			this.edLb.Tag = "UC_StructureDim";
			// 
			// edH
			// 
			this.edH.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edH.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edH.CorrectValue = "";
			this.edH.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Numeric;
			this.edH.Epsilon = 0;
			this.edH.InvalidCharacters = @"";
			resources.ApplyResources(this.edH, "edH");
			this.edH.Name = "edH";
			this.edH.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.BackToCorrect;
			this.edH.RangeMax = 0;
			this.edH.RangeMin = 0;
			this.edH.RememberCorrect = false;
			this.edH.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.edH.RoundingIncrement = 0.01D;
			this.edH.Separator = ".";
			this.edH.Tag = "UC_SectionDim";
			// 
			// edB
			// 
			this.edB.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edB.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edB.CorrectValue = "";
			this.edB.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Numeric;
			this.edB.Epsilon = 0;
			this.edB.InvalidCharacters = @"";
			resources.ApplyResources(this.edB, "edB");
			this.edB.Name = "edB";
			this.edB.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.BackToCorrect;
			this.edB.RangeMax = 0;
			this.edB.RangeMin = 0;
			this.edB.RememberCorrect = false;
			this.edB.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.edB.RoundingIncrement = 0.01D;
			this.edB.Separator = ".";
			this.edB.Tag = "UC_SectionDim";
			// 
			// edSpanCount
			// 
			this.edSpanCount.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edSpanCount.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edSpanCount.CorrectValue = "";
			this.edSpanCount.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Numeric;
			this.edSpanCount.Epsilon = 0;
			this.edSpanCount.InvalidCharacters = @"";
			resources.ApplyResources(this.edSpanCount, "edSpanCount");
			this.edSpanCount.Name = "edSpanCount";
			this.edSpanCount.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.BackToCorrect;
			this.edSpanCount.RangeMax = 0;
			this.edSpanCount.RangeMin = 0;
			this.edSpanCount.RememberCorrect = false;
			this.edSpanCount.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.edSpanCount.RoundingIncrement = 1D;
			this.edSpanCount.Separator = ".";
			this.edSpanCount.Tag = "UC_Number";
			// 
			// label22
			// 
			resources.ApplyResources(this.label22, "label22");
			this.label22.Name = "label22";
			// 
			// label20
			// 
			resources.ApplyResources(this.label20, "label20");
			this.label20.Name = "label20";
			// 
			// label18
			// 
			resources.ApplyResources(this.label18, "label18");
			this.label18.Name = "label18";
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
			// label3
			// 
			resources.ApplyResources(this.label3, "label3");
			this.label3.Name = "label3";
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.edE1);
			this.groupBox3.Controls.Add(this.edE0);
			this.groupBox3.Controls.Add(this.edLevel);
			this.groupBox3.Controls.Add(this.edCount);
			this.groupBox3.Controls.Add(this.label23);
			this.groupBox3.Controls.Add(this.label16);
			this.groupBox3.Controls.Add(this.label14);
			this.groupBox3.Controls.Add(this.label13);
			this.groupBox3.Controls.Add(this.label12);
			this.groupBox3.Controls.Add(this.label10);
			this.groupBox3.Controls.Add(this.label9);
			this.groupBox3.Controls.Add(this.label8);
			this.groupBox3.Controls.Add(this.label21);
			this.groupBox3.Controls.Add(this.label7);
			resources.ApplyResources(this.groupBox3, "groupBox3");
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.TabStop = false;
			// 
			// edE1
			// 
			this.edE1.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edE1.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edE1.CorrectValue = "";
			this.edE1.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Numeric;
			this.edE1.Epsilon = 0;
			this.edE1.InvalidCharacters = @"";
			resources.ApplyResources(this.edE1, "edE1");
			this.edE1.Name = "edE1";
			this.edE1.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.BackToCorrect;
			this.edE1.RangeMax = 0;
			this.edE1.RangeMin = 0;
			this.edE1.RememberCorrect = false;
			this.edE1.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.edE1.RoundingIncrement = 0.01D;
			this.edE1.Separator = ".";
			this.edE1.Tag = "UC_StructureDim";
			// 
			// edE0
			// 
			this.edE0.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edE0.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edE0.CorrectValue = "";
			this.edE0.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Numeric;
			this.edE0.Epsilon = 0;
			this.edE0.InvalidCharacters = @"";
			resources.ApplyResources(this.edE0, "edE0");
			this.edE0.Name = "edE0";
			this.edE0.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.BackToCorrect;
			this.edE0.RangeMax = 0;
			this.edE0.RangeMin = 0;
			this.edE0.RememberCorrect = false;
			this.edE0.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.edE0.RoundingIncrement = 0.01D;
			this.edE0.Separator = ".";
			this.edE0.Tag = "UC_StructureDim";
			// 
			// edLevel
			// 
			this.edLevel.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edLevel.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edLevel.CorrectValue = "";
			this.edLevel.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.SketchyString;
			this.edLevel.Epsilon = 0;
			this.edLevel.InvalidCharacters = @"";
			resources.ApplyResources(this.edLevel, "edLevel");
			this.edLevel.Name = "edLevel";
			this.edLevel.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.BackToCorrect;
			this.edLevel.RangeMax = 0;
			this.edLevel.RangeMin = 0;
			this.edLevel.RememberCorrect = false;
			this.edLevel.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.edLevel.RoundingIncrement = 0.01D;
			this.edLevel.Separator = ".";
			this.edLevel.Tag = "UC_Text";
			// 
			// edCount
			// 
			this.edCount.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edCount.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edCount.CorrectValue = "";
			this.edCount.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Numeric;
			this.edCount.Epsilon = 0;
			this.edCount.InvalidCharacters = @"";
			resources.ApplyResources(this.edCount, "edCount");
			this.edCount.Name = "edCount";
			this.edCount.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.BackToCorrect;
			this.edCount.RangeMax = 0;
			this.edCount.RangeMin = 0;
			this.edCount.RememberCorrect = false;
			this.edCount.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.edCount.RoundingIncrement = 1D;
			this.edCount.Separator = ".";
			this.edCount.Tag = "UC_Number";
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
			// label14
			// 
			resources.ApplyResources(this.label14, "label14");
			this.label14.Name = "label14";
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
			// label21
			// 
			resources.ApplyResources(this.label21, "label21");
			this.label21.Name = "label21";
			// 
			// label7
			// 
			resources.ApplyResources(this.label7, "label7");
			this.label7.Name = "label7";
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.edType);
			this.groupBox1.Controls.Add(this.edFamily);
			this.groupBox1.Controls.Add(this.label2);
			this.groupBox1.Controls.Add(this.label1);
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// edType
			// 
			this.edType.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edType.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edType.CorrectValue = "";
			this.edType.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.SketchyString;
			this.edType.Epsilon = 0;
			this.edType.InvalidCharacters = @"";
			resources.ApplyResources(this.edType, "edType");
			this.edType.Name = "edType";
			this.edType.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.BackToCorrect;
			this.edType.RangeMax = 0;
			this.edType.RangeMin = 0;
			this.edType.RememberCorrect = false;
			this.edType.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.edType.RoundingIncrement = 1E-08D;
			this.edType.Separator = ".";
			this.edType.Tag = "UC_Text";
			// 
			// edFamily
			// 
			this.edFamily.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edFamily.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edFamily.CorrectValue = "";
			this.edFamily.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.SketchyString;
			this.edFamily.Epsilon = 0;
			this.edFamily.InvalidCharacters = @"";
			resources.ApplyResources(this.edFamily, "edFamily");
			this.edFamily.Name = "edFamily";
			this.edFamily.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.BackToCorrect;
			this.edFamily.RangeMax = 0;
			this.edFamily.RangeMin = 0;
			this.edFamily.RememberCorrect = false;
			this.edFamily.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.edFamily.RoundingIncrement = 1E-08D;
			this.edFamily.Separator = ".";
			this.edFamily.Tag = "UC_Text";
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			this.label1.UseWaitCursor = true;
			// 
			// chkContentGenerator
			// 
			resources.ApplyResources(this.chkContentGenerator, "chkContentGenerator");
			this.chkContentGenerator.Name = "chkContentGenerator";
			this.chkContentGenerator.UseVisualStyleBackColor = true;
			// 
			// chkSaveDataOnly
			// 
			resources.ApplyResources(this.chkSaveDataOnly, "chkSaveDataOnly");
			this.chkSaveDataOnly.Name = "chkSaveDataOnly";
			this.chkSaveDataOnly.UseVisualStyleBackColor = true;
			// 
			// UserControlGeom
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.chkSaveDataOnly);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.groupBox3);
			this.Controls.Add(this.groupBox2);
			this.Controls.Add(this.pictureBox3);
			this.Controls.Add(this.chkContentGenerator);
			this.Name = "UserControlGeom";
			((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).EndInit();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			this.groupBox3.ResumeLayout(false);
			this.groupBox3.PerformLayout();
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		#endregion

		private Autodesk.REX.Controls.REXPictureBox pictureBox3;
		private System.Windows.Forms.GroupBox groupBox2;
		private REX.Common.Engine.Controls.REXIndexLabel rilHs;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edHs;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edLb;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edH;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edB;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edSpanCount;
		private System.Windows.Forms.Label label22;
		private System.Windows.Forms.Label label20;
		private System.Windows.Forms.Label label18;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.GroupBox groupBox3;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edE1;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edE0;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edLevel;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edCount;
		private System.Windows.Forms.Label label23;
		private System.Windows.Forms.Label label16;
		private System.Windows.Forms.Label label14;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.Label label21;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.GroupBox groupBox1;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edType;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edFamily;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.CheckBox chkContentGenerator;
		private System.Windows.Forms.CheckBox chkSaveDataOnly;
		private BeamDesign.BeamDesignData beamData;
		private BeamParameters.ParameterBinder parameterBinder;
	}
}
