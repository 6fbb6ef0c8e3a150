/*
 * Prepares 55×55 thumbnails for three two-item image combos and picks the background picture for
 * one side of a seat connection. The constructor loads six thumbnails from the resource manager.
 * UpdateCombos mirrors them for the left and down flags, puts them into the combos and caches that
 * side's upper and lower seat parameters. UpdateBackgroundImage reads those cached seats, so it
 * must run after UpdateCombos. It turns four fixing flags into one of sixteen background names.
 */
namespace SteelConnectionImages
{
	using REX.Common.Engine.Controls;
	using REX.DSteelConnBeamData;
	using System;
	using System.Drawing;
	using System.Resources;
	using System.Windows.Forms;
	using ImageComboControls;
	
	internal class ConnectionImageSet
	{
		/// <summary>
		/// The thumbnails are used in pairs, 0–1, 2–3 and 4–5, one pair per combo, so exactly six
		/// are required.
		/// </summary>
		private const int ComboImageCount = 6;

		private PictureBox pictureBox;

		private Data data;

		private Data.SeatParams upperSeat;

		private Data.SeatParams lowerSeat;

		private string[] backgroundImages;

		/// <summary>
		/// Public and changed in place by UpdateCombos, so any reader sees the flipped images.
		/// </summary>
		public ImageList Thumbnails;

		/// <summary>
		/// Chooses SeatLeft or SeatRight in UpdateCombos and mirrors the thumbnails horizontally.
		/// </summary>
		private bool isLeft;

		/// <summary>
		/// Mirrors the thumbnails vertically in UpdateCombos.
		/// </summary>
		private bool isDown;

		private ResourceManager resourceManager;

		public ConnectionImageSet(PictureBox m_Pict, string[] up_img, string[] combos, bool isLeft, bool isDown, ResourceManager ResourceManager)
		{
			this.pictureBox = m_Pict;
			this.isLeft = isLeft;
			this.isDown = isDown;
			this.resourceManager = ResourceManager;
			// Not length-checked here. UpdateBackgroundImage reads indices 0 through 15, so the
			// array needs sixteen names.
			this.backgroundImages = up_img;
			if (combos.Length != ComboImageCount)
			{
				string str = string.Concat("I expected image list length: ", ComboImageCount, ", but very unfortunatelly the length I have is: ", combos.Length);
				throw new Exception(str);
			}
			else
			{
				this.Thumbnails = new ImageList();
				// The 55×55 size matches the size UpdateCombos sets on each combo's own image
				// list.
				this.Thumbnails.ColorDepth = ColorDepth.Depth24Bit;
				Size size = new Size(55, 55);
				this.Thumbnails.ImageSize = size;
				for (int i = 0; i < combos.Length; i++)
				{
					// Each named resource must be an Image; otherwise the cast throws
					// InvalidCastException.
					this.Thumbnails.Images.Add((Image)this.resourceManager.GetObject(combos[i]));
				}
				return;
			}
		}

