// The program's own missing code: the picture box of the module pages (Autodesk.REX.Controls.REXPictureBox),
// which shows the sketch of the part being edited. It is a picture box that keeps the picture's proportions.
using System.Windows.Forms;

namespace Autodesk.REX.Controls
{
	public class REXPictureBox : PictureBox
	{
		public REXPictureBox()
		{
			SizeMode = PictureBoxSizeMode.Zoom;
			BackgroundImageLayout = ImageLayout.Zoom;
		}
	}
}
