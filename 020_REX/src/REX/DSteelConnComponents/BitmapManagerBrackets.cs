/*
 * Builds a bracket picture on a new bitmap the size of a PictureBox and sets it as the box's
 * background. The upper image is drawn at the top and the lower image right below it. Each image
 * is chosen by whether that bracket's joint2beam is bolted. The manager holds references to the
 * box and the BracketsParams, so each ManageBitmaps call draws their current state.
 */
using System.Drawing;
using System.Windows.Forms;
using REX.Common;
using REX.DSteelConnBeamData;
using REX.DSteelConnComponents;
using REX.Common.Robot;

namespace REX.DSteelConnComponents
{
	public class BitmapManagerBrackets
	{
		private PictureBox pictureBox;

		private  Data.BracketsParams brackets;

		private string[] images;
		private System.Resources.ResourceManager resourceManager;

		public BitmapManagerBrackets(PictureBox m_Pict, string[] img, Data.BracketsParams brackets, System.Resources.ResourceManager ResourceManager)
		{
			pictureBox = m_Pict;
			images = img;
			this.brackets = brackets;
			resourceManager = ResourceManager;
		}

		public void ManageBitmaps()
		{
			string upperImage = null;
			string lowerImage = null;

			// images needs at least four names: 0 bolted upper, 1 other upper, 2 bolted lower, 3
			// other lower.
			upperImage = brackets.upper.joint2beam == Data.FixType.bolted ? images[0] : images[1];
			lowerImage = brackets.lower.joint2beam == Data.FixType.bolted ? images[2] : images[3];

			// create new bitmap
			Bitmap composedImage = new Bitmap(pictureBox.Width, pictureBox.Height);

			// create graphic object
			Graphics g = Graphics.FromImage(composedImage);

			g.DrawImage((Bitmap)resourceManager.GetObject(upperImage), 0, 0);
			// The lower image starts at the upper image's height; anything beyond the box size is
			// clipped.
			g.DrawImage((Bitmap)resourceManager.GetObject(lowerImage), 0, ((Bitmap)resourceManager.GetObject(upperImage)).Height);

			pictureBox.BackgroundImage = composedImage;
		}
	}
}
