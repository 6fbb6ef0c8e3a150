/*
 * Runs a WinForms panel where the user picks the connecting elements of a steel beam connection:
 * plate, angle, stiffener and seat. It writes those choices into the joint Data shared through the
 * extension. SetLayout binds the image combo to the selection panel, and SetDialog loads the check
 * boxes from data.Selection. Each check box handler then keeps the boxes in a valid combination,
 * sets the left and right exist flags, stores the selection and refreshes layouts, options and
 * visibility. GetElementType turns the stored flags into one ElemTypeG, which the combo handler
 * uses to recompute stiffener widths.
 */
using REX;
using REX.Common;
using REX.Common.Robot.Tools;
using REX.DSteelConnBeamData;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ImageComboControls;
using SteelConnectionHelpers;
using ConnectionSelection;
using LayoutHelpers;
using App.SteelConnection;
namespace SteelConnectionDialogs
{
	internal class ConnectingElementDialog : REXExtensionControl, RassExtensionDialInterface
	{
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

		private Label label2;

		private Label label1;

		/// <summary>
		/// Joint data fetched from the extension at construction, so the parameterless constructor
		/// leaves it, extension and selectionPanel null.
		/// </summary>
		private Data data;

		private REXDFM dfm;

		private SteelConnectionExtension extension;

		/// <summary>
		/// Re-entry guard, because the handlers set Checked on other boxes, which raises their
		/// CheckedChanged. While the flag is true those nested events do nothing, and SetDialog
		/// uses it to load values without triggering the handlers.
		/// </summary>
		private bool updatingChecks;

		/// <summary>
		/// Same guard for the image combo, so a selection change raised while one is already being
		/// handled is ignored.
		/// </summary>
		private bool updatingCombo;

		private ConnectionSelectionPanel selectionPanel;

		public ConnectingElementDialog()
		{
			InitializeComponent();
		}

		public ConnectingElementDialog(REXExtension Ext, ConnectionSelectionPanel bMgr)
			: base(Ext)
		{
			InitializeComponent();
			selectionPanel = bMgr;
			// The host extension must be a SteelConnectionExtension, or this cast throws
			// InvalidCastException.
			extension = (SteelConnectionExtension)ThisExtension;
			data = extension.GetJointData();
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
			ComponentResourceManager resources = new ComponentResourceManager(typeof(ConnectingElementDialog));
			connectingElementGroupBox = new GroupBox();
			label2 = new Label();
			label1 = new Label();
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
			connectingElementGroupBox.Controls.Add(label2);
			connectingElementGroupBox.Controls.Add(label1);
			connectingElementGroupBox.Controls.Add(stiffenerCheckBox);
			connectingElementGroupBox.Controls.Add(seatsCheckBox);
			connectingElementGroupBox.Controls.Add(angleCheckBox);
			connectingElementGroupBox.Controls.Add(plateCheckBox);
			connectingElementGroupBox.Controls.Add(typeConnectionLabel);
			connectingElementGroupBox.Controls.Add(elementsComboBoxImage);
			resources.ApplyResources(connectingElementGroupBox, "ConnectingElementGroupBox");
			connectingElementGroupBox.Name = "ConnectingElementGroupBox";
			connectingElementGroupBox.TabStop = false;
			resources.ApplyResources(label2, "label2");
			label2.Name = "label2";
			resources.ApplyResources(label1, "label1");
			label1.Name = "label1";
			resources.ApplyResources(stiffenerCheckBox, "StiffenerCheckBox");
			stiffenerCheckBox.Name = "StiffenerCheckBox";
			stiffenerCheckBox.UseVisualStyleBackColor = true;
			stiffenerCheckBox.CheckedChanged += StiffenerCheckBox_CheckedChanged;
			resources.ApplyResources(seatsCheckBox, "SeatsCheckBox");
			seatsCheckBox.Name = "SeatsCheckBox";
			seatsCheckBox.UseVisualStyleBackColor = true;
			seatsCheckBox.CheckedChanged += SeatsCheckBox_CheckedChanged;
			resources.ApplyResources(angleCheckBox, "AngleCheckBox");
			angleCheckBox.Name = "AngleCheckBox";
			angleCheckBox.UseVisualStyleBackColor = true;
			angleCheckBox.CheckedChanged += AngleCheckBox_CheckedChanged;
			resources.ApplyResources(plateCheckBox, "PlateCheckBox");
			plateCheckBox.Name = "PlateCheckBox";
			plateCheckBox.UseVisualStyleBackColor = true;
			plateCheckBox.CheckedChanged += PlateCheckBox_CheckedChanged;
			resources.ApplyResources(typeConnectionLabel, "TypeConnectionLabel");
			typeConnectionLabel.Name = "TypeConnectionLabel";
			elementsComboBoxImage.DrawMode = DrawMode.OwnerDrawFixed;
			elementsComboBoxImage.DropDownHeight = 240;
			elementsComboBoxImage.DropDownStyle = ComboBoxStyle.DropDownList;
			elementsComboBoxImage.FormattingEnabled = true;
			resources.ApplyResources(elementsComboBoxImage, "ElementsComboBoxImage");
			elementsComboBoxImage.Name = "ElementsComboBoxImage";
			elementsComboBoxImage.SelectedIndexChanged += ElementsComboBoxImage_SelectedIndexChanged;
			materialComboBox.FormattingEnabled = true;
			resources.ApplyResources(materialComboBox, "MaterialComboBox");
			materialComboBox.Name = "MaterialComboBox";
			resources.ApplyResources(elemsMaterCheckBox, "elemsMaterCheckBox");
			elemsMaterCheckBox.Name = "elemsMaterCheckBox";
			elemsMaterCheckBox.UseVisualStyleBackColor = true;
			resources.ApplyResources(this, "$this");
			AutoScaleMode = AutoScaleMode.Font;
			Controls.Add(elemsMaterCheckBox);
			Controls.Add(materialComboBox);
			Controls.Add(connectingElementGroupBox);
			Name = "UsrCtrlComponentType";
			connectingElementGroupBox.ResumeLayout(false);
			connectingElementGroupBox.PerformLayout();
			ResumeLayout(false);
			PerformLayout();
		}

