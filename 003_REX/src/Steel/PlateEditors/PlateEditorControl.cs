/*
 * A WinForms editor for one steel plate of a column base joint, showing its length, width,
 * thickness and material. Attach stores which plate is edited and which extension is used, then
 * runs the base initialization. The SetDialog overrides copy the chosen plate record from ThisData
 * into the boxes, and SetData_Common copies the values back. Layout refreshes and material changes
 * are sent as string keys through base.Query, which reaches Query_CodeIndependent or Query_Robot,
 * and each of those calls its own update method. All of these methods branch on the stored role.
 */
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using ColumnBaseJoint;
using ConnectionEditing;
using REX.Common;
using REX.Common.Engine.Controls;
using static REX.Common.REXUnits;
using REX.Common.Steel.Connections;
using static REX.DSteelConnColumnB.Data;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
namespace Steel.PlateEditors
{
	internal class PlateEditorControl : ConnectionEditorControl
	{
		/// <summary>
		/// Selects the plate record the control reads and writes: Upper uses Plates.Up, Lower uses
		/// Plates.Down and Base uses Plates.Base.
		/// </summary>
		public enum PlateRole
		{
			Upper,
			Lower,
			Base
		}

		/// <summary>
		/// Key sent by RequestLayoutChange. It must match the comparison in both Query overrides.
		/// </summary>
		private const string ChangeLayoutQuery = "ChangeLayout";

		/// <summary>
		/// Key sent by the combo box handler. Both Query overrides compare against it.
		/// </summary>
		private const string MaterialChangedQuery = "materialComboBox_SelectedIndexChanged";

		private IContainer components;

		private Label lengthLabel;

		private Label thickLabel;

		private Label materialLabel;

		private ComboBox materialComboBox;

		private REXEditBox tpEditBox;

		private REXEditBox wpEditBox;

		private REXEditBox lpEditBox;

		private REXIndexLabel lpIndexLabel;

		private REXIndexLabel wpIndexLabel;

		private REXIndexLabel tpIndexLabel;

		private REXIndexLabel widthLabel;

		/// <summary>
		/// Set only by Attach. Until then it holds the enum default, Upper, so every switch treats
		/// the control as the upper plate.
		/// </summary>
		private PlateRole plateRole;

		public PlateEditorControl()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Passes the extension to the base class. A control made with the parameterless
		/// constructor gets its extension from Attach instead.
		/// </summary>
		public PlateEditorControl(REXExtension Ext)
			: base(Ext)
		{
			InitializeComponent();
		}

