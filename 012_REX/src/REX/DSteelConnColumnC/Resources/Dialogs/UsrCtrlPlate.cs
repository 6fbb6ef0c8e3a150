/*
 * Shared numeric constants: pi, a small tolerance (1E-05), and degree–radian conversion factors.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Common;
using REX.Common.Engine.Controls;
using SteelColumnConnections;

namespace REX.DSteelConnColumnC.Resources.Dialogs
{
	public class UsrCtrlPlate : REXExtensionControl
	{
		/// <summary>
		/// Null until SetDialog runs; SetData then writes into this same object.
		/// </summary>
		private ConnectionModel.ConnectionData connectionData;

		private REXDFM dfm;

		private IContainer components;

		private REXPictureBox pbm_Picture;

		private GroupBox gbm_PlateParam;

		private REXIndexLabel nbdm_LP_Index;

		private ComboBox cbm_MatMembers;

		private REXEditBox nbdm_TP_Thick;

		private REXEditBox nbdm_BP_Thick;

		private REXEditBox nbdm_LP_Thick;

		private Label lbm_Material;

		private Label lbm_Thick;

		private Label lbm_Width;

		private Label lbm_Length;

		private REXIndexLabel nbdm_TP_Index;

		private REXIndexLabel nbdm_BP_Index;

		private GroupBox gbm_CalcModel;

		private RadioButton rbm_Plastic;

		private RadioButton rbm_Elastic;

		public UsrCtrlPlate(REXExtension Ext)
			: base(Ext)
		{
			InitializeComponent();
			REXUnits.EnumUnits enumUnits = REXUnits.EnumUnits.Dimensions_ConnectionDim;
			dfm = ((SteelConnectionExtension)ThisExtension).DFM;
			dfm.AddUnitObject((IUnitObject)nbdm_LP_Thick, enumUnits, 1);
			dfm.AddUnitObject((IUnitObject)nbdm_BP_Thick, enumUnits, 1);
			dfm.AddUnitObject((IUnitObject)nbdm_TP_Thick, enumUnits, 1);
			// Sets a base minimum of 1E-12 for each thickness, a positive floor just above zero.
			dfm.SetBaseMinValue((IUnitObject)nbdm_LP_Thick, true, 1E-12);
			dfm.SetBaseMinValue((IUnitObject)nbdm_BP_Thick, true, 1E-12);
			dfm.SetBaseMinValue((IUnitObject)nbdm_TP_Thick, true, 1E-12);
		}

		public void SetLayout()
		{
			LayoutHelper.Instance.ApplyLayout((SteelConnectionExtension)ThisExtension, this);
		}

		public void SetDialog()
		{
			connectionData = ((SteelConnectionExtension)ThisExtension).GetConnectionData();
			dfm.SetDataBase((IUnitObject)nbdm_LP_Thick, connectionData.cPlateData.LpThickness);
			dfm.SetDataBase((IUnitObject)nbdm_BP_Thick, connectionData.cPlateData.BpThickness);
			dfm.SetDataBase((IUnitObject)nbdm_TP_Thick, connectionData.cPlateData.TpThickness);
			// Clearing before AddRange keeps repeated SetDialog calls from duplicating the
			// material names.
			cbm_MatMembers.Items.Clear();
			cbm_MatMembers.Items.AddRange(connectionData.Steels.Names);
			cbm_MatMembers.SelectedItem = connectionData.cPlateData.Material;
			// Only these two model types check a button; any other value leaves both buttons as
			// they were.
			if (connectionData.cCalcModel.eCalcModel == ConnectionModel.ConnectionData.CalcModelSettings.CalcModelType.Plastic)
			{
				rbm_Plastic.Checked = true;
			}
			if (connectionData.cCalcModel.eCalcModel == ConnectionModel.ConnectionData.CalcModelSettings.CalcModelType.Elastic)
			{
				rbm_Elastic.Checked = true;
			}
			SetProperPicture();
		}

		public void SetData()
		{
			// Reads base values back from the same DFM the constructor registered the boxes with.
			REXDFM dFM = ((SteelConnectionExtension)ThisExtension).DFM;
			connectionData.cPlateData.LpThickness = dFM.GetDataBase((IUnitObject)nbdm_LP_Thick);
			connectionData.cPlateData.BpThickness = dFM.GetDataBase((IUnitObject)nbdm_BP_Thick);
			connectionData.cPlateData.TpThickness = dFM.GetDataBase((IUnitObject)nbdm_TP_Thick);
			// When nothing is selected, the stored material is left unchanged rather than
			// overwritten.
			if (cbm_MatMembers.SelectedIndex > -1)
			{
				connectionData.cPlateData.Material = cbm_MatMembers.Text;
			}
			// Any state other than Plastic checked, including neither button checked, is stored as
			// Elastic.
			if (rbm_Plastic.Checked)
			{
				connectionData.cCalcModel.eCalcModel = ConnectionModel.ConnectionData.CalcModelSettings.CalcModelType.Plastic;
			}
			else
			{
				connectionData.cCalcModel.eCalcModel = ConnectionModel.ConnectionData.CalcModelSettings.CalcModelType.Elastic;
			}
		}

		private void rbm_Plastic_CheckedChanged(object sender, EventArgs e)
		{
			connectionData.cCalcModel.eCalcModel = ConnectionModel.ConnectionData.CalcModelSettings.CalcModelType.Plastic;
		}

		private void rbm_Elastic_CheckedChanged(object sender, EventArgs e)
		{
			connectionData.cCalcModel.eCalcModel = ConnectionModel.ConnectionData.CalcModelSettings.CalcModelType.Elastic;
		}

		public void SetProperPicture()
		{
			// A foot type outside these three cases keeps the current image, which
			// InitializeComponent sets to the rectangular plate picture.
			switch (connectionData.Foot.Type)
			{
			case ConnectionModel.ConnectionData.FootTypes.FootType.None:
				pbm_Picture.Image = REX.DSteelConnColumnC.Properties.Resources.PlateFootRectBitmap();
				break;
			case ConnectionModel.ConnectionData.FootTypes.FootType.Stepped:
				pbm_Picture.Image = REX.DSteelConnColumnC.Properties.Resources.PlateFootSteppedBitmap();
				break;
			case ConnectionModel.ConnectionData.FootTypes.FootType.Welded:
				pbm_Picture.Image = REX.DSteelConnColumnC.Properties.Resources.PlateFootSlopedBitmap();
				break;
			}
		}

		protected override void Dispose(bool disposing)
		{
			// Releases the designer container only on an explicit Dispose, not from a finalizer,
			// then lets the base control clean up.
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Creates the child controls and places the edit boxes, labels and combo in the plate
		/// group and both radio buttons in the calc-model group. Positions and texts come from the
		/// resource file.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(UsrCtrlPlate));
			pbm_Picture = new REXPictureBox();
			gbm_PlateParam = new GroupBox();
			nbdm_TP_Index = new REXIndexLabel();
			nbdm_BP_Index = new REXIndexLabel();
			nbdm_LP_Index = new REXIndexLabel();
			cbm_MatMembers = new ComboBox();
			nbdm_TP_Thick = new REXEditBox();
			nbdm_BP_Thick = new REXEditBox();
			nbdm_LP_Thick = new REXEditBox();
			lbm_Material = new Label();
			lbm_Thick = new Label();
			lbm_Width = new Label();
			lbm_Length = new Label();
			gbm_CalcModel = new GroupBox();
			rbm_Plastic = new RadioButton();
			rbm_Elastic = new RadioButton();
			((ISupportInitialize)pbm_Picture).BeginInit();
			gbm_PlateParam.SuspendLayout();
			gbm_CalcModel.SuspendLayout();
			SuspendLayout();
			pbm_Picture.BackColor = Color.White;
			pbm_Picture.BorderStyle = BorderStyle.FixedSingle;
			pbm_Picture.Image = REX.DSteelConnColumnC.Properties.Resources.PlateFootRectBitmap();
			resources.ApplyResources(pbm_Picture, "pictureBox");
			pbm_Picture.Name = "pictureBox";
			pbm_Picture.TabStop = false;
			gbm_PlateParam.Controls.Add(nbdm_TP_Index);
			gbm_PlateParam.Controls.Add(nbdm_BP_Index);
			gbm_PlateParam.Controls.Add(nbdm_LP_Index);
			gbm_PlateParam.Controls.Add(cbm_MatMembers);
			gbm_PlateParam.Controls.Add(nbdm_TP_Thick);
			gbm_PlateParam.Controls.Add(nbdm_BP_Thick);
			gbm_PlateParam.Controls.Add(nbdm_LP_Thick);
			gbm_PlateParam.Controls.Add(lbm_Material);
			gbm_PlateParam.Controls.Add(lbm_Thick);
			gbm_PlateParam.Controls.Add(lbm_Width);
			gbm_PlateParam.Controls.Add(lbm_Length);
			gbm_PlateParam.ForeColor = SystemColors.ControlText;
			resources.ApplyResources(gbm_PlateParam, "PlateGroupBox");
			gbm_PlateParam.Name = "PlateGroupBox";
			gbm_PlateParam.TabStop = false;
			nbdm_TP_Index.IndexCoeff = 0.9;
			nbdm_TP_Index.LeftAlign = false;
			resources.ApplyResources(nbdm_TP_Index, "tpIndexLabel");
			nbdm_TP_Index.Name = "tpIndexLabel";
			nbdm_BP_Index.IndexCoeff = 0.9;
			nbdm_BP_Index.LeftAlign = false;
			resources.ApplyResources(nbdm_BP_Index, "bpIndexLabel");
			nbdm_BP_Index.Name = "bpIndexLabel";
			nbdm_LP_Index.IndexCoeff = 0.9;
			nbdm_LP_Index.LeftAlign = false;
			resources.ApplyResources(nbdm_LP_Index, "lpIndexLabel");
			nbdm_LP_Index.Name = "lpIndexLabel";
			cbm_MatMembers.FormattingEnabled = true;
			resources.ApplyResources(cbm_MatMembers, "MaterialComboBox");
			cbm_MatMembers.Name = "MaterialComboBox";
			nbdm_TP_Thick.BackColor = SystemColors.Window;
			nbdm_TP_Thick.ColorBackgroundDisabled = SystemColors.Control;
			nbdm_TP_Thick.Complex = false;
			nbdm_TP_Thick.ComplexSpaceSeparator = false;
			nbdm_TP_Thick.ComplexUnitOnEnd = false;
			nbdm_TP_Thick.CorrectValue = "";
			nbdm_TP_Thick.DataType = (EControlType)3;
			nbdm_TP_Thick.Epsilon = 0.0;
			nbdm_TP_Thick.InvalidCharacters = "";
			resources.ApplyResources(nbdm_TP_Thick, "tpEditBox");
			nbdm_TP_Thick.MaxTokens = 0;
			nbdm_TP_Thick.MinTokens = 0;
			nbdm_TP_Thick.Name = "tpEditBox";
			nbdm_TP_Thick.OnDisableAction = (EOnDisable)0;
			nbdm_TP_Thick.OriginalTextOnEnter = true;
			nbdm_TP_Thick.RangeMax = 0.0;
			nbdm_TP_Thick.RangeMin = 0.0;
			nbdm_TP_Thick.RememberCorrect = true;
			nbdm_TP_Thick.RoundingFractional = (EFractialRound)0;
			nbdm_TP_Thick.RoundingIncrement = 1E-08;
			nbdm_TP_Thick.Separator = ".";
			nbdm_BP_Thick.BackColor = SystemColors.Window;
			nbdm_BP_Thick.ColorBackgroundDisabled = SystemColors.Control;
			nbdm_BP_Thick.Complex = false;
			nbdm_BP_Thick.ComplexSpaceSeparator = false;
			nbdm_BP_Thick.ComplexUnitOnEnd = false;
			nbdm_BP_Thick.CorrectValue = "";
			nbdm_BP_Thick.DataType = (EControlType)3;
			nbdm_BP_Thick.Epsilon = 0.0;
			nbdm_BP_Thick.InvalidCharacters = "";
			resources.ApplyResources(nbdm_BP_Thick, "bpEditBox");
			nbdm_BP_Thick.MaxTokens = 0;
			nbdm_BP_Thick.MinTokens = 0;
			nbdm_BP_Thick.Name = "bpEditBox";
			nbdm_BP_Thick.OnDisableAction = (EOnDisable)0;
			nbdm_BP_Thick.OriginalTextOnEnter = true;
			nbdm_BP_Thick.RangeMax = 0.0;
			nbdm_BP_Thick.RangeMin = 0.0;
			nbdm_BP_Thick.RememberCorrect = true;
			nbdm_BP_Thick.RoundingFractional = (EFractialRound)0;
			nbdm_BP_Thick.RoundingIncrement = 1E-08;
			nbdm_BP_Thick.Separator = ".";
			nbdm_LP_Thick.BackColor = SystemColors.Window;
			nbdm_LP_Thick.ColorBackgroundDisabled = SystemColors.Control;
			nbdm_LP_Thick.Complex = false;
			nbdm_LP_Thick.ComplexSpaceSeparator = false;
			nbdm_LP_Thick.ComplexUnitOnEnd = false;
			nbdm_LP_Thick.CorrectValue = "";
			nbdm_LP_Thick.DataType = (EControlType)3;
			nbdm_LP_Thick.Epsilon = 0.0;
			nbdm_LP_Thick.InvalidCharacters = "";
			resources.ApplyResources(nbdm_LP_Thick, "lpEditBox");
			nbdm_LP_Thick.MaxTokens = 0;
			nbdm_LP_Thick.MinTokens = 0;
			nbdm_LP_Thick.Name = "lpEditBox";
			nbdm_LP_Thick.OnDisableAction = (EOnDisable)0;
			nbdm_LP_Thick.OriginalTextOnEnter = true;
			nbdm_LP_Thick.RangeMax = 0.0;
			nbdm_LP_Thick.RangeMin = 0.0;
			nbdm_LP_Thick.RememberCorrect = true;
			nbdm_LP_Thick.RoundingFractional = (EFractialRound)0;
			nbdm_LP_Thick.RoundingIncrement = 1E-08;
			nbdm_LP_Thick.Separator = ".";
			resources.ApplyResources(lbm_Material, "MaterialLabel");
			lbm_Material.Name = "MaterialLabel";
			resources.ApplyResources(lbm_Thick, "ThickLabel");
			lbm_Thick.Name = "ThickLabel";
			resources.ApplyResources(lbm_Width, "WidthLabel");
			lbm_Width.Name = "WidthLabel";
			resources.ApplyResources(lbm_Length, "LengthLabel");
			lbm_Length.Name = "LengthLabel";
			gbm_CalcModel.Controls.Add(rbm_Plastic);
			gbm_CalcModel.Controls.Add(rbm_Elastic);
			gbm_CalcModel.ForeColor = SystemColors.ControlText;
			resources.ApplyResources(gbm_CalcModel, "CalcModelGroupBox");
			gbm_CalcModel.Name = "CalcModelGroupBox";
			gbm_CalcModel.TabStop = false;
			resources.ApplyResources(rbm_Plastic, "PlasticRadioButton");
			rbm_Plastic.Name = "PlasticRadioButton";
			rbm_Plastic.TabStop = true;
			rbm_Plastic.UseVisualStyleBackColor = true;
			resources.ApplyResources(rbm_Elastic, "ElasticRadioButton");
			rbm_Elastic.Name = "ElasticRadioButton";
			rbm_Elastic.TabStop = true;
			rbm_Elastic.UseVisualStyleBackColor = true;
			resources.ApplyResources(this, "$this");
			AutoScaleMode = AutoScaleMode.Font;
			Controls.Add(gbm_CalcModel);
			Controls.Add(gbm_PlateParam);
			Controls.Add(pbm_Picture);
			Name = "UsrCtrlPlate";
			((ISupportInitialize)pbm_Picture).EndInit();
			gbm_PlateParam.ResumeLayout(false);
			gbm_PlateParam.PerformLayout();
			gbm_CalcModel.ResumeLayout(false);
			gbm_CalcModel.PerformLayout();
			ResumeLayout(false);
		}
	}
}
