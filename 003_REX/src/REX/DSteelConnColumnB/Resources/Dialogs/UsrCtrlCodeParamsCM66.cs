/*
 * Shows and edits the CM66 parameters of the column base: the method for the punching coefficient,
 * and whether the steel–concrete coefficient is automatic or typed in by hand. SetDialog copies
 * values from the shared Data object into the controls, and SetData copies the user's choices
 * back. The manual coefficient box is registered with the DFM in the constructor, so its value
 * moves through DFM conversion calls in both directions. The manual radio button's handler enables
 * or disables that box.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using ColumnBaseJoint;
using REX.Common;

namespace REX.DSteelConnColumnB.Resources.Dialogs
{
	public class UsrCtrlCodeParamsCM66 : REXExtensionControl
	{
		private REXDFM DFM;

		/// <summary>
		/// Data object taken from the owning ColumnBaseExtension; SetDialog reads it and SetData
		/// writes into the same instance.
		/// </summary>
		private Data ThisData;

		private IContainer components;

		private GroupBox CoeffPunchingGroupBox;

		private GroupBox CoeffSteelContreteGoupBox;

		private RadioButton MethodBaelRadioButton;

		private RadioButton MethodLescouarchRadioButton;

		private RadioButton ManulRadioButton;

		private RadioButton AutomaticRadioButton;

		private REXEditBox ManualCoeffEditBox;

		public UsrCtrlCodeParamsCM66(REXExtension Ext)
			: base(Ext)
		{
			this.InitializeComponent();
			this.ThisData = ((ColumnBaseExtension)Ext).ThisData;
			// The unit type is passed to the DFM exactly as cast here.
			REXUnits.EnumUnits unitType = (REXUnits.EnumUnits)45;
			this.DFM = this.ThisExtension.DFM;
			// This must run after InitializeComponent, which creates the box; SetDataBase and
			// GetDataBase then work on this registered box.
			this.DFM.AddUnitObject((IUnitObject)this.ManualCoeffEditBox, unitType, 1);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(UsrCtrlCodeParamsCM66));
			this.CoeffPunchingGroupBox = new GroupBox();
			this.MethodBaelRadioButton = new RadioButton();
			this.MethodLescouarchRadioButton = new RadioButton();
			this.CoeffSteelContreteGoupBox = new GroupBox();
			this.ManulRadioButton = new RadioButton();
			this.AutomaticRadioButton = new RadioButton();
			this.ManualCoeffEditBox = new REXEditBox();
			this.CoeffPunchingGroupBox.SuspendLayout();
			this.CoeffSteelContreteGoupBox.SuspendLayout();
			this.SuspendLayout();
			this.CoeffPunchingGroupBox.Controls.Add(this.MethodBaelRadioButton);
			this.CoeffPunchingGroupBox.Controls.Add(this.MethodLescouarchRadioButton);
			componentResourceManager.ApplyResources(this.CoeffPunchingGroupBox, "CoeffPunchingGroupBox");
			this.CoeffPunchingGroupBox.Name = "CoeffPunchingGroupBox";
			this.CoeffPunchingGroupBox.TabStop = false;
			componentResourceManager.ApplyResources(this.MethodBaelRadioButton, "MethodBaelRadioButton");
			this.MethodBaelRadioButton.Name = "MethodBaelRadioButton";
			this.MethodBaelRadioButton.TabStop = true;
			this.MethodBaelRadioButton.UseVisualStyleBackColor = true;
			componentResourceManager.ApplyResources(this.MethodLescouarchRadioButton, "MethodLescouarchRadioButton");
			this.MethodLescouarchRadioButton.Name = "MethodLescouarchRadioButton";
			this.MethodLescouarchRadioButton.TabStop = true;
			this.MethodLescouarchRadioButton.UseVisualStyleBackColor = true;
			this.CoeffSteelContreteGoupBox.Controls.Add(this.ManulRadioButton);
			this.CoeffSteelContreteGoupBox.Controls.Add(this.ManualCoeffEditBox);
			this.CoeffSteelContreteGoupBox.Controls.Add(this.AutomaticRadioButton);
			componentResourceManager.ApplyResources(this.CoeffSteelContreteGoupBox, "CoeffSteelContreteGoupBox");
			this.CoeffSteelContreteGoupBox.Name = "CoeffSteelContreteGoupBox";
			this.CoeffSteelContreteGoupBox.TabStop = false;
			componentResourceManager.ApplyResources(this.ManulRadioButton, "ManulRadioButton");
			this.ManulRadioButton.Name = "ManulRadioButton";
			this.ManulRadioButton.TabStop = true;
			this.ManulRadioButton.UseVisualStyleBackColor = true;
			this.ManulRadioButton.CheckedChanged += new EventHandler(this.ManulRadioButton_CheckedChanged);
			((Control)this.ManualCoeffEditBox).BackColor = SystemColors.Window;
			this.ManualCoeffEditBox.ColorBackgroundDisabled = SystemColors.Control;
			this.ManualCoeffEditBox.Complex = false;
			this.ManualCoeffEditBox.ComplexSpaceSeparator = false;
			this.ManualCoeffEditBox.ComplexUnitOnEnd = false;
			this.ManualCoeffEditBox.CorrectValue = "";
			this.ManualCoeffEditBox.DataType = (EControlType)3;
			this.ManualCoeffEditBox.Epsilon = 0.0;
			this.ManualCoeffEditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(this.ManualCoeffEditBox, "ManualCoeffEditBox");
			this.ManualCoeffEditBox.MaxTokens = 0;
			this.ManualCoeffEditBox.MinTokens = 0;
			((Control)this.ManualCoeffEditBox).Name = "ManualCoeffEditBox";
			this.ManualCoeffEditBox.OnDisableAction = (EOnDisable)0;
			this.ManualCoeffEditBox.OriginalTextOnEnter = true;
			this.ManualCoeffEditBox.RangeMax = 0.0;
			this.ManualCoeffEditBox.RangeMin = 0.0;
			this.ManualCoeffEditBox.RememberCorrect = true;
			this.ManualCoeffEditBox.RoundingFractional = (EFractialRound)0;
			this.ManualCoeffEditBox.RoundingIncrement = 1E-08;
			this.ManualCoeffEditBox.Separator = ".";
			componentResourceManager.ApplyResources(this.AutomaticRadioButton, "AutomaticRadioButton");
			this.AutomaticRadioButton.Name = "AutomaticRadioButton";
			this.AutomaticRadioButton.TabStop = true;
			this.AutomaticRadioButton.UseVisualStyleBackColor = true;
			this.AutomaticRadioButton.CheckedChanged += new EventHandler(this.AutomaticRadioButton_CheckedChanged);
			componentResourceManager.ApplyResources(this, "$this");
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(this.CoeffSteelContreteGoupBox);
			this.Controls.Add(this.CoeffPunchingGroupBox);
			this.Name = "UsrCtrlCodeParamsCM66";
			this.CoeffPunchingGroupBox.ResumeLayout(false);
			this.CoeffPunchingGroupBox.PerformLayout();
			this.CoeffSteelContreteGoupBox.ResumeLayout(false);
			this.CoeffSteelContreteGoupBox.PerformLayout();
			this.ResumeLayout(false);
		}

		public void SetLayout()
		{
			// The punching group is enabled only when the global code value is 515. While
			// disabled, its radio buttons keep whatever state they had.
			this.CoeffPunchingGroupBox.Enabled = (int)this.ThisData.Global.code == 515;
		}

		public void SetDialog()
		{
			this.DFM.SetDataBase((IUnitObject)this.ManualCoeffEditBox, this.ThisData.CM66Params.manualSteelConcrCoeff);
			// A stored method that matches neither case leaves both punching radios as they were.
			switch (this.ThisData.CM66Params.coeffPunchMethod)
			{
			case Data.ParamsCM66.CoeffPunchMethods.lescouarch:
				this.MethodLescouarchRadioButton.Checked = true;
				this.MethodBaelRadioButton.Checked = false;
				break;
			case Data.ParamsCM66.CoeffPunchMethods.B_A_E_L:
				this.MethodLescouarchRadioButton.Checked = false;
				this.MethodBaelRadioButton.Checked = true;
				break;
			}
			switch (this.ThisData.CM66Params.steelConcrCoeffType)
			{
			case Data.ParamsCM66.SteelConcrCoeffType.auto:
				this.AutomaticRadioButton.Checked = true;
				// If the manual radio is already unchecked, its CheckedChanged handler will not
				// fire, so the box is disabled here. Otherwise unchecking it fires the handler,
				// which disables the box.
				if (!this.ManulRadioButton.Checked)
				{
					this.ManualCoeffEditBox.OnDisableAction = (EOnDisable)1;
					this.ManualCoeffEditBox.Enabled = false;
				}
				else
				{
					this.ManulRadioButton.Checked = false;
				}
				break;
			case Data.ParamsCM66.SteelConcrCoeffType.manual:
				this.AutomaticRadioButton.Checked = false;
				// This mirrors the auto case: when manual is already checked, no event fires, so
				// the box is enabled directly.
				if (this.ManulRadioButton.Checked)
				{
					this.ManualCoeffEditBox.OnDisableAction = (EOnDisable)0;
					this.ManualCoeffEditBox.Enabled = true;
				}
				else
				{
					this.ManulRadioButton.Checked = true;
				}
				break;
			}
		}

		public void SetData()
		{
			// The typed coefficient is stored in both modes, so a value entered earlier survives a
			// switch to automatic.
			this.ThisData.CM66Params.manualSteelConcrCoeff = this.DFM.GetDataBase((IUnitObject)this.ManualCoeffEditBox);
			// If neither punching radio is checked, the stored method is left unchanged; the same
			// holds for the coefficient type below.
			if (this.MethodLescouarchRadioButton.Checked)
			{
				this.ThisData.CM66Params.coeffPunchMethod = Data.ParamsCM66.CoeffPunchMethods.lescouarch;
			}
			else if (this.MethodBaelRadioButton.Checked)
			{
				this.ThisData.CM66Params.coeffPunchMethod = Data.ParamsCM66.CoeffPunchMethods.B_A_E_L;
			}
			if (this.AutomaticRadioButton.Checked)
			{
				this.ThisData.CM66Params.steelConcrCoeffType = Data.ParamsCM66.SteelConcrCoeffType.auto;
			}
			else if (this.ManulRadioButton.Checked)
			{
				this.ThisData.CM66Params.steelConcrCoeffType = Data.ParamsCM66.SteelConcrCoeffType.manual;
			}
		}

		private void AutomaticRadioButton_CheckedChanged(object sender, EventArgs e)
		{
		}

		private void ManulRadioButton_CheckedChanged(object sender, EventArgs e)
		{
			RadioButton val = (RadioButton)sender;
			// OnDisableAction is set before Enabled, so the box's disabled behaviour is chosen
			// before the state changes.
			if (val.Checked)
			{
				this.ManualCoeffEditBox.OnDisableAction = (EOnDisable)0;
				this.ManualCoeffEditBox.Enabled = true;
			}
			else
			{
				this.ManualCoeffEditBox.OnDisableAction = (EOnDisable)1;
				this.ManualCoeffEditBox.Enabled = false;
			}
		}
	}
}
