/*
 * Chooses and shows angle-joint images from a resource manager. Two sets of image names are kept,
 * and the joint code decides which one is active. InitComboBoxes stores the beam data and angle
 * parameters and fills four image combo boxes from the eight combo image names. UpdateBackground
 * then uses the stored angle parameters to pick one of eight active images as the picture's
 * background. Because angleParams is only assigned in InitComboBoxes, InitComboBoxes must run
 * before UpdateBackground, and SetJointCode must be followed by UpdateBackground before a new code
 * shows.
 */
using System;
using ImageComboControls;

namespace AngleProviders
{
	internal class JointPictureSelector
	{
		/// <summary>
		/// Values 0 through 8 label the class's members and image arrays by name, with 4 and 6 left
		/// as reserved slots.
		/// </summary>
		public enum JointPictureMember
		{
			SetJointCode = 0,
			InitComboBoxes = 1,
			UpdateBackground = 2,
			ImageCount = 3,
			Reserved4 = 4,
			BeamData = 5,
			Reserved6 = 6,
			ActiveImages = 7,
			EuroImages = 8
		}

		/// <summary>
		/// Two images for each of four combos; the constructor checks the literal 8 against the
		/// combo list length.
		/// </summary>
		private const int ComboImageCount = 8;

		private System.Windows.Forms.PictureBox picture;

		private REX.DSteelConnBeamData.Data beamData;

		private REX.DSteelConnBeamData.Data.AngleParams angleParams;

		/// <summary>
		/// Refers to either euroImages or cm66Images, not a copy. UpdateBackground indexes it from
		/// 0 to 7, so the chosen array needs eight names for every case it can match.
		/// </summary>
		private string[] activeImages;

		private string[] euroImages;

		private string[] cm66Images;

		/// <summary>
		/// Indexes 0 to 7 are used in pairs, one pair per combo, in the order InitComboBoxes reads
		/// them.
		/// </summary>
		public string[] ComboImages;

		private System.Resources.ResourceManager resourceManager;

		private REX.DSteelConnBeamData.Data.JointCodeNumber jointCode;

		/// <summary>
		/// Stores both image sets so that SetJointCode can switch between them later without
		/// receiving them again.
		/// </summary>
		public JointPictureSelector(System.Windows.Forms.PictureBox m_Pict, string[] imgEuroCode, string[] imgCM66, string[] combos, System.Resources.ResourceManager ResourceManager, REX.DSteelConnBeamData.Data.JointCodeNumber code)
		{
			picture = m_Pict;
			resourceManager = ResourceManager;
			jointCode = code;
			cm66Images = imgCM66;
			euroImages = imgEuroCode;
			// EURO2004, EURO2004_POL, EURO2004_FRA and PN03200 select the Euro set, and every
			// other code selects the CM66 set. SetJointCode repeats this test, so both must be
			// kept the same.
			activeImages = ((code == REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004 || code == REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_POL || code == REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_FRA || code == REX.DSteelConnBeamData.Data.JointCodeNumber.PN03200) ? imgEuroCode : imgCM66);
			// Only the combo list length is checked; a length other than 8 throws and no selector
			// is created.
			if (combos.Length != 8)
			{
				string message = "I expected image list length: " + 8 + ", but very unfortunatelly the length I have is: " + combos.Length;
				throw new Exception(message);
			}
			ComboImages = combos;
		}

		/// <summary>
		/// Only swaps the active set; the picture keeps its current image until UpdateBackground
		/// runs.
		/// </summary>
		public void SetJointCode(REX.DSteelConnBeamData.Data.JointCodeNumber code)
		{
			jointCode = code;
			activeImages = ((code == REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004 || code == REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_POL || code == REX.DSteelConnBeamData.Data.JointCodeNumber.EURO2004_FRA || code == REX.DSteelConnBeamData.Data.JointCodeNumber.PN03200) ? euroImages : cm66Images);
		}

