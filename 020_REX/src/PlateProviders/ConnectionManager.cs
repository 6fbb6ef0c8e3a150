using System.Drawing;
using System.Resources;
using System.Windows.Forms;
using ImageComboControls;
using REX.Common.Engine.Controls;
using REX.DSteelConnBeamData;

namespace PlateProviders
{
	/// <summary>
	/// The pictures of one side's end plate page: the fixing combo (bolted, welded) and the
	/// diagram, chosen from the plate's fixing and whether it is one plate or two. The diagram
	/// names are, in order: one plate bolted, one plate welded, two plates bolted, two plates
	/// welded; the combo names: bolted, welded.
	/// </summary>
	internal class ConnectionManager
	{
		private readonly PictureBox picture;

		private readonly string[] images;

		private readonly string[] comboImages;

		private readonly ResourceManager resourceManager;

		private Data.PlateParams plateParams;

		public ConnectionManager(PictureBox picture, string[] images, string[] combos, ResourceManager resourceManager)
		{
			this.picture = picture;
			this.images = images;
			this.comboImages = combos;
			this.resourceManager = resourceManager;
		}

		/// <summary>Fills the fixing combo and keeps the plate whose diagram SetView shows.</summary>
		public void FillComboBox(ref ImageComboBox combo, Data data, Data.PlateParams parameters)
		{
			this.plateParams = parameters;
			combo.Items.Clear();
			combo.GetImageList().ImageSize = new Size(55, 55);
			combo.GetImageList().Images.Clear();
			for (int i = 0; i < 2; i++)
			{
				combo.GetImageList().Images.Add((Image)this.resourceManager.GetObject(this.comboImages[i]));
				combo.Items.Add(new ImageComboItem(i));
			}
		}

		/// <summary>Shows the diagram of the plate's current fixing and count.</summary>
		public void SetView()
		{
			if (this.plateParams == null)
			{
				return;
			}
			int index = (this.plateParams.oneSided ? 0 : 2) + (this.plateParams.joint2beam == Data.FixType.welded ? 1 : 0);
			this.picture.BackgroundImage = (Image)this.resourceManager.GetObject(this.images[index]);
		}
	}
}
