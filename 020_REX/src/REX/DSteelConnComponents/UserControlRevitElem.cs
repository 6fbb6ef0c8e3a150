/*
 * Shows two read-only text boxes, their labels and a drop-down material list. SetLayout applies
 * the extension's layout and stores the SectionParams. SetDialog reads that stored section, so
 * SetLayout must run first.
 */
using System.Drawing;
using System.Windows.Forms;

using Autodesk.REX.Common;
using Autodesk.REX.Controls;


using REX.DSteelConnBeamData;
using REX.Common.Robot;

using REX.Common.Robot.Tools;
using Autodesk.REX.Controls.CREXEditbox;

namespace REX.DSteelConnComponents
{
	public class UserControlRevitElem : REX.Common.REXExtensionControl
	{
		private SectionParams sectionParams;
		private System.ComponentModel.IContainer components;

		private EditBox typeEdit;
		private EditBox familyEdit;
		private Label typeLabel;
		private Label familyLabel;
		private Label materialLabel;
		private ComboBox materialCombo;

		#region UserControlRevitElem: Constructors
		public UserControlRevitElem(REX.Common.REXExtension Ext) : base(Ext)
		{
			InitializeComponent();
		}

		public UserControlRevitElem()
		{
			InitializeComponent();
		}

		#endregion

		#region UserControlRevitElem: Methods
		public void SetLayout(SectionParams section)
		{
			LayoutHelpers.LayoutHelper.ApplyLayout(ThisExtension, this);

			sectionParams = section;
		}

		public void SetDialog()
		{
			// Each call adds one item: the section's materialName, or "default" when it is empty.
			// materialName must not be null.
			materialCombo.Items.Add(sectionParams.materialName.Length > 0 ? sectionParams.materialName : "default");
			materialCombo.SelectedIndex = 0;
		}

		public void SetData()
		{
		}

		protected override void Dispose(bool disposing)
		{
			if(disposing)
				if(components != null)
					components.Dispose();

			base.Dispose(disposing);
		}
		#endregion

		#region UserControlRevitElem: Component Designer generated code
		/// <summary>
		/// Creates the six child controls and takes their positions and texts from the control's
		/// resources, with layout suspended until all have been added.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UserControlRevitElem));
			typeEdit = new EditBox();
			familyEdit = new EditBox();
			typeLabel = new Label();
			familyLabel = new Label();
			materialLabel = new Label();
			materialCombo = new ComboBox();
			this.SuspendLayout();
			//
			// typeEdit
			//
			typeEdit.BackColor = SystemColors.Window;
			typeEdit.ColorBackgroundDisabled = Color.LightGray;
			typeEdit.CorrectValue = "";
			typeEdit.DataType = EditBox.EControlType.Text;
			typeEdit.Epsilon = 0d;
			typeEdit.InvalidCharacters = "";
			resources.ApplyResources(typeEdit, "typeEdit");
			typeEdit.Name = "typeEdit";
			typeEdit.OnDisableAction = EditBox.EOnDisable.None;
			typeEdit.RangeMax = 0d;
			typeEdit.RangeMin = 0d;
			typeEdit.ReadOnly = true;
			typeEdit.RememberCorrect = false;
			typeEdit.RoundingFractional = EFractialRound.Round;
			typeEdit.RoundingIncrement = 0.01;
			typeEdit.Separator = ",";
			//
			// familyEdit
			//
			familyEdit.BackColor = SystemColors.Window;
			familyEdit.ColorBackgroundDisabled = Color.LightGray;
			familyEdit.CorrectValue = "";
			familyEdit.Cursor = Cursors.Arrow;
			familyEdit.DataType = EditBox.EControlType.Text;
			familyEdit.Epsilon = 0d;
			familyEdit.InvalidCharacters = "";
			resources.ApplyResources(familyEdit, "familyEdit");
			familyEdit.Name = "familyEdit";
			familyEdit.OnDisableAction = EditBox.EOnDisable.None;
			familyEdit.RangeMax = 0d;
			familyEdit.RangeMin = 0d;
			familyEdit.ReadOnly = true;
			familyEdit.RememberCorrect = false;
			familyEdit.RoundingFractional = EFractialRound.Round;
			familyEdit.RoundingIncrement = 0.01;
			familyEdit.Separator = ",";
			//
			// typeLabel
			//
			resources.ApplyResources(typeLabel, "typeLabel");
			typeLabel.Name = "typeLabel";
			//
			// familyLabel
			//
			resources.ApplyResources(familyLabel, "familyLabel");
			familyLabel.Name = "familyLabel";
			familyLabel.UseWaitCursor = true;
			//
			// materialLabel
			//
			resources.ApplyResources(materialLabel, "materialLabel");
			materialLabel.Name = "materialLabel";
			//
			// materialCombo
			//
			materialCombo.DropDownStyle = ComboBoxStyle.DropDownList;
			materialCombo.FormattingEnabled = true;
			resources.ApplyResources(materialCombo, "materialCombo");
			materialCombo.Name = "materialCombo";
			//
			// UserControlRevitElem
			//
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = AutoScaleMode.Font;
			this.Controls.Add(typeEdit);
			this.Controls.Add(familyEdit);
			this.Controls.Add(typeLabel);
			this.Controls.Add(familyLabel);
			this.Controls.Add(materialLabel);
			this.Controls.Add(materialCombo);
			this.Name = "UserControlRevitElem";
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion

	}
}
