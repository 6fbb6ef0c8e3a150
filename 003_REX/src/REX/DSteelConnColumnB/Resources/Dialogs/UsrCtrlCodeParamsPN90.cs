/*
 * Shows and edits the PN90 parameters of the column base: whether the column end is milled or not,
 * and the calculation model. SetDialog loads the radio buttons from the shared Data object, and
 * SetData writes the user's choices back. The calculation-model group is shown, and read back,
 * only when the global column base type is 0. SetLayout does nothing for this code.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ColumnBaseJoint;
using REX.Common;

namespace REX.DSteelConnColumnB.Resources.Dialogs
{
	public class UsrCtrlCodeParamsPN90 : REXExtensionControl
	{
		private Data ThisData;

		private IContainer components;

		private GroupBox ModelCalcGroupBox;

		private RadioButton PlasticRadioButton;

		private RadioButton ElasticRadioButton;

		private GroupBox columnEndGroupBox;

		private RadioButton frezRadioButton;

		private RadioButton noFrezRadioButton;

		public UsrCtrlCodeParamsPN90(REXExtension Ext)
			: base(Ext)
		{
			InitializeComponent();
			ThisData = ((ColumnBaseExtension)Ext).ThisData;
		}

		/// <summary>
		/// The direct cast throws InvalidCastException if the extension is not a
		/// ColumnBaseExtension.
		/// </summary>
		internal ColumnBaseExtension GetExtensionAccessor()
		{
			return (ColumnBaseExtension)ThisExtension;
		}

		public void SetLayout()
		{
		}

		public void SetDialog()
		{
			switch (ThisData.PN90Params.columnEndType)
			{
			case Data.ParamsPN90.ColumnEndTypes.noFrez:
				noFrezRadioButton.Checked = true;
				frezRadioButton.Checked = false;
				break;
			case Data.ParamsPN90.ColumnEndTypes.frez:
				noFrezRadioButton.Checked = false;
				frezRadioButton.Checked = true;
				break;
			}
			// For any other base type the model group is hidden, and calcModel keeps its stored
			// value.
			if ((int)ThisData.Global.columnBaseType == 0)
			{
				ModelCalcGroupBox.Visible = true;
				switch (ThisData.PN90Params.calcModel)
				{
				case Data.ParamsPN90.CalcModels.elastic:
					ElasticRadioButton.Checked = true;
					PlasticRadioButton.Checked = false;
					break;
				case Data.ParamsPN90.CalcModels.plastic:
					ElasticRadioButton.Checked = false;
					PlasticRadioButton.Checked = true;
					break;
				}
			}
			else
			{
				ModelCalcGroupBox.Visible = false;
			}
		}

		public void SetData()
		{
			if (noFrezRadioButton.Checked)
			{
				ThisData.PN90Params.columnEndType = Data.ParamsPN90.ColumnEndTypes.noFrez;
			}
			else if (frezRadioButton.Checked)
			{
				ThisData.PN90Params.columnEndType = Data.ParamsPN90.ColumnEndTypes.frez;
			}
			// After writing, the column end radios are reset from the stored value. When that
			// value is noFrez or frez, exactly one of them ends up checked, even if neither was
			// checked before.
			switch (ThisData.PN90Params.columnEndType)
			{
			case Data.ParamsPN90.ColumnEndTypes.noFrez:
				noFrezRadioButton.Checked = true;
				frezRadioButton.Checked = false;
				break;
			case Data.ParamsPN90.ColumnEndTypes.frez:
				noFrezRadioButton.Checked = false;
				frezRadioButton.Checked = true;
				break;
			}
			// This uses the same check as SetDialog, so a hidden model group never overwrites
			// calcModel.
			if ((int)ThisData.Global.columnBaseType == 0)
			{
				if (ElasticRadioButton.Checked)
				{
					ThisData.PN90Params.calcModel = Data.ParamsPN90.CalcModels.elastic;
				}
				else if (PlasticRadioButton.Checked)
				{
					ThisData.PN90Params.calcModel = Data.ParamsPN90.CalcModels.plastic;
				}
			}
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
			ComponentResourceManager resources = new ComponentResourceManager(typeof(UsrCtrlCodeParamsPN90));
			ModelCalcGroupBox = new GroupBox();
			PlasticRadioButton = new RadioButton();
			ElasticRadioButton = new RadioButton();
			columnEndGroupBox = new GroupBox();
			frezRadioButton = new RadioButton();
			noFrezRadioButton = new RadioButton();
			ModelCalcGroupBox.SuspendLayout();
			columnEndGroupBox.SuspendLayout();
			base.SuspendLayout();
			ModelCalcGroupBox.Controls.Add(PlasticRadioButton);
			ModelCalcGroupBox.Controls.Add(ElasticRadioButton);
			resources.ApplyResources(ModelCalcGroupBox, "ModelCalcGroupBox");
			ModelCalcGroupBox.Name = "ModelCalcGroupBox";
			ModelCalcGroupBox.TabStop = false;
			resources.ApplyResources(PlasticRadioButton, "PlasticRadioButton");
			PlasticRadioButton.Name = "PlasticRadioButton";
			PlasticRadioButton.TabStop = true;
			PlasticRadioButton.UseVisualStyleBackColor = true;
			resources.ApplyResources(ElasticRadioButton, "ElasticRadioButton");
			ElasticRadioButton.Name = "ElasticRadioButton";
			ElasticRadioButton.TabStop = true;
			ElasticRadioButton.UseVisualStyleBackColor = true;
			columnEndGroupBox.Controls.Add(frezRadioButton);
			columnEndGroupBox.Controls.Add(noFrezRadioButton);
			resources.ApplyResources(columnEndGroupBox, "columnEndGroupBox");
			columnEndGroupBox.Name = "columnEndGroupBox";
			columnEndGroupBox.TabStop = false;
			resources.ApplyResources(frezRadioButton, "frezRadioButton");
			frezRadioButton.Name = "frezRadioButton";
			frezRadioButton.TabStop = true;
			frezRadioButton.UseVisualStyleBackColor = true;
			resources.ApplyResources(noFrezRadioButton, "noFrezRadioButton");
			noFrezRadioButton.Name = "noFrezRadioButton";
			noFrezRadioButton.TabStop = true;
			noFrezRadioButton.UseVisualStyleBackColor = true;
			resources.ApplyResources(this, "$this");
			base.AutoScaleMode = AutoScaleMode.Font;
			base.Controls.Add(columnEndGroupBox);
			base.Controls.Add(ModelCalcGroupBox);
			base.Name = "UsrCtrlCodeParamsPN90";
			ModelCalcGroupBox.ResumeLayout(false);
			ModelCalcGroupBox.PerformLayout();
			columnEndGroupBox.ResumeLayout(false);
			columnEndGroupBox.PerformLayout();
			base.ResumeLayout(false);
		}
	}
}