		public void SetLayout()
		{
			LayoutHelper.ApplyLayout((SteelConnectionExtension)ThisExtension, this);
			// Passed by ref so the selection panel can fill or replace the combo it manages.
			selectionPanel.SetSelectionCombo(ref elementsComboBoxImage);
		}

		public void SetDialog()
		{
			UpdateVisibility();
			// Stiffeners and seats are offered only for web connections; for flanges only plate
			// and angle stay visible.
			stiffenerCheckBox.Visible = (data.Selection.beamType == Data.SelectionParams.BeamType.web);
			seatsCheckBox.Visible = (data.Selection.beamType == Data.SelectionParams.BeamType.web);
			// Set before loading the stored flags so the handlers don't rewrite data or force
			// boxes back on while the dialog is being filled.
			updatingChecks = true;
			plateCheckBox.Checked = data.Selection.plate;
			angleCheckBox.Checked = data.Selection.angle;
			stiffenerCheckBox.Checked = data.Selection.stiff;
			seatsCheckBox.Checked = data.Selection.seat;
			updatingChecks = false;
			updatingCombo = false;
			selectionPanel.RefreshOptions();
			extension.SetVisibleLayouts();
			// Plate, stiffener and seat stay editable only for these four code values; the angle
			// box is never disabled here.
			bool enabled = data.Global.code == Data.JointCodeNumber.EURO2004 || data.Global.code == Data.JointCodeNumber.EURO2004_POL || data.Global.code == Data.JointCodeNumber.EURO2004_FRA || data.Global.code == Data.JointCodeNumber.PN03200;
			plateCheckBox.Enabled = enabled;
			stiffenerCheckBox.Enabled = enabled;
			seatsCheckBox.Enabled = enabled;
		}

		public void SetData()
		{
			StoreSelection();
		}

		public bool CanClose()
		{
			return true;
		}

