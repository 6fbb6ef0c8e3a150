/*
 * Hosts the user control where the connecting elements of a beam connection (plate, angle,
 * stiffener, seats) are chosen and kept in the extension's beam data. SetDialog loads the stored
 * selection and enables the plate, stiffener and seat boxes only for certain design codes, and
 * SetData writes the boxes back. The CheckedChanged handlers enforce which combinations are
 * allowed, store the selection, then ask the extension and the seat image editor to refresh. The
 * updating flag makes the handlers ignore events raised by their own Checked changes. Initialize
 * must run before SetDialog, since visibility updates call the seat image editor.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using ImageComboControls;
using REX.Common;
using REX.Common.Robot.Tools;
using App.Dialogs;
using App.Extensions;
namespace App.SteelConnection
{
	internal class ComponentTypeDialog : REXExtensionControl, RassExtensionDialInterface
	{
		private REX.DSteelConnBeamData.Data data;

		private REXDFM dfm;

		private App.Extensions.SteelConnectionExtension extension;

		/// <summary>
		/// True while the control changes checkboxes itself; the handlers do nothing then, so their
		/// corrections do not cascade into each other.
		/// </summary>
		private bool updating;

		private bool comboUpdating;

		private SeatImageEditor seatImageEditor;

		private IContainer components;

		private GroupBox connectingElementGroupBox;

		private ImageComboBox elementsComboBoxImage;

		private Label typeConnectionLabel;

		private ComboBox materialComboBox;

		private CheckBox stiffenerCheckBox;

		private CheckBox seatsCheckBox;

		private CheckBox angleCheckBox;

		private CheckBox plateCheckBox;

		private CheckBox elemsMaterCheckBox;

		private Label infoLabel;

		public ComponentTypeDialog()
		{
			InitializeComponent();
		}

		public void Initialize(REXExtension rexExtension, SeatImageEditor editor)
		{
			seatImageEditor = editor;
			ThisExtension = rexExtension;
			// The combo box field is passed by reference, so the editor may replace the control it
			// holds.
			editor.SetComboBox(ref elementsComboBoxImage);
		}

		public void SetLayout()
		{
			LayoutHelpers.LayoutHelper.ApplyLayout(ThisExtension, this);
		}

		public void SetDialog()
		{
			// The cast requires the host extension to be a SteelConnectionExtension; the handlers
			// below edit this data object directly.
			extension = (App.Extensions.SteelConnectionExtension)ThisExtension;
			data = extension.GetBeamData();
			// Checked is set under updating so loading values does not trigger the combination
			// rules.
			updating = true;
			plateCheckBox.Checked = data.Selection.plate;
			angleCheckBox.Checked = data.Selection.angle;
			stiffenerCheckBox.Checked = data.Selection.stiff;
			seatsCheckBox.Checked = data.Selection.seat;
			updating = false;
			comboUpdating = false;
			UpdateVisibility();
			// Only these codes let plate, stiffener and seats be changed; the angle box stays
			// enabled for every code.
			bool flag = data.Global.code == REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004 || data.Global.code == REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_POL || data.Global.code == REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_FRA || data.Global.code == REX.DSteelConnBeamData.Data.JointCodeNumber.PN03200;
			plateCheckBox.Enabled = flag;
			stiffenerCheckBox.Enabled = flag;
			seatsCheckBox.Enabled = flag;
		}

		public void SetData()
		{
			StoreSelection();
			updating = false;
		}

		public bool Validate()
		{
			return true;
		}

		private void StoreSelection()
		{
			data.Selection.plate = plateCheckBox.Checked;
			data.Selection.angle = angleCheckBox.Checked;
			data.Selection.stiff = stiffenerCheckBox.Checked;
			data.Selection.seat = seatsCheckBox.Checked;
		}

		private void UpdateVisibility()
		{
			bool visible = seatImageEditor.HasSeat();
			elementsComboBoxImage.Visible = visible;
			typeConnectionLabel.Visible = visible;
			RefreshElementType();
		}

		private void RefreshElementType()
		{
		}

		private void PlateCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			if (!updating)
			{
				updating = true;
				CheckBox checkBox = sender as CheckBox;
				// Plate and angle exclude each other, so choosing a plate clears the angle on both
				// sides. Unchecking is undone unless seats are on and the stiffener is off; with
				// seats off, the plate box snaps back to checked.
				if (checkBox.Checked)
				{
					angleCheckBox.Checked = false;
					data.AngleLeft.exist = false;
					data.AngleRight.exist = false;
					data.PlateLeft.exist = true;
					data.PlateRight.exist = true;
				}
				else if (!seatsCheckBox.Checked || stiffenerCheckBox.Checked)
				{
					checkBox.Checked = true;
				}
				StoreSelection();
				extension.SetVisibleLayouts();
				seatImageEditor.RefreshSeatImages();
				UpdateVisibility();
				updating = false;
			}
		}

		private void AngleCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			if (!updating)
			{
				updating = true;
				CheckBox checkBox = sender as CheckBox;
				// Follows the plate rules with the roles of plate and angle swapped.
				if (checkBox.Checked)
				{
					plateCheckBox.Checked = false;
					data.PlateLeft.exist = false;
					data.PlateRight.exist = false;
					data.AngleLeft.exist = true;
					data.AngleRight.exist = true;
				}
				else if (!seatsCheckBox.Checked || stiffenerCheckBox.Checked)
				{
					checkBox.Checked = true;
				}
				StoreSelection();
				extension.SetVisibleLayouts();
				seatImageEditor.RefreshSeatImages();
				UpdateVisibility();
				updating = false;
			}
		}

		private void StiffenerCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			if (!updating)
			{
				updating = true;
				CheckBox checkBox = sender as CheckBox;
				if (checkBox.Checked)
				{
					// A stiffener needs a plate or an angle; without one the box is reverted and
					// the method returns before storing anything or refreshing layouts.
					if (!angleCheckBox.Checked && !plateCheckBox.Checked)
					{
						checkBox.Checked = false;
						seatImageEditor.RefreshSeatImages();
						UpdateVisibility();
						updating = false;
						return;
					}
					// Stiffener and seats exclude each other, so seats are cleared on both sides.
					seatsCheckBox.Checked = false;
					data.SeatLeft.exist = false;
					data.SeatRight.exist = false;
				}
				else if (!angleCheckBox.Checked && !plateCheckBox.Checked)
				{
					checkBox.Checked = true;
				}
				StoreSelection();
				extension.SetVisibleLayouts();
				seatImageEditor.RefreshSeatImages();
				UpdateVisibility();
				updating = false;
			}
		}

		private void SeatsCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			if (!updating)
			{
				updating = true;
				CheckBox checkBox = sender as CheckBox;
				// Checking seats clears the stiffener; unchecking seats is undone when neither
				// plate nor angle is on, so at least one element stays chosen.
				if (checkBox.Checked)
				{
					stiffenerCheckBox.Checked = false;
				}
				else if (!plateCheckBox.Checked && !angleCheckBox.Checked)
				{
					checkBox.Checked = true;
				}
				StoreSelection();
				extension.SetVisibleLayouts();
				seatImageEditor.RefreshSeatImages();
				UpdateVisibility();
				updating = false;
			}
		}

		private void ElementsComboBoxImage_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Prevents re-entry if applying the seat changes the selection again.
			if (!comboUpdating)
			{
				comboUpdating = true;
				seatImageEditor.ApplySelectedSeat();
				RefreshElementType();
				comboUpdating = false;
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

		/// <summary>
		/// Texts, positions and sizes come from the control's resources through ApplyResources, and
		/// layout stays suspended while controls are added.
		/// </summary>
		private void InitializeComponent()
		{
			components = new Container();
			System.ComponentModel.ComponentResourceManager componentResourceManager = new System.ComponentModel.ComponentResourceManager(typeof(ComponentTypeDialog));
			connectingElementGroupBox = new GroupBox();
			infoLabel = new Label();
			stiffenerCheckBox = new CheckBox();
			seatsCheckBox = new CheckBox();
			angleCheckBox = new CheckBox();
			plateCheckBox = new CheckBox();
			typeConnectionLabel = new Label();
			elementsComboBoxImage = new ImageComboBox();
			materialComboBox = new ComboBox();
			elemsMaterCheckBox = new CheckBox();
			connectingElementGroupBox.SuspendLayout();
			SuspendLayout();
			connectingElementGroupBox.Controls.Add(infoLabel);
			connectingElementGroupBox.Controls.Add(stiffenerCheckBox);
			connectingElementGroupBox.Controls.Add(seatsCheckBox);
			connectingElementGroupBox.Controls.Add(angleCheckBox);
			connectingElementGroupBox.Controls.Add(plateCheckBox);
			connectingElementGroupBox.Controls.Add(typeConnectionLabel);
			connectingElementGroupBox.Controls.Add(elementsComboBoxImage);
			componentResourceManager.ApplyResources(connectingElementGroupBox, "ConnectingElementGroupBox");
			connectingElementGroupBox.Name = "ConnectingElementGroupBox";
			connectingElementGroupBox.TabStop = false;
			componentResourceManager.ApplyResources(infoLabel, "infoLabel");
			infoLabel.BorderStyle = BorderStyle.FixedSingle;
			infoLabel.Name = "infoLabel";
			componentResourceManager.ApplyResources(stiffenerCheckBox, "StiffenerCheckBox");
			stiffenerCheckBox.Name = "StiffenerCheckBox";
			stiffenerCheckBox.UseVisualStyleBackColor = true;
			stiffenerCheckBox.CheckedChanged += StiffenerCheckBox_CheckedChanged;
			componentResourceManager.ApplyResources(seatsCheckBox, "SeatsCheckBox");
			seatsCheckBox.Name = "SeatsCheckBox";
			seatsCheckBox.UseVisualStyleBackColor = true;
			seatsCheckBox.CheckedChanged += SeatsCheckBox_CheckedChanged;
			componentResourceManager.ApplyResources(angleCheckBox, "AngleCheckBox");
			angleCheckBox.Name = "AngleCheckBox";
			angleCheckBox.UseVisualStyleBackColor = true;
			angleCheckBox.CheckedChanged += AngleCheckBox_CheckedChanged;
			componentResourceManager.ApplyResources(plateCheckBox, "PlateCheckBox");
			plateCheckBox.Name = "PlateCheckBox";
			plateCheckBox.UseVisualStyleBackColor = true;
			plateCheckBox.CheckedChanged += PlateCheckBox_CheckedChanged;
			componentResourceManager.ApplyResources(typeConnectionLabel, "TypeConnectionLabel");
			typeConnectionLabel.Name = "TypeConnectionLabel";
			elementsComboBoxImage.DrawMode = DrawMode.OwnerDrawFixed;
			elementsComboBoxImage.DropDownHeight = 240;
			elementsComboBoxImage.DropDownStyle = ComboBoxStyle.DropDownList;
			elementsComboBoxImage.FormattingEnabled = true;
			componentResourceManager.ApplyResources(elementsComboBoxImage, "ElementsComboBoxImage");
			elementsComboBoxImage.Name = "ElementsComboBoxImage";
			elementsComboBoxImage.SelectedIndexChanged += ElementsComboBoxImage_SelectedIndexChanged;
			materialComboBox.FormattingEnabled = true;
			componentResourceManager.ApplyResources(materialComboBox, "MaterialComboBox");
			materialComboBox.Name = "MaterialComboBox";
			componentResourceManager.ApplyResources(elemsMaterCheckBox, "elemsMaterCheckBox");
			elemsMaterCheckBox.Name = "elemsMaterCheckBox";
			elemsMaterCheckBox.UseVisualStyleBackColor = true;
			componentResourceManager.ApplyResources(this, "$this");
			base.AutoScaleMode = AutoScaleMode.Font;
			Controls.Add(elemsMaterCheckBox);
			Controls.Add(materialComboBox);
			Controls.Add(connectingElementGroupBox);
			base.Name = "UsrCtrlComponentType";
			connectingElementGroupBox.ResumeLayout(false);
			connectingElementGroupBox.PerformLayout();
			ResumeLayout(false);
			PerformLayout();
		}
	}
}