		/// <summary>
		/// Disposes the designer container only on an explicit Dispose, not from a finalizer, then
		/// lets the base class release the rest.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// The three edit boxes get identical numeric settings, with RangeMin and RangeMax both 0
		/// and Clear as the starting disable action. Text, positions and sizes come from resources
		/// keyed by each control's name. The combo box handler is attached here, so later code that
		/// changes the selection also raises the material query.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager componentResourceManager = new ComponentResourceManager(typeof(PlateEditorControl));
			lengthLabel = new Label();
			thickLabel = new Label();
			materialLabel = new Label();
			materialComboBox = new ComboBox();
			tpEditBox = new REXEditBox();
			wpEditBox = new REXEditBox();
			lpEditBox = new REXEditBox();
			lpIndexLabel = new REXIndexLabel();
			wpIndexLabel = new REXIndexLabel();
			tpIndexLabel = new REXIndexLabel();
			widthLabel = new REXIndexLabel();
			this.SuspendLayout();
			componentResourceManager.ApplyResources(lengthLabel, "LengthLabel");
			lengthLabel.Name = "LengthLabel";
			componentResourceManager.ApplyResources(thickLabel, "ThickLabel");
			thickLabel.Name = "ThickLabel";
			componentResourceManager.ApplyResources(materialLabel, "MaterialLabel");
			materialLabel.Name = "MaterialLabel";
			materialComboBox.FormattingEnabled = true;
			componentResourceManager.ApplyResources(materialComboBox, "materialComboBox");
			materialComboBox.Name = "materialComboBox";
			materialComboBox.SelectedIndexChanged += MaterialComboBox_SelectedIndexChanged;
			tpEditBox.BackColor = SystemColors.Window;
			tpEditBox.ColorBackgroundDisabled = SystemColors.Control;
			tpEditBox.ColorBackgroundNeutral = SystemColors.Window;
			tpEditBox.ColorBackgroundStandard = SystemColors.Control;
			tpEditBox.Complex = false;
			tpEditBox.ComplexSpaceSeparator = false;
			tpEditBox.ComplexUnitOnEnd = false;
			tpEditBox.CorrectValue = "";
			tpEditBox.DataType = EControlType.Number;
			tpEditBox.Epsilon = 0.0;
			tpEditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(tpEditBox, "tpEditBox");
			tpEditBox.MaxTokens = 0;
			tpEditBox.MinTokens = 0;
			tpEditBox.Name = "tpEditBox";
			tpEditBox.OnDisableAction = EOnDisable.Clear;
			tpEditBox.OriginalTextOnEnter = true;
			tpEditBox.RangeMax = 0.0;
			tpEditBox.RangeMin = 0.0;
			tpEditBox.RememberCorrect = true;
			tpEditBox.RoundingFractional = EFractialRound.Unset;
			tpEditBox.RoundingIncrement = 1E-08;
			tpEditBox.Separator = ".";
			wpEditBox.BackColor = SystemColors.Window;
			wpEditBox.ColorBackgroundDisabled = SystemColors.Control;
			wpEditBox.ColorBackgroundNeutral = SystemColors.Window;
			wpEditBox.ColorBackgroundStandard = SystemColors.Control;
			wpEditBox.Complex = false;
			wpEditBox.ComplexSpaceSeparator = false;
			wpEditBox.ComplexUnitOnEnd = false;
			wpEditBox.CorrectValue = "";
			wpEditBox.DataType = EControlType.Number;
			wpEditBox.Epsilon = 0.0;
			wpEditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(wpEditBox, "wpEditBox");
			wpEditBox.MaxTokens = 0;
			wpEditBox.MinTokens = 0;
			wpEditBox.Name = "wpEditBox";
			wpEditBox.OnDisableAction = EOnDisable.Clear;
			wpEditBox.OriginalTextOnEnter = true;
			wpEditBox.RangeMax = 0.0;
			wpEditBox.RangeMin = 0.0;
			wpEditBox.RememberCorrect = true;
			wpEditBox.RoundingFractional = EFractialRound.Unset;
			wpEditBox.RoundingIncrement = 1E-08;
			wpEditBox.Separator = ".";
			lpEditBox.BackColor = SystemColors.Window;
			lpEditBox.ColorBackgroundDisabled = SystemColors.Control;
			lpEditBox.ColorBackgroundNeutral = SystemColors.Window;
			lpEditBox.ColorBackgroundStandard = SystemColors.Control;
			lpEditBox.Complex = false;
			lpEditBox.ComplexSpaceSeparator = false;
			lpEditBox.ComplexUnitOnEnd = false;
			lpEditBox.CorrectValue = "";
			lpEditBox.DataType = EControlType.Number;
			lpEditBox.Epsilon = 0.0;
			lpEditBox.InvalidCharacters = "";
			componentResourceManager.ApplyResources(lpEditBox, "lpEditBox");
			lpEditBox.MaxTokens = 0;
			lpEditBox.MinTokens = 0;
			lpEditBox.Name = "lpEditBox";
			lpEditBox.OnDisableAction = EOnDisable.Clear;
			lpEditBox.OriginalTextOnEnter = true;
			lpEditBox.RangeMax = 0.0;
			lpEditBox.RangeMin = 0.0;
			lpEditBox.RememberCorrect = true;
			lpEditBox.RoundingFractional = EFractialRound.Unset;
			lpEditBox.RoundingIncrement = 1E-08;
			lpEditBox.Separator = ".";
			lpIndexLabel.IndexCoeff = 0.9;
			lpIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(lpIndexLabel, "lpIndexLabel");
			lpIndexLabel.Name = "lpIndexLabel";
			wpIndexLabel.IndexCoeff = 0.9;
			wpIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(wpIndexLabel, "wpIndexLabel");
			wpIndexLabel.Name = "wpIndexLabel";
			tpIndexLabel.IndexCoeff = 0.9;
			tpIndexLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(tpIndexLabel, "tpIndexLabel");
			tpIndexLabel.Name = "tpIndexLabel";
			widthLabel.IndexCoeff = 0.9;
			widthLabel.LeftAlign = false;
			componentResourceManager.ApplyResources(widthLabel, "WidthLabel");
			widthLabel.Name = "WidthLabel";
			componentResourceManager.ApplyResources(this, "$this");
			base.AutoScaleMode = AutoScaleMode.Font;
			base.Controls.Add(tpIndexLabel);
			base.Controls.Add(wpIndexLabel);
			base.Controls.Add(lpIndexLabel);
			base.Controls.Add(lpEditBox);
			base.Controls.Add(wpEditBox);
			base.Controls.Add(tpEditBox);
			base.Controls.Add(materialComboBox);
			base.Controls.Add(materialLabel);
			base.Controls.Add(thickLabel);
			base.Controls.Add(widthLabel);
			base.Controls.Add(lengthLabel);
			base.Name = "UsrCtrlPlate";
			this.ResumeLayout(false);
			this.PerformLayout();
		}