		public void UpdateCombos(ref ImageComboBox firstCombo, ref ImageComboBox secondCombo, ref ImageComboBox thirdCombo, Data data, Data.SeatParams seatParams)
		{
			this.data = data;
			// Takes the upper and lower seat of the side chosen by isLeft. UpdateBackgroundImage
			// reads only these two fields.
			this.upperSeat = (this.isLeft ? this.data.SeatLeft.upper : this.data.SeatRight.upper);
			this.lowerSeat = (this.isLeft ? this.data.SeatLeft.lower : this.data.SeatRight.lower);
			// FlipNone when a flag is false makes RotateFlip do nothing on that axis. Pair 0–1
			// follows isDown, pair 2–3 follows isLeft and pair 4–5 follows both.
			RotateFlipType rotateFlipType = (this.isDown ? RotateFlipType.RotateNoneFlipY : RotateFlipType.RotateNoneFlipNone);
			RotateFlipType rotateFlipType1 = (this.isLeft ? RotateFlipType.RotateNoneFlipX : RotateFlipType.RotateNoneFlipNone);
			// The thumbnail is copied into a new Bitmap, RotateFlip is called on the copy, and
			// the copy is then stored back in the list.
			Bitmap bitmap0 = new Bitmap(this.Thumbnails.Images[0]);
			// The flipped copy replaces the stored thumbnail, so each call flips again; two calls
			// with the same flags bring back the original orientation.
			bitmap0.RotateFlip(rotateFlipType);
			this.Thumbnails.Images[0] = bitmap0;
			Bitmap bitmap1 = new Bitmap(this.Thumbnails.Images[1]);
			bitmap1.RotateFlip(rotateFlipType);
			this.Thumbnails.Images[1] = bitmap1;
			Bitmap bitmap2 = new Bitmap(this.Thumbnails.Images[2]);
			bitmap2.RotateFlip(rotateFlipType1);
			this.Thumbnails.Images[2] = bitmap2;
			Bitmap bitmap3 = new Bitmap(this.Thumbnails.Images[3]);
			bitmap3.RotateFlip(rotateFlipType1);
			this.Thumbnails.Images[3] = bitmap3;
			Bitmap bitmap4 = new Bitmap(this.Thumbnails.Images[4]);
			bitmap4.RotateFlip(rotateFlipType);
			bitmap4.RotateFlip(rotateFlipType1);
			this.Thumbnails.Images[4] = bitmap4;
			Bitmap bitmap5 = new Bitmap(this.Thumbnails.Images[5]);
			bitmap5.RotateFlip(rotateFlipType);
			bitmap5.RotateFlip(rotateFlipType1);
			this.Thumbnails.Images[5] = bitmap5;
			// Each combo's item i refers to image i of its list, so the image pair is added
			// alongside its two items.
			firstCombo.Items.Clear();
			firstCombo.GetImageList().ImageSize = new Size(55, 55);
			firstCombo.GetImageList().Images.Add(this.Thumbnails.Images[0]);
			firstCombo.GetImageList().Images.Add(this.Thumbnails.Images[1]);
			firstCombo.Items.Add(new ImageComboItem(0));
			firstCombo.Items.Add(new ImageComboItem(1));
			secondCombo.Items.Clear();
			secondCombo.GetImageList().ImageSize = new Size(55, 55);
			secondCombo.GetImageList().Images.Add(this.Thumbnails.Images[2]);
			secondCombo.GetImageList().Images.Add(this.Thumbnails.Images[3]);
			secondCombo.Items.Add(new ImageComboItem(0));
			secondCombo.Items.Add(new ImageComboItem(1));
			thirdCombo.Items.Clear();
			thirdCombo.GetImageList().ImageSize = new Size(55, 55);
			thirdCombo.GetImageList().Images.Add(this.Thumbnails.Images[4]);
			thirdCombo.GetImageList().Images.Add(this.Thumbnails.Images[5]);
			thirdCombo.Items.Add(new ImageComboItem(0));
			thirdCombo.Items.Add(new ImageComboItem(1));
		}

		public void UpdateBackgroundImage()
		{
			// Each of the four fixings counts as set when it is not none, giving a four-bit index:
			// upper joint2main 8, upper joint2beam 4, lower joint2main 2, lower joint2beam 1. For
			// example, only upper joint2main and lower joint2beam set gives 8 + 1 = 9.
			if (this.upperSeat.joint2main == Data.FixType.none)
			{
				if (this.upperSeat.joint2beam == Data.FixType.none)
				{
					if (this.lowerSeat.joint2main == Data.FixType.none)
					{
						if (this.lowerSeat.joint2beam == Data.FixType.none)
						{
							this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[0]);
							return;
						}
						else
						{
							this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[1]);
							return;
						}
					}
					else if (this.lowerSeat.joint2beam == Data.FixType.none)
					{
						this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[2]);
						return;
					}
					else
					{
						this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[3]);
						return;
					}
				}
				else if (this.lowerSeat.joint2main == Data.FixType.none)
				{
					if (this.lowerSeat.joint2beam == Data.FixType.none)
					{
						this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[4]);
						return;
					}
					else
					{
						this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[5]);
						return;
					}
				}
				else if (this.lowerSeat.joint2beam == Data.FixType.none)
				{
					this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[6]);
					return;
				}
				else
				{
					this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[7]);
					return;
				}
			}
			else if (this.upperSeat.joint2beam == Data.FixType.none)
			{
				if (this.lowerSeat.joint2main == Data.FixType.none)
				{
					if (this.lowerSeat.joint2beam == Data.FixType.none)
					{
						// Upper joint2main set and everything else none gives index 8.
						this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[8]);
						return;
					}
					else
					{
						this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[9]);
						return;
					}
				}
				else if (this.lowerSeat.joint2beam == Data.FixType.none)
				{
					this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[10]);
					return;
				}
				else
				{
					this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[11]);
					return;
				}
			}
			else if (this.lowerSeat.joint2main == Data.FixType.none)
			{
				if (this.lowerSeat.joint2beam == Data.FixType.none)
				{
					// Both upper fixings set and no lower fixing gives index 12.
					this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[12]);
					return;
				}
				else
				{
					this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[13]);
					return;
				}
			}
			else if (this.lowerSeat.joint2beam == Data.FixType.none)
			{
				this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[14]);
				return;
			}
			else
			{
				// All four fixings set gives the last name, index 15.
				this.pictureBox.BackgroundImage = (Image)this.resourceManager.GetObject(this.backgroundImages[15]);
				return;
			}
		}
	}
}