		/// <summary>
		/// For symmetrical joints, copies the right-side choice onto the left before reloading the
		/// dialog. For example, with angle and seat on and AngleRight.exist false, AngleLeft.exist
		/// becomes false and angle is cleared, so GetElementType falls through to the seats-only
		/// result.
		/// </summary>
		public void UpdateSelection()
		{
			Data.SelectionParams selection = data.Selection;
			if (selection.symmetrical && selection.stiff)
			{
				selection.stiffLeft = selection.stiffRight;
			}
			if (selection.symmetrical && selection.angle && selection.seat)
			{
				data.AngleLeft.exist = data.AngleRight.exist;
				if (!data.AngleRight.exist)
				{
					selection.angle = false;
				}
			}
			if (selection.symmetrical && selection.plate && selection.seat)
			{
				data.PlateLeft.exist = data.PlateRight.exist;
				if (!data.PlateRight.exist)
				{
					selection.plate = false;
				}
			}
			SetDialog();
		}

		/// <summary>
		/// Tests the cases in order and returns the first match, so angle wins over plate, plate
		/// over stiffener, and stiffener over seat-only. For example, a web beam with no left beam
		/// and angle plus seat gives r_seats_angles.
		/// </summary>
		public Data.ElemTypeG GetElementType()
		{
			if (data.Selection.beamType == Data.SelectionParams.BeamType.web && !data.Selection.beamExistLeft)
			{
				if (data.Selection.angle && !data.Selection.seat)
				{
					return Data.ElemTypeG.r_angles_web;
				}
				if (data.Selection.angle && data.Selection.seat)
				{
					return Data.ElemTypeG.r_seats_angles;
				}
				if (data.Selection.plate && !data.Selection.seat)
				{
					return Data.ElemTypeG.r_plates_web;
				}
				if (data.Selection.plate && data.Selection.seat)
				{
					return Data.ElemTypeG.r_seats_plates;
				}
				if (data.Selection.stiff && data.Selection.stiffRight == Data.SelectionParams.StiffType.long_s)
				{
					return Data.ElemTypeG.r_stiff_long;
				}
				if (data.Selection.stiff && data.Selection.stiffRight == Data.SelectionParams.StiffType.short_s)
				{
					return Data.ElemTypeG.r_stiff_short;
				}
				if (data.Selection.seat && !data.Selection.angle)
				{
					return Data.ElemTypeG.r_seats;
				}
			}
			// With a beam on the left too, the seat combinations also use the exist flags to tell
			// which side carries the angle or plate.
			if (data.Selection.beamType == Data.SelectionParams.BeamType.web && data.Selection.beamExistLeft)
			{
				if (data.Selection.angle && !data.Selection.seat)
				{
					return Data.ElemTypeG.l_angles_r_angles_web;
				}
				if (data.Selection.angle && data.AngleLeft.exist && data.AngleRight.exist && data.Selection.seat)
				{
					return Data.ElemTypeG.l_seats_angles_r_seats_angles;
				}
				if (data.Selection.angle && data.AngleLeft.exist && !data.AngleRight.exist && data.Selection.seat)
				{
					return Data.ElemTypeG.l_seats_angles_r_seats;
				}
				if (data.Selection.angle && !data.AngleLeft.exist && data.AngleRight.exist && data.Selection.seat)
				{
					return Data.ElemTypeG.l_seats_r_seats_angles;
				}
				if (data.Selection.plate && !data.Selection.seat)
				{
					return Data.ElemTypeG.l_plates_r_plates_web;
				}
				if (data.Selection.plate && data.PlateLeft.exist && data.PlateRight.exist && data.Selection.seat)
				{
					return Data.ElemTypeG.l_seats_plates_r_seats_plates;
				}
				if (data.Selection.plate && data.PlateLeft.exist && !data.PlateRight.exist && data.Selection.seat)
				{
					return Data.ElemTypeG.l_seats_plates_r_seats;
				}
				if (data.Selection.plate && !data.PlateLeft.exist && data.PlateRight.exist && data.Selection.seat)
				{
					return Data.ElemTypeG.l_seats_r_seats_plates;
				}
				if (data.Selection.stiff && data.Selection.stiffLeft == Data.SelectionParams.StiffType.long_s && data.Selection.stiffRight == Data.SelectionParams.StiffType.long_s)
				{
					return Data.ElemTypeG.l_stiff_long_r_stiff_long;
				}
				if (data.Selection.stiff && data.Selection.stiffLeft == Data.SelectionParams.StiffType.long_s && data.Selection.stiffRight == Data.SelectionParams.StiffType.short_s)
				{
					return Data.ElemTypeG.l_stiff_long_r_stiff_short;
				}
				if (data.Selection.stiff && data.Selection.stiffLeft == Data.SelectionParams.StiffType.short_s && data.Selection.stiffRight == Data.SelectionParams.StiffType.long_s)
				{
					return Data.ElemTypeG.l_stiff_short_r_stiff_long;
				}
				if (data.Selection.stiff && data.Selection.stiffLeft == Data.SelectionParams.StiffType.short_s && data.Selection.stiffRight == Data.SelectionParams.StiffType.short_s)
				{
					return Data.ElemTypeG.l_stiff_short_r_stiff_short;
				}
				if (data.Selection.seat && !data.Selection.angle)
				{
					return Data.ElemTypeG.l_seats_r_seats;
				}
			}
			// Flange connections consider only angle, then plate; stiff and seat flags are
			// ignored.
			if (data.Selection.beamType == Data.SelectionParams.BeamType.flange)
			{
				if (data.Selection.angle)
				{
					return Data.ElemTypeG.r_angles_flange;
				}
				if (data.Selection.plate)
				{
					return Data.ElemTypeG.r_plates;
				}
			}
			// Reached for combinations no branch covers, such as a flange with neither angle nor
			// plate, or a web stiffener whose type is neither long nor short.
			throw new Exception("Incoherent Data.Selection fields");
		}