		/// <summary>
		/// Role and extension are stored before InitializeControl, so any override reached from it
		/// already sees them.
		/// </summary>
		public void Attach(PlateRole role, REXExtension extension)
		{
			plateRole = role;
			base.ThisExtension = extension;
			base.InitializeControl();
		}

		/// <summary>
		/// Registers the three boxes with DFM as length values. The SetDataBase and GetDataBase
		/// calls elsewhere in this class use these boxes.
		/// </summary>
		protected override void InitializeControl_Common()
		{
			EnumUnits lengthUnitType = EnumUnits.Length;
			base.DFM.AddUnitObject(lpEditBox, lengthUnitType, 1);
			base.DFM.AddUnitObject(wpEditBox, lengthUnitType, 1);
			base.DFM.AddUnitObject(tpEditBox, lengthUnitType, 1);
		}

		/// <summary>
		/// The three roles differ only in the label suffix, for example t{pu}, t{pd} or t{pp} for
		/// thickness. The layout query then sets which controls are enabled.
		/// </summary>
		protected override void SetLayout_Common()
		{
			switch (plateRole)
			{
			case PlateRole.Upper:
				lpIndexLabel.Text = "l{pu} =";
				wpIndexLabel.Text = "b{pu} =";
				tpIndexLabel.Text = "t{pu} =";
				break;
			case PlateRole.Lower:
				lpIndexLabel.Text = "l{pd} =";
				wpIndexLabel.Text = "b{pd} =";
				tpIndexLabel.Text = "t{pd} =";
				break;
			case PlateRole.Base:
				lpIndexLabel.Text = "l{pp} =";
				wpIndexLabel.Text = "b{pp} =";
				tpIndexLabel.Text = "t{pp} =";
				break;
			}
			RequestLayoutChange();
		}

