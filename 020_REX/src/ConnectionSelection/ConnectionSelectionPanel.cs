/*
 * Builds the image combo of connection layouts for the element type chosen in the extension's
 * element selector, and writes the chosen layout back into the joint data. The constructor checks
 * both image-name lists and takes the joint data from the extension. SetSelectionCombo must supply
 * the combo before RefreshOptions or ApplySelection runs. RefreshOptions fills the combo and the
 * picture from the element type and the symmetrical flag, then picks a default item.
 * ApplySelection turns the selected index into stiffener lengths and into which left and right
 * plates or angles exist, then calls RefreshOptions to rebuild the list.
 */
namespace ConnectionSelection
{
	using App.SteelConnection;
	using REX.Common;
	using REX.Common.Engine.Controls;
	using REX.DSteelConnB2G.Properties;
	using REX.DSteelConnBeamData;
	using System;
	using System.Drawing;
	using System.Windows.Forms;
	using ImageComboControls;
	
	internal partial class ConnectionSelectionPanel
	{
		/// <summary>
		/// RefreshOptions uses the numeric element type as an index into the picture list, so this
		/// count bounds the type values it can show.
		/// </summary>
		private const int ImageCount = 22;

		private const int ComboImageCount = 22;

		private SteelConnectionExtension extension;

		private PictureBox pictureBox;

		private ImageComboBox selectionCombo;

		private Data data;

		private string[] images;

		private string[] comboImages;

		public ConnectionSelectionPanel(REXExtension Ext, PictureBox m_Pict, string[] img, string[] combos)
		{
			this.pictureBox = m_Pict;
			// A wrong count throws before the lists, extension or data are stored, so the panel
			// cannot be used.
			if (img.Length != ImageCount)
			{
				string str = string.Concat("I expected image list length: ", ImageCount, ", but very unfortunatelly the length I have is: ", img.Length);
				throw new Exception(str);
			}
			else
			{
				this.images = img;
				if (combos.Length != ComboImageCount)
				{
					string str2 = string.Concat("I expected image list length: ", ComboImageCount, ", but very unfortunatelly the length I have is: ", combos.Length);
					throw new Exception(str2);
				}
				else
				{
					this.comboImages = combos;
					// The cast throws InvalidCastException when Ext is not a
					// SteelConnectionExtension. The joint data is fetched once here and shared by
					// every later refresh and apply.
					this.extension = (SteelConnectionExtension)Ext;
					this.data = this.extension.GetJointData();
					return;
				}
			}
		}

		/// <summary>
		/// Only the reference is stored. RefreshOptions and ApplySelection dereference this field,
		/// so this must be called before either of them.
		/// </summary>
		public void SetSelectionCombo(ref ImageComboBox combo)
		{
			this.selectionCombo = combo;
		}

		/// <summary>
		/// Returns true for exactly the stiffener and seat types that RefreshOptions gives their
		/// own option set. Every other type falls to the single-image default.
		/// </summary>
		public bool IsStiffenedType()
		{
			Data.ElemTypeG elemTypeG = this.extension.GetSelectElementControl().ElementSelector.GetElementType();
			switch (elemTypeG)
			{
				case Data.ElemTypeG.r_stiff_short:
				case Data.ElemTypeG.r_stiff_long:
				case Data.ElemTypeG.l_stiff_short_r_stiff_short:
				case Data.ElemTypeG.l_stiff_short_r_stiff_long:
				case Data.ElemTypeG.l_stiff_long_r_stiff_short:
				case Data.ElemTypeG.l_stiff_long_r_stiff_long:
				case Data.ElemTypeG.l_seats_r_seats_angles:
				case Data.ElemTypeG.l_seats_angles_r_seats:
				case Data.ElemTypeG.l_seats_angles_r_seats_angles:
				case Data.ElemTypeG.l_seats_plates_r_seats_plates:
				case Data.ElemTypeG.l_seats_plates_r_seats:
				case Data.ElemTypeG.l_seats_r_seats_plates:
				{
					return true;
				}
			}
			return false;
		}