		/// <summary>
		/// Copies the four box states into data.Selection; SetData and every check box handler rely
		/// on this to keep data in step with the screen.
		/// </summary>
		private void StoreSelection()
		{
			data.Selection.plate = plateCheckBox.Checked;
			data.Selection.angle = angleCheckBox.Checked;
			data.Selection.stiff = stiffenerCheckBox.Checked;
			data.Selection.seat = seatsCheckBox.Checked;
		}

		public void UpdateVisibility()
		{
			// The connection-type combo and its label appear only when the selection panel reports
			// a stiffened type.
			bool num = selectionPanel.IsStiffenedType();
			elementsComboBoxImage.Visible = num;
			typeConnectionLabel.Visible = num;
			RefreshLayout();
		}

		private void RefreshLayout()
		{
		}

		/// <summary>
		/// Checking the plate clears angle and stiffener and marks plates present on both sides.
		/// Unchecking it is undone unless seats are on, so at least one element stays selected.
		/// </summary>
		private void PlateCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			if (!updatingChecks)
			{
				updatingChecks = true;
				CheckBox checkBox = sender as CheckBox;
				if (checkBox.Checked)
				{
					angleCheckBox.Checked = false;
					stiffenerCheckBox.Checked = false;
					data.AngleLeft.exist = false;
					data.AngleRight.exist = false;
					data.PlateLeft.exist = true;
					data.PlateRight.exist = true;
				}
				else if (!seatsCheckBox.Checked)
				{
					// Setting Checked again raises this handler once more, but the guard flag
					// makes that call return at once.
					checkBox.Checked = true;
				}
				// Order matters: data is stored first so the layout, option and visibility
				// refreshes read the new selection.
				StoreSelection();
				extension.SetVisibleLayouts();
				selectionPanel.RefreshOptions();
				UpdateVisibility();
				updatingChecks = false;
			}
		}