		/// <summary>
		/// The ref parameters are never reassigned here; only their items and image lists are
		/// changed.
		/// </summary>
		public void InitComboBoxes(ref ImageComboBox firstCombo, ref ImageComboBox secondCombo, ref ImageComboBox thirdCombo, ref ImageComboBox fourthCombo, REX.DSteelConnBeamData.Data data, REX.DSteelConnBeamData.Data.AngleParams parameters)
		{
			beamData = data;
			angleParams = parameters;
			firstCombo.Items.Clear();
			firstCombo.GetImageList().ImageSize = new System.Drawing.Size(55, 55);
			firstCombo.GetImageList().Images.Add((System.Drawing.Bitmap)resourceManager.GetObject(ComboImages[0]));
			firstCombo.GetImageList().Images.Add((System.Drawing.Bitmap)resourceManager.GetObject(ComboImages[1]));
			// Each combo gets two items built with 0 and 1, in the same order as the two bitmaps
			// added just above it.
			firstCombo.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(0));
			firstCombo.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(1));
			secondCombo.Items.Clear();
			secondCombo.GetImageList().ImageSize = new System.Drawing.Size(55, 55);
			secondCombo.GetImageList().Images.Add((System.Drawing.Bitmap)resourceManager.GetObject(ComboImages[2]));
			secondCombo.GetImageList().Images.Add((System.Drawing.Bitmap)resourceManager.GetObject(ComboImages[3]));
			secondCombo.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(0));
			secondCombo.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(1));
			thirdCombo.Items.Clear();
			thirdCombo.GetImageList().ImageSize = new System.Drawing.Size(55, 55);
			// The third combo takes index 5 before 4, so its first entry shows ComboImages[5],
			// unlike the ascending order of the others.
			thirdCombo.GetImageList().Images.Add((System.Drawing.Bitmap)resourceManager.GetObject(ComboImages[5]));
			thirdCombo.GetImageList().Images.Add((System.Drawing.Bitmap)resourceManager.GetObject(ComboImages[4]));
			thirdCombo.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(0));
			thirdCombo.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(1));
			fourthCombo.Items.Clear();
			fourthCombo.GetImageList().ImageSize = new System.Drawing.Size(55, 55);
			fourthCombo.GetImageList().Images.Add((System.Drawing.Bitmap)resourceManager.GetObject(ComboImages[6]));
			fourthCombo.GetImageList().Images.Add((System.Drawing.Bitmap)resourceManager.GetObject(ComboImages[7]));
			fourthCombo.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(0));
			fourthCombo.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(1));
		}

		/// <summary>
		/// The eight tests cover joint2main welded or none, joint2beam welded or none, and position
		/// called or short_p. They are mutually exclusive, so at most one assignment happens. The
		/// index works out as 4 if joint2main is none, plus 2 if joint2beam is none, plus 1 for
		/// short_p. For example, none, welded and short_p give 4 + 0 + 1 = 5, so activeImages[5] is
		/// shown. Any other enum value leaves the background as it was.
		/// </summary>
		public void UpdateBackground()
		{
			if (angleParams.joint2main == REX.DSteelConnBeamData.Data.FixType.welded && angleParams.joint2beam == REX.DSteelConnBeamData.Data.FixType.welded && angleParams.position == REX.DSteelConnBeamData.Data.Position.called)
			{
				picture.BackgroundImage = (System.Drawing.Bitmap)resourceManager.GetObject(activeImages[0]);
			}
			if (angleParams.joint2main == REX.DSteelConnBeamData.Data.FixType.welded && angleParams.joint2beam == REX.DSteelConnBeamData.Data.FixType.welded && angleParams.position == REX.DSteelConnBeamData.Data.Position.short_p)
			{
				picture.BackgroundImage = (System.Drawing.Bitmap)resourceManager.GetObject(activeImages[1]);
			}
			if (angleParams.joint2main == REX.DSteelConnBeamData.Data.FixType.welded && angleParams.joint2beam == REX.DSteelConnBeamData.Data.FixType.none && angleParams.position == REX.DSteelConnBeamData.Data.Position.called)
			{
				picture.BackgroundImage = (System.Drawing.Bitmap)resourceManager.GetObject(activeImages[2]);
			}
			if (angleParams.joint2main == REX.DSteelConnBeamData.Data.FixType.welded && angleParams.joint2beam == REX.DSteelConnBeamData.Data.FixType.none && angleParams.position == REX.DSteelConnBeamData.Data.Position.short_p)
			{
				picture.BackgroundImage = (System.Drawing.Bitmap)resourceManager.GetObject(activeImages[3]);
			}
			if (angleParams.joint2main == REX.DSteelConnBeamData.Data.FixType.none && angleParams.joint2beam == REX.DSteelConnBeamData.Data.FixType.welded && angleParams.position == REX.DSteelConnBeamData.Data.Position.called)
			{
				picture.BackgroundImage = (System.Drawing.Bitmap)resourceManager.GetObject(activeImages[4]);
			}
			if (angleParams.joint2main == REX.DSteelConnBeamData.Data.FixType.none && angleParams.joint2beam == REX.DSteelConnBeamData.Data.FixType.welded && angleParams.position == REX.DSteelConnBeamData.Data.Position.short_p)
			{
				picture.BackgroundImage = (System.Drawing.Bitmap)resourceManager.GetObject(activeImages[5]);
			}
			if (angleParams.joint2main == REX.DSteelConnBeamData.Data.FixType.none && angleParams.joint2beam == REX.DSteelConnBeamData.Data.FixType.none && angleParams.position == REX.DSteelConnBeamData.Data.Position.called)
			{
				picture.BackgroundImage = (System.Drawing.Bitmap)resourceManager.GetObject(activeImages[6]);
			}
			if (angleParams.joint2main == REX.DSteelConnBeamData.Data.FixType.none && angleParams.joint2beam == REX.DSteelConnBeamData.Data.FixType.none && angleParams.position == REX.DSteelConnBeamData.Data.Position.short_p)
			{
				picture.BackgroundImage = (System.Drawing.Bitmap)resourceManager.GetObject(activeImages[7]);
			}
		}
	}
}
