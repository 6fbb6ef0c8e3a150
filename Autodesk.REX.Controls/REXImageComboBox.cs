// The program's own missing code: the image combo box of the module pages
// (Autodesk.REX.Controls.REXImageComboBox) and its item (REXImageComboBoxItem). Each item is drawn as its
// image (its own, or the one at its index in ImageList), followed by its text when it has one.
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.REX.Controls
{
	public class REXImageComboBoxItem
	{
		private int imageIndex = -1;
		private Image image;
		private string text = "";
		private string toolTipText = "";
		private object tag;

		public REXImageComboBoxItem()
		{
		}

		public REXImageComboBoxItem(int imageIndex)
		{
			this.imageIndex = imageIndex;
		}

		public REXImageComboBoxItem(string text, int imageIndex)
		{
			this.text = text ?? "";
			this.imageIndex = imageIndex;
		}

		public REXImageComboBoxItem(Image image, string toolTipText)
		{
			this.image = image;
			this.toolTipText = toolTipText ?? "";
		}

		/// <summary>The index of the item's picture in the combo box's ImageList; -1 for none.</summary>
		public int ImageIndex
		{
			get { return imageIndex; }
			set { imageIndex = value; }
		}

		/// <summary>The item's own picture (before ImageIndex).</summary>
		public Image Image
		{
			get { return image; }
			set { image = value; }
		}

		public string Text
		{
			get { return text; }
			set { text = value ?? ""; }
		}

		public string ToolTipText
		{
			get { return toolTipText; }
			set { toolTipText = value ?? ""; }
		}

		public object Tag
		{
			get { return tag; }
			set { tag = value; }
		}

		public override string ToString()
		{
			return text.Length > 0 ? text : toolTipText;
		}
	}

	public class REXImageComboBox : ComboBox
	{
		private ImageList imageList;

		public REXImageComboBox()
		{
			DrawMode = DrawMode.OwnerDrawFixed;
			DropDownStyle = ComboBoxStyle.DropDownList;
		}

		/// <summary>The pictures that the items name by ImageIndex.</summary>
		public ImageList ImageList
		{
			get { return imageList; }
			set
			{
				imageList = value;
				if (imageList != null && DrawMode == DrawMode.OwnerDrawFixed)
					ItemHeight = System.Math.Max(ItemHeight, imageList.ImageSize.Height);
				Invalidate();
			}
		}

		/// <summary>The picture an item is drawn with; null for none.</summary>
		protected Image GetItemImage(object item)
		{
			REXImageComboBoxItem imageItem = item as REXImageComboBoxItem;
			if (imageItem == null)
				return null;
			if (imageItem.Image != null)
				return imageItem.Image;
			if (imageList != null && imageItem.ImageIndex >= 0 && imageItem.ImageIndex < imageList.Images.Count)
				return imageList.Images[imageItem.ImageIndex];
			return null;
		}

		protected override void OnDrawItem(DrawItemEventArgs e)
		{
			e.DrawBackground();
			if (e.Index >= 0 && e.Index < Items.Count)
			{
				object item = Items[e.Index];
				Image picture = GetItemImage(item);
				int left = e.Bounds.Left;
				if (picture != null)
				{
					int height = System.Math.Min(picture.Height, e.Bounds.Height);
					int width = picture.Height > 0 ? picture.Width * height / picture.Height : picture.Width;
					e.Graphics.DrawImage(picture, new Rectangle(left, e.Bounds.Top, width, height));
					left += width + 2;
				}
				REXImageComboBoxItem imageItem = item as REXImageComboBoxItem;
				string text = imageItem != null ? imageItem.Text : GetItemText(item);
				if (!string.IsNullOrEmpty(text))
				{
					using (Brush brush = new SolidBrush(e.ForeColor))
						e.Graphics.DrawString(text, e.Font, brush, left, e.Bounds.Top);
				}
			}
			e.DrawFocusRectangle();
			base.OnDrawItem(e);
		}
	}
}