		/// <summary>
		/// Mirrors the plate handler: angle and plate exclude each other, and angles are marked
		/// present on both sides.
		/// </summary>
		private void AngleCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			if (!updatingChecks)
			{
				updatingChecks = true;
				CheckBox checkBox = sender as CheckBox;
				if (checkBox.Checked)
				{
					plateCheckBox.Checked = false;
					stiffenerCheckBox.Checked = false;
					data.AngleLeft.exist = true;
					data.AngleRight.exist = true;
					data.PlateLeft.exist = false;
					data.PlateRight.exist = false;
				}
				else if (!seatsCheckBox.Checked)
				{
					checkBox.Checked = true;
				}
				StoreSelection();
				extension.SetVisibleLayouts();
				selectionPanel.RefreshOptions();
				UpdateVisibility();
				updatingChecks = false;
			}
		}

		/// <summary>
		/// A stiffener excludes plate, angle and seats. It can't be unchecked directly; it is
		/// cleared only when another box is checked.
		/// </summary>
		private void StiffenerCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			if (!updatingChecks)
			{
				updatingChecks = true;
				CheckBox checkBox = sender as CheckBox;
				if (checkBox.Checked)
				{
					plateCheckBox.Checked = false;
					angleCheckBox.Checked = false;
					seatsCheckBox.Checked = false;
					data.PlateLeft.exist = false;
					data.PlateRight.exist = false;
					data.AngleLeft.exist = false;
					data.AngleRight.exist = false;
				}
				else
				{
					checkBox.Checked = true;
				}
				StoreSelection();
				extension.SetVisibleLayouts();
				selectionPanel.RefreshOptions();
				UpdateVisibility();
				updatingChecks = false;
			}
		}

		/// <summary>
		/// Seats can be combined with a plate or angle but not with a stiffener. Unchecking seats
		/// is refused when neither plate nor angle is on.
		/// </summary>
		private void SeatsCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			if (!updatingChecks)
			{
				updatingChecks = true;
				CheckBox checkBox = sender as CheckBox;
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
				selectionPanel.RefreshOptions();
				UpdateVisibility();
				updatingChecks = false;
			}
		}

		private void ElementsComboBoxImage_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!updatingCombo)
			{
				updatingCombo = true;
				selectionPanel.ApplySelection();
				RefreshLayout();
				// For stiffened connections the stiffener widths on both sides are recomputed from
				// the new type, and SetE1 is called on the extension afterwards.
				if (stiffenerCheckBox.Checked)
				{
					switch (GetElementType())
					{
					case Data.ElemTypeG.r_stiff_long:
					case Data.ElemTypeG.l_stiff_long_r_stiff_long:
						// Long stiffener width is girder height minus both flange thicknesses and
						// the top and bottom cuts. For example, h 300, tf 10 and cuts 15 and 15
						// give 300 - 20 - 30 = 250.
						data.StiffRight.width.val = data.Girder.Dimens.h - 2.0 * data.Girder.Dimens.tf - data.StiffRight.cutsParams.top - data.StiffRight.cutsParams.bottom;
						data.StiffLeft.width.val = data.Girder.Dimens.h - 2.0 * data.Girder.Dimens.tf - data.StiffLeft.cutsParams.top - data.StiffLeft.cutsParams.bottom;
						break;
					case Data.ElemTypeG.r_stiff_short:
					case Data.ElemTypeG.l_stiff_short_r_stiff_short:
						// Short stiffener width is beam height minus the upper and lower cuts. For
						// example, h 200 with cuts 20 and 20 gives 160. Both sides are written
						// even for right-only types.
						data.StiffRight.width.val = data.BeamRight.Dimens.h - data.BeamParamsRight.cutUp - data.BeamParamsRight.cutDown;
						data.StiffLeft.width.val = data.BeamLeft.Dimens.h - data.BeamParamsLeft.cutUp - data.BeamParamsLeft.cutDown;
						break;
					case Data.ElemTypeG.l_stiff_long_r_stiff_short:
						data.StiffRight.width.val = data.BeamRight.Dimens.h - data.BeamParamsRight.cutUp - data.BeamParamsRight.cutDown;
						data.StiffLeft.width.val = data.Girder.Dimens.h - 2.0 * data.Girder.Dimens.tf - data.StiffLeft.cutsParams.top - data.StiffLeft.cutsParams.bottom;
						break;
					case Data.ElemTypeG.l_stiff_short_r_stiff_long:
						data.StiffRight.width.val = data.Girder.Dimens.h - 2.0 * data.Girder.Dimens.tf - data.StiffRight.cutsParams.top - data.StiffRight.cutsParams.bottom;
						data.StiffLeft.width.val = data.BeamLeft.Dimens.h - data.BeamParamsLeft.cutUp - data.BeamParamsLeft.cutDown;
						break;
					}
					((RassExtensionInterface)ThisExtension).SetE1();
				}
				updatingCombo = false;
			}
		}
	}
}