		/// <summary>
		/// Refills the material list and clears the selection, so a plate with an empty material
		/// name shows nothing. The base plate's material is shown only when isBasePlate is set.
		/// Every selection change here raises the material query.
		/// </summary>
		protected override void SetDialog_CodeIndependent()
		{
			materialComboBox.Items.Clear();
			materialComboBox.Items.AddRange(base.ThisData.Global.availableMaterials);
			materialComboBox.SelectedIndex = -1;
			switch (plateRole)
			{
			case PlateRole.Upper:
				base.DFM.SetDataBase(lpEditBox, base.ThisData.Plates.Up.length);
				base.DFM.SetDataBase(wpEditBox, base.ThisData.Plates.Up.width);
				base.DFM.SetDataBase(tpEditBox, base.ThisData.Plates.Up.thick);
				if (base.ThisData.Plates.Up.materialName.Length > 0)
				{
					materialComboBox.SelectedItem = base.ThisData.Plates.Up.materialName;
				}
				break;
			case PlateRole.Lower:
				base.DFM.SetDataBase(lpEditBox, base.ThisData.Plates.Down.length);
				base.DFM.SetDataBase(wpEditBox, base.ThisData.Plates.Down.width);
				base.DFM.SetDataBase(tpEditBox, base.ThisData.Plates.Down.thick);
				if (base.ThisData.Plates.Down.materialName.Length > 0)
				{
					materialComboBox.SelectedItem = base.ThisData.Plates.Down.materialName;
				}
				break;
			case PlateRole.Base:
				base.DFM.SetDataBase(lpEditBox, base.ThisData.Plates.Base.length);
				base.DFM.SetDataBase(wpEditBox, base.ThisData.Plates.Base.width);
				base.DFM.SetDataBase(tpEditBox, base.ThisData.Plates.Base.thick);
				if (base.ThisData.Plates.isBasePlate && base.ThisData.Plates.Base.materialName.Length > 0)
				{
					materialComboBox.SelectedItem = base.ThisData.Plates.Base.materialName;
				}
				break;
			}
		}

		/// <summary>
		/// Same as the code-independent path with two differences. The selection starts at index 0,
		/// so an empty material name leaves the first available material showing. The base plate's
		/// material is selected whatever the value of isBasePlate.
		/// </summary>
		protected override void SetDialog_Robot()
		{
			materialComboBox.Items.Clear();
			materialComboBox.Items.AddRange(base.ThisData.Global.availableMaterials);
			materialComboBox.SelectedIndex = 0;
			switch (plateRole)
			{
			case PlateRole.Upper:
				base.DFM.SetDataBase(lpEditBox, base.ThisData.Plates.Up.length);
				base.DFM.SetDataBase(wpEditBox, base.ThisData.Plates.Up.width);
				base.DFM.SetDataBase(tpEditBox, base.ThisData.Plates.Up.thick);
				if (base.ThisData.Plates.Up.materialName.Length > 0)
				{
					materialComboBox.SelectedItem = base.ThisData.Plates.Up.materialName;
				}
				break;
			case PlateRole.Lower:
				base.DFM.SetDataBase(lpEditBox, base.ThisData.Plates.Down.length);
				base.DFM.SetDataBase(wpEditBox, base.ThisData.Plates.Down.width);
				base.DFM.SetDataBase(tpEditBox, base.ThisData.Plates.Down.thick);
				if (base.ThisData.Plates.Down.materialName.Length > 0)
				{
					materialComboBox.SelectedItem = base.ThisData.Plates.Down.materialName;
				}
				break;
			case PlateRole.Base:
				base.DFM.SetDataBase(lpEditBox, base.ThisData.Plates.Base.length);
				base.DFM.SetDataBase(wpEditBox, base.ThisData.Plates.Base.width);
				base.DFM.SetDataBase(tpEditBox, base.ThisData.Plates.Base.thick);
				if (base.ThisData.Plates.Base.materialName.Length > 0)
				{
					materialComboBox.SelectedItem = base.ThisData.Plates.Base.materialName;
				}
				break;
			}
		}