		public void RefreshOptions()
		{
			// Items and images are cleared together so that item i keeps pointing at image i of
			// the freshly filled list.
			this.selectionCombo.Items.Clear();
			this.selectionCombo.GetImageList().ImageSize = new System.Drawing.Size(55, 55);
			this.selectionCombo.GetImageList().Images.Clear();
			Data.ElemTypeG elemTypeG = this.extension.GetSelectElementControl().ElementSelector.GetElementType();
			ConnectionSelectionPanel.ImageLoader imageLoader = new ConnectionSelectionPanel.ImageLoader(Resources.ResourceManager.GetObject);
			// The element type's number indexes the images list directly; for example, type value
			// 5 shows images[5].
			this.pictureBox.BackgroundImage = (Image)imageLoader(this.images[(int)elemTypeG]);
			switch (elemTypeG)
			{
				case Data.ElemTypeG.r_stiff_short:
				case Data.ElemTypeG.r_stiff_long:
				{
					// Two options. When no left beam exists, ApplySelection sets the right
					// stiffener long for index 1 and short for index 0.
					this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[2]));
					this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[3]));
					this.selectionCombo.Items.Add(new ImageComboItem(0));
					this.selectionCombo.Items.Add(new ImageComboItem(1));
					break;
				}
				case Data.ElemTypeG.l_seats_r_seats_angles:
				case Data.ElemTypeG.l_seats_angles_r_seats:
				case Data.ElemTypeG.l_seats_angles_r_seats_angles:
				{
					// Asymmetric seats offer three items whose order matches ApplySelection's seat
					// switch: 0 is right only, 1 is left only and 2 is both. Symmetric seats offer
					// one item, which ApplySelection treats as both sides.
					if (!this.data.Selection.symmetrical)
					{
						this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[13]));
						this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[14]));
						this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[15]));
						this.selectionCombo.Items.Add(new ImageComboItem(0));
						this.selectionCombo.Items.Add(new ImageComboItem(1));
						this.selectionCombo.Items.Add(new ImageComboItem(2));
					}
					else
					{
						this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[15]));
						this.selectionCombo.Items.Add(new ImageComboItem(0));
					}
					break;
				}
				case Data.ElemTypeG.l_seats_plates_r_seats_plates:
				case Data.ElemTypeG.l_seats_plates_r_seats:
				case Data.ElemTypeG.l_seats_r_seats_plates:
				{
					if (!this.data.Selection.symmetrical)
					{
						// Same three-item layout as the angle seats, but the plate images are
						// added in descending resource order.
						this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[21]));
						this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[20]));
						this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[19]));
						this.selectionCombo.Items.Add(new ImageComboItem(0));
						this.selectionCombo.Items.Add(new ImageComboItem(1));
						this.selectionCombo.Items.Add(new ImageComboItem(2));
					}
					else
					{
						this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[19]));
						this.selectionCombo.Items.Add(new ImageComboItem(0));
					}
					break;
				}
				case Data.ElemTypeG.l_stiff_short_r_stiff_short:
				case Data.ElemTypeG.l_stiff_short_r_stiff_long:
				case Data.ElemTypeG.l_stiff_long_r_stiff_short:
				case Data.ElemTypeG.l_stiff_long_r_stiff_long:
				{
					// Asymmetric stiffeners give four items that ApplySelection decodes as
					// left/right: 0 short/short, 1 long/short, 2 short/long, 3 long/long.
					// Symmetric stiffeners give two items: 0 both short, 1 both long.
					if (!this.data.Selection.symmetrical)
					{
						this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[8]));
						this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[10]));
						this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[9]));
						this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[11]));
						this.selectionCombo.Items.Add(new ImageComboItem(0));
						this.selectionCombo.Items.Add(new ImageComboItem(1));
						this.selectionCombo.Items.Add(new ImageComboItem(2));
						this.selectionCombo.Items.Add(new ImageComboItem(3));
					}
					else
					{
						this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[8]));
						this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[11]));
						this.selectionCombo.Items.Add(new ImageComboItem(0));
						this.selectionCombo.Items.Add(new ImageComboItem(1));
					}
					break;
				}
				default:
				{
					// Any other type shows one item, using its own numeric value as the index into
					// comboImages.
					this.selectionCombo.GetImageList().Images.Add((Image)imageLoader(this.comboImages[(int)elemTypeG]));
					this.selectionCombo.Items.Add(new ImageComboItem(0));
					break;
				}
			}
			// Picks the default item for the current type. For example, asymmetric
			// l_stiff_long_r_stiff_short selects 1, which ApplySelection reads as a long left and
			// a short right stiffener.
			switch (elemTypeG)
			{
				case Data.ElemTypeG.r_stiff_long:
				case Data.ElemTypeG.l_stiff_long_r_stiff_short:
				case Data.ElemTypeG.l_seats_angles_r_seats:
				case Data.ElemTypeG.l_seats_plates_r_seats:
				{
					this.selectionCombo.SelectedIndex = 1;
					break;
				}
				case Data.ElemTypeG.l_stiff_short_r_stiff_long:
				{
					this.selectionCombo.SelectedIndex = 2;
					break;
				}
				default:
				{
					this.selectionCombo.SelectedIndex = 0;
					break;
				}
			}
			// These two types are set after the switch because their index depends on symmetry.
			// The both-sides item is 2 for seats and 3 for stiffeners in the longer asymmetric
			// lists, but 0 or 1 in the shorter symmetric lists.
			if (!this.data.Selection.symmetrical)
			{
				if (elemTypeG == Data.ElemTypeG.l_seats_angles_r_seats_angles || elemTypeG == Data.ElemTypeG.l_seats_plates_r_seats_plates)
				{
					this.selectionCombo.SelectedIndex = 2;
				}
				if (elemTypeG == Data.ElemTypeG.l_stiff_long_r_stiff_long)
				{
					this.selectionCombo.SelectedIndex = 3;
				}
			}
			else
			{
				if (elemTypeG == Data.ElemTypeG.l_seats_angles_r_seats_angles || elemTypeG == Data.ElemTypeG.l_seats_plates_r_seats_plates)
				{
					this.selectionCombo.SelectedIndex = 0;
				}
				if (elemTypeG == Data.ElemTypeG.l_stiff_long_r_stiff_long)
				{
					this.selectionCombo.SelectedIndex = 1;
				}
			}
			this.selectionCombo.Refresh();
		}

		public void ApplySelection()
		{
			Data.SelectionParams.StiffType stiffType;
			// -1 means no item is selected, so nothing is written and the combo is not rebuilt.
			int positionIndex = this.selectionCombo.SelectedIndex;
			if (positionIndex == -1)
			{
				return;
			}
			Data.SelectionParams selection = this.data.Selection;
			// With a left beam and no symmetry, index 1 or 3 makes the left stiffener long and
			// index 2 or 3 makes the right one long. For example, index 2 gives a short left and a
			// long right stiffener.
			if (selection.stiff && selection.beamExistLeft)
			{
				if (!selection.symmetrical)
				{
					if (positionIndex == 1 || positionIndex == 3)
					{
						stiffType = Data.SelectionParams.StiffType.stiff_long;
					}
					else
					{
						stiffType = Data.SelectionParams.StiffType.stiff_short;
					}
					selection.stiffLeft = stiffType;
					if (positionIndex == 2 || positionIndex == 3)
					{
						stiffType = Data.SelectionParams.StiffType.stiff_long;
					}
					else
					{
						stiffType = Data.SelectionParams.StiffType.stiff_short;
					}
					selection.stiffRight = stiffType;
				}
				else
				{
					// Symmetric lists have two items, so index 1 makes both sides long and index 0
					// makes both short.
					if (positionIndex == 1)
					{
						stiffType = Data.SelectionParams.StiffType.stiff_long;
					}
					else
					{
						stiffType = Data.SelectionParams.StiffType.stiff_short;
					}
					selection.stiffLeft = stiffType;
					selection.stiffRight = stiffType;
				}
			}
			// Without a left beam only the right stiffener is written: index 1 is long and any
			// other index is short.
			if (selection.stiff && !selection.beamExistLeft)
			{
				if (positionIndex == 1)
				{
					stiffType = Data.SelectionParams.StiffType.stiff_long;
				}
				else
				{
					stiffType = Data.SelectionParams.StiffType.stiff_short;
				}
				selection.stiffRight = stiffType;
			}
			if (selection.seat && selection.plate && selection.beamExistLeft)
			{
				// Symmetric layouts always take case 2 whatever the index, so both plates exist.
				// Otherwise 0 keeps only the right plate and 1 only the left.
				switch (selection.symmetrical ? 2 : positionIndex)
				{
					case 0:
					{
						this.data.PlateLeft.exist = false;
						this.data.PlateRight.exist = true;
						break;
					}
					case 1:
					{
						this.data.PlateLeft.exist = true;
						this.data.PlateRight.exist = false;
						break;
					}
					case 2:
					{
						this.data.PlateLeft.exist = true;
						this.data.PlateRight.exist = true;
						break;
					}
				}
			}
			if (selection.seat && selection.angle && selection.beamExistLeft)
			{
				// Same index mapping as the plate switch, applied to the seat angles.
				switch (selection.symmetrical ? 2 : positionIndex)
				{
					case 0:
					{
						this.data.AngleLeft.exist = false;
						this.data.AngleRight.exist = true;
						break;
					}
					case 1:
					{
						this.data.AngleLeft.exist = true;
						this.data.AngleRight.exist = false;
						break;
					}
					case 2:
					{
						this.data.AngleLeft.exist = true;
						this.data.AngleRight.exist = true;
						break;
					}
				}
			}
			// Without seats, plates or angles on a joint with a left beam exist on both sides
			// whatever the combo index.
			if (!selection.seat && selection.plate && selection.beamExistLeft)
			{
				this.data.PlateRight.exist = true;
				this.data.PlateLeft.exist = true;
			}
			if (!selection.seat && selection.angle && selection.beamExistLeft)
			{
				this.data.AngleRight.exist = true;
				this.data.AngleLeft.exist = true;
			}
			// Runs after every branch above, so a joint without a left beam never keeps a left
			// plate or angle.
			if (!selection.beamExistLeft)
			{
				this.data.AngleLeft.exist = false;
				this.data.PlateLeft.exist = false;
			}
			// Rebuilds the combo from the updated data, which also resets SelectedIndex to the
			// type's default.
			this.RefreshOptions();
		}
	}
}
