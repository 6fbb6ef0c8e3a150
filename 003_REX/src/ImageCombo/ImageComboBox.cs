/*
 * Owner-draws a combo box so that each entry shows either an image from its image list or text
 * shifted right by the image width. Entries whose exact type is ImageComboItem can carry their own
 * colour, bold marking and image index. Any other item is drawn from its ToString text.
 */
namespace ImageCombo
{
	using System;
	using System.Drawing;
	using System.Windows.Forms;
	using REX.Common.Engine.Controls;
	using REX.DSteelConnColumnB.Data;
	
	
	
	
	internal class ImageComboBox : ComboBox
	{
		private ImageList imageList = new ImageList();

		/// <summary>
		/// OwnerDrawFixed makes WinForms call OnDrawItem for every entry, each at the same height.
		/// </summary>
		public ImageComboBox()
		{
			DrawMode = DrawMode.OwnerDrawFixed;
		}
		[System.Runtime.CompilerServices.SpecialName]
		public ImageList GetImageList()
		{
			return imageList;
		}

		[System.Runtime.CompilerServices.SpecialName]
		public void SetImageList(ImageList value)
		{
			imageList = value;
		}

		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			e.DrawBackground();
			// A negative index means there is no item to draw, so the control's own Text is drawn.
			if (e.Index < 0)
			{
				e.Graphics.DrawString(Text, e.Font, new SolidBrush(e.ForeColor), e.Bounds.Left + imageList.ImageSize.Width, e.Bounds.Top);
			}
			else if (Items[e.Index].GetType() == typeof(ImageComboItem))
			{
				ImageComboItem imageComboItem = (ImageComboItem)Items[e.Index];
				// A Transparent item colour counts as having no colour of its own and falls back
				// to the event's foreground colour.
				Color color = imageComboItem.ForeColor != Color.FromKnownColor(KnownColor.Transparent) ? imageComboItem.ForeColor : e.ForeColor;
				Font font = imageComboItem.Mark ? new Font(e.Font, FontStyle.Bold) : e.Font;
				// An item with an image shows only the image; its text, colour and bold font are
				// used only when ImageIndex is -1.
				if (imageComboItem.ImageIndex != -1)
				{
					GetImageList().Draw(e.Graphics, e.Bounds.Left, e.Bounds.Top, imageComboItem.ImageIndex);
				}
				else
				{
					e.Graphics.DrawString(imageComboItem.Text, font, new SolidBrush(color), e.Bounds.Left + imageList.ImageSize.Width, e.Bounds.Top);
				}
			}
			else
			{
				e.Graphics.DrawString(Items[e.Index].ToString(), e.Font, new SolidBrush(e.ForeColor), e.Bounds.Left + imageList.ImageSize.Width, e.Bounds.Top);
			}
			e.DrawFocusRectangle();
			base.OnDrawItem(e);
		}
	}
}