		/// <summary>
		/// Writes the box values into the record for the current role. When nothing is selected
		/// (index -1), the stored material name is left as it was.
		/// </summary>
		protected override void SetData_Common()
		{
			switch (plateRole)
			{
			case PlateRole.Upper:
				base.ThisData.Plates.Up.length = base.DFM.GetDataBase(lpEditBox);
				base.ThisData.Plates.Up.width = base.DFM.GetDataBase(wpEditBox);
				base.ThisData.Plates.Up.thick = base.DFM.GetDataBase(tpEditBox);
				// Keeps the complex stiffener's horizontal plate thickness equal to the upper
				// plate thickness. This is the value the complex stiffener layout loads into
				// tpEditBox.
				base.ThisData.Stiffeners.complexStiff.thickPlateHor = base.ThisData.Plates.Up.thick;
				if (materialComboBox.SelectedIndex >= 0)
				{
					base.ThisData.Plates.Up.materialName = materialComboBox.SelectedItem.ToString();
				}
				break;
			case PlateRole.Lower:
				base.ThisData.Plates.Down.length = base.DFM.GetDataBase(lpEditBox);
				base.ThisData.Plates.Down.width = base.DFM.GetDataBase(wpEditBox);
				base.ThisData.Plates.Down.thick = base.DFM.GetDataBase(tpEditBox);
				if (materialComboBox.SelectedIndex >= 0)
				{
					base.ThisData.Plates.Down.materialName = materialComboBox.SelectedItem.ToString();
				}
				break;
			case PlateRole.Base:
				base.ThisData.Plates.Base.length = base.DFM.GetDataBase(lpEditBox);
				base.ThisData.Plates.Base.width = base.DFM.GetDataBase(wpEditBox);
				base.ThisData.Plates.Base.thick = base.DFM.GetDataBase(tpEditBox);
				if (materialComboBox.SelectedIndex >= 0)
				{
					base.ThisData.Plates.Base.materialName = materialComboBox.SelectedItem.ToString();
				}
				break;
			}
		}

		/// <summary>
		/// A null or unknown key falls through, and every path returns null.
		/// </summary>
		protected override object Query_CodeIndependent(string query, params object[] args)
		{
			string text;
			if ((text = query) != null)
			{
				if (text == ChangeLayoutQuery)
				{
					UpdateLayoutCodeIndependent();
				}
				else if (text == MaterialChangedQuery)
				{
					ApplyMaterialCodeIndependent();
				}
			}
			return null;
		}

		/// <summary>
		/// Robot counterpart of Query_CodeIndependent, dispatching the same two keys to the Robot
		/// handlers.
		/// </summary>
		protected override object Query_Robot(string query, params object[] args)
		{
			string text;
			if ((text = query) != null)
			{
				if (text == ChangeLayoutQuery)
				{
					UpdateLayoutRobot();
				}
				else if (text == MaterialChangedQuery)
				{
					ApplyMaterialRobot();
				}
			}
			return null;
		}

		/// <summary>
		/// Goes through base.Query rather than calling an update method directly, so the key
		/// reaches whichever Query override the base class selects.
		/// </summary>
		public void RequestLayoutChange()
		{
			base.Query(ChangeLayoutQuery);
		}

		/// <summary>
		/// Only Upper and Base have cases here, so a Lower plate's enabled state and disable
		/// actions are never changed by this method.
		/// </summary>
		private void UpdateLayoutCodeIndependent()
		{
			switch (plateRole)
			{
			case PlateRole.Upper:
				switch (base.ThisData.BaseStiffTypes.stiffType)
				{
				// Any stiffener type other than simple, trapezoid or complex disables the whole
				// control, switches the boxes to Remember and clears the material selection.
				default:
					base.Enabled = false;
					lpEditBox.OnDisableAction = EOnDisable.Remember;
					wpEditBox.OnDisableAction = EOnDisable.Remember;
					tpEditBox.OnDisableAction = EOnDisable.Remember;
					materialComboBox.SelectedIndex = -1;
					break;
				case BaseStiffTypesParams.StiffTypes.simple:
				case BaseStiffTypesParams.StiffTypes.trapezoid:
					// Must come first: the complex case disables single controls, and without this
					// those flags would stay off after switching back.
					EnableSizeControls();
					base.Enabled = base.ThisData.BaseStiffTypes.isUpperPlate;
					if (base.ThisData.BaseStiffTypes.isUpperPlate)
					{
						base.DFM.SetDataBase(tpEditBox, base.ThisData.Plates.Up.thick);
						lpEditBox.OnDisableAction = EOnDisable.Clear;
						wpEditBox.OnDisableAction = EOnDisable.Clear;
						tpEditBox.OnDisableAction = EOnDisable.Clear;
						// This assignment raises the material query, which writes the same name
						// back into Plates.Up.
						materialComboBox.SelectedItem = base.ThisData.Plates.Up.materialName;
					}
					else
					{
						lpEditBox.OnDisableAction = EOnDisable.Remember;
						wpEditBox.OnDisableAction = EOnDisable.Remember;
						tpEditBox.OnDisableAction = EOnDisable.Remember;
						materialComboBox.SelectedIndex = -1;
					}
					break;
				// Only the thickness stays editable, and it is loaded from the complex stiffener's
				// horizontal plate thickness. The length, width and material controls are disabled
				// one by one.
				case BaseStiffTypesParams.StiffTypes.complex:
					base.Enabled = true;
					base.DFM.SetDataBase(tpEditBox, base.ThisData.Stiffeners.complexStiff.thickPlateHor);
					lengthLabel.Enabled = false;
					lpIndexLabel.Enabled = false;
					lpEditBox.Enabled = false;
					lpEditBox.OnDisableAction = EOnDisable.Remember;
					widthLabel.Enabled = false;
					wpIndexLabel.Enabled = false;
					wpEditBox.Enabled = false;
					wpEditBox.OnDisableAction = EOnDisable.Remember;
					tpEditBox.OnDisableAction = EOnDisable.Clear;
					materialComboBox.SelectedIndex = -1;
					materialComboBox.Enabled = false;
					break;
				}
				break;
			// Enabling follows isBasePlate. When it is off, the boxes switch to Remember and the
			// selection is cleared.
			case PlateRole.Base:
			{
				base.Enabled = base.ThisData.Plates.isBasePlate;
				if (base.ThisData.Plates.isBasePlate)
				{
					lpEditBox.OnDisableAction = EOnDisable.Clear;
					wpEditBox.OnDisableAction = EOnDisable.Clear;
					tpEditBox.OnDisableAction = EOnDisable.Clear;
					materialComboBox.SelectedItem = base.ThisData.Plates.Base.materialName;
				}
				else
				{
					lpEditBox.OnDisableAction = EOnDisable.Remember;
					wpEditBox.OnDisableAction = EOnDisable.Remember;
					tpEditBox.OnDisableAction = EOnDisable.Remember;
					materialComboBox.SelectedIndex = -1;
				}
				break;
			}
			}
		}

		/// <summary>
		/// Turns the length, width and material controls back on, which the complex stiffener case
		/// turns off.
		/// </summary>
		private void EnableSizeControls()
		{
			lengthLabel.Enabled = true;
			lpIndexLabel.Enabled = true;
			lpEditBox.Enabled = true;
			widthLabel.Enabled = true;
			wpIndexLabel.Enabled = true;
			wpEditBox.Enabled = true;
			materialComboBox.Enabled = true;
		}

		/// <summary>
		/// Same structure as the code-independent layout, but it never changes the material
		/// selection. For the base plate it also checks the joint code.
		/// </summary>
		private void UpdateLayoutRobot()
		{
			switch (plateRole)
			{
			case PlateRole.Upper:
				switch (base.ThisData.BaseStiffTypes.stiffType)
				{
				default:
					base.Enabled = false;
					lpEditBox.OnDisableAction = EOnDisable.Remember;
					wpEditBox.OnDisableAction = EOnDisable.Remember;
					tpEditBox.OnDisableAction = EOnDisable.Remember;
					break;
				case BaseStiffTypesParams.StiffTypes.simple:
				case BaseStiffTypesParams.StiffTypes.trapezoid:
					EnableSizeControls();
					base.Enabled = base.ThisData.BaseStiffTypes.isUpperPlate;
					if (base.ThisData.BaseStiffTypes.isUpperPlate)
					{
						base.DFM.SetDataBase(tpEditBox, base.ThisData.Plates.Up.thick);
						lpEditBox.OnDisableAction = EOnDisable.Clear;
						wpEditBox.OnDisableAction = EOnDisable.Clear;
						tpEditBox.OnDisableAction = EOnDisable.Clear;
					}
					else
					{
						lpEditBox.OnDisableAction = EOnDisable.Remember;
						wpEditBox.OnDisableAction = EOnDisable.Remember;
						tpEditBox.OnDisableAction = EOnDisable.Remember;
					}
					break;
				case BaseStiffTypesParams.StiffTypes.complex:
					base.Enabled = true;
					// Loads the same complex stiffener thickness as the code-independent path, so
					// the two paths agree on the displayed value.
					base.DFM.SetDataBase(tpEditBox, base.ThisData.Stiffeners.complexStiff.thickPlateHor);
					lengthLabel.Enabled = false;
					lpIndexLabel.Enabled = false;
					lpEditBox.Enabled = false;
					lpEditBox.OnDisableAction = EOnDisable.Remember;
					widthLabel.Enabled = false;
					wpIndexLabel.Enabled = false;
					wpEditBox.Enabled = false;
					wpEditBox.OnDisableAction = EOnDisable.Remember;
					tpEditBox.OnDisableAction = EOnDisable.Clear;
					materialComboBox.SelectedIndex = -1;
					materialComboBox.Enabled = false;
					break;
				}
				break;
			case PlateRole.Base:
			{
				// Outside interface type 4 the code is treated as 513 (NORGE), so the base plate follows
				// isBasePlate; under any code other than 513 it stays disabled.
				JointCodeNumber code = base.ThisMainExtension.IsInterfaceType4 ? base.ThisData.Global.code : JointCodeNumber.NORGE;
				if (JointCodeNumber.NORGE == code)
				{
					base.Enabled = base.ThisData.Plates.isBasePlate;
					if (base.ThisData.Plates.isBasePlate)
					{
						lpEditBox.OnDisableAction = EOnDisable.Clear;
						wpEditBox.OnDisableAction = EOnDisable.Clear;
						tpEditBox.OnDisableAction = EOnDisable.Clear;
					}
					else
					{
						lpEditBox.OnDisableAction = EOnDisable.Remember;
						wpEditBox.OnDisableAction = EOnDisable.Remember;
						tpEditBox.OnDisableAction = EOnDisable.Remember;
					}
					break;
				}
				// Reached only for codes other than 513.
				base.Enabled = false;
				lpEditBox.OnDisableAction = EOnDisable.Remember;
				wpEditBox.OnDisableAction = EOnDisable.Remember;
				tpEditBox.OnDisableAction = EOnDisable.Remember;
				break;
			}
			}
		}

		/// <summary>
		/// Runs on every selection change, including changes made from code such as setting the
		/// index to -1. The handler chosen by the query decides what to store.
		/// </summary>
		private void MaterialComboBox_SelectedIndexChanged(object sender, EventArgs e)
		{
			base.Query(MaterialChangedQuery);
		}

		/// <summary>
		/// A cleared selection is ignored. For the lower plate the name is copied to Plates.Down,
		/// then to the bearing and its plate, and the bearing editor's combo boxes are refreshed
		/// after that.
		/// </summary>
		private void ApplyMaterialCodeIndependent()
		{
			if (materialComboBox.SelectedIndex >= 0)
			{
				switch (plateRole)
				{
				case PlateRole.Lower:
					base.ThisData.Plates.Down.materialName = materialComboBox.SelectedItem.ToString();
					base.ThisData.Bearing.materialName = base.ThisData.Plates.Down.materialName;
					base.ThisData.Bearing.Plate.materialName = base.ThisData.Bearing.materialName;
					base.ThisMainExtension.Bearing.SetMaterialComboBoxes();
					break;
				case PlateRole.Base:
					base.ThisData.Plates.Base.materialName = materialComboBox.SelectedItem.ToString();
					break;
				case PlateRole.Upper:
					base.ThisData.Plates.Up.materialName = materialComboBox.SelectedItem.ToString();
					break;
				}
			}
		}

		/// <summary>
		/// Only the lower plate reacts, and only the bearing records are updated.
		/// Plates.Down.materialName is written later by SetData_Common.
		/// </summary>
		private void ApplyMaterialRobot()
		{
			if (PlateRole.Lower == plateRole)
			{
				base.ThisData.Bearing.materialName = materialComboBox.SelectedItem.ToString();
				base.ThisData.Bearing.Plate.materialName = base.ThisData.Bearing.materialName;
				((ColumnBaseExtension)base.ThisExtension).Bearing.SetMaterialComboBoxes();
			}
		}
	}
}
