/*
 * Edits the footing of a connection through twelve distance boxes, a concrete list and an image
 * combo of three foot types. The constructor registers every distance box with the extension's
 * DFM. SetDialog then loads the connection data into the boxes and lists, and SetData writes the
 * boxes and the chosen concrete back. The foot type does not wait for SetData: the combo's change
 * handler writes it into the shared data at once, swaps the picture and enables or clears the
 * l1/b1/h1 and l2/b2/h2 boxes. SetDialog must run before SetData or the handler, because both read
 * the data field it fills.
 */
using System;
using System.Windows.Forms;
using REX.Common;
using REX.Common.Engine.Controls;
using Autodesk.REX.Controls;
using ConnectionModel;
using SteelColumnConnections;

namespace REX.DSteelConnColumnC.Resources.Dialogs
{
	/// <summary>Footing type user control.</summary>
	public partial class UsrCtrlFoot : REX.Common.REXExtensionControl
	{
		/// <summary>
		/// Connection data fetched by SetDialog and edited in place; it stays null until SetDialog
		/// runs.
		/// </summary>
		private ConnectionData data;
		private REXDFM DFM;

		#region Construction
		public UsrCtrlFoot(REX.Common.REXExtension Ext)
			: base(Ext)
		{
			//
			// Required for Windows.Forms Class Composition Designer support
			//
			this.InitializeComponent();

			// Every box is a distance, so all twelve share one unit category.
			REXUnits.EnumUnits distancesCategory = REXUnits.EnumUnits.Dimensions_ConnectionDim;

			DFM = ((SteelConnectionExtension)this.ThisExtension).DFM;
			DFM.AddUnitObject(LEditBox,   distancesCategory, 1);
			DFM.AddUnitObject(BEditBox,   distancesCategory, 1);
			DFM.AddUnitObject(HEditBox,   distancesCategory, 1);
			DFM.AddUnitObject(l1EditBox,  distancesCategory, 1);
			DFM.AddUnitObject(b1EditBox,  distancesCategory, 1);
			DFM.AddUnitObject(h1EditBox,  distancesCategory, 1);
			DFM.AddUnitObject(l2EditBox,  distancesCategory, 1);
			DFM.AddUnitObject(b2EditBox,  distancesCategory, 1);
			DFM.AddUnitObject(h2EditBox,  distancesCategory, 1);
			DFM.AddUnitObject(o1EditBox,  distancesCategory, 1);
			DFM.AddUnitObject(o2EditBox,  distancesCategory, 1);
			DFM.AddUnitObject(a1EditBox,  distancesCategory, 1);

			// Each box gets the same base minimum, 1e-12, with the same flag.
			DFM.SetBaseMinValue(LEditBox,	true, 1e-12);
			DFM.SetBaseMinValue(BEditBox,	true, 1e-12);
			DFM.SetBaseMinValue(HEditBox,	true, 1e-12);
			DFM.SetBaseMinValue(l1EditBox,	true, 1e-12);
			DFM.SetBaseMinValue(b1EditBox,	true, 1e-12);
			DFM.SetBaseMinValue(h1EditBox,	true, 1e-12);
			DFM.SetBaseMinValue(l2EditBox,	true, 1e-12);
			DFM.SetBaseMinValue(b2EditBox,	true, 1e-12);
			DFM.SetBaseMinValue(h2EditBox,	true, 1e-12);
			DFM.SetBaseMinValue(o1EditBox,	true, 1e-12);
			DFM.SetBaseMinValue(o2EditBox,	true, 1e-12);
			DFM.SetBaseMinValue(a1EditBox,	true, 1e-12);
		}
		#endregion

		#region Methods
		public void SetLayout()
		{
			LayoutHelper.Instance.ApplyLayout((SteelConnectionExtension)this.ThisExtension, this);
		}

		public void SetDialog()
		{
			// Assigned first because SwitchFootPicture and the combo handler it triggers both read
			// data.Foot.Type.
			data = ((SteelConnectionExtension)this.ThisExtension).GetConnectionData();

			DFM.SetDataBase(LEditBox, data.Dimensions.L);
			DFM.SetDataBase(BEditBox, data.Dimensions.B);
			DFM.SetDataBase(HEditBox, data.Dimensions.H);
			DFM.SetDataBase(l1EditBox, data.Dimensions.l1);
			DFM.SetDataBase(b1EditBox, data.Dimensions.b1);
			DFM.SetDataBase(h1EditBox, data.Dimensions.h1);
			DFM.SetDataBase(l2EditBox, data.Dimensions.l2);
			DFM.SetDataBase(b2EditBox, data.Dimensions.b2);
			DFM.SetDataBase(h2EditBox, data.Dimensions.h2);
			DFM.SetDataBase(o1EditBox, data.Dimensions.o1);
			DFM.SetDataBase(o2EditBox, data.Dimensions.o2);
			DFM.SetDataBase(a1EditBox, data.Dimensions.a1);

			// Rebuilding the combo resets its selection, so setting it again fires
			// TypeComboBoxImage_SelectedIndexChanged, which refreshes the picture and box states
			// for the loaded type.
			SwitchFootPicture();

			concretesCombo.Items.Clear();
			concretesCombo.Items.AddRange(data.Concretes.Names);

			// If the stored concrete name is missing from the list, it is appended and selected,
			// so the current value always shows. For example, names {A, B} with stored X become
			// {A, B, X}, and index 2 is selected.
			int itex = 0;
			itex = concretesCombo.Items.IndexOf(data.Concrete.Name);
			if (itex < 0)
			{
				concretesCombo.Items.Add(data.Concrete.Name);
				concretesCombo.SelectedIndex = concretesCombo.Items.IndexOf(data.Concrete.Name);
			}
			else
			{
				concretesCombo.SelectedIndex = itex;
			}
		}

		public void SetData()
		{
			// Fetches the DFM from the extension again instead of using the field; it is the same
			// source the constructor used.
			REXDFM DFM = ((SteelConnectionExtension)this.ThisExtension).DFM;

			data.Dimensions.L	= DFM.GetDataBase(LEditBox);
			data.Dimensions.B	= DFM.GetDataBase(BEditBox);
			data.Dimensions.H	= DFM.GetDataBase(HEditBox);
			data.Dimensions.l1	= DFM.GetDataBase(l1EditBox);
			data.Dimensions.b1	= DFM.GetDataBase(b1EditBox);
			data.Dimensions.h1	= DFM.GetDataBase(h1EditBox);
			data.Dimensions.l2	= DFM.GetDataBase(l2EditBox);
			data.Dimensions.b2	= DFM.GetDataBase(b2EditBox);
			data.Dimensions.h2	= DFM.GetDataBase(h2EditBox);
			data.Dimensions.o1	= DFM.GetDataBase(o1EditBox);
			data.Dimensions.o2	= DFM.GetDataBase(o2EditBox);
			data.Dimensions.a1	= DFM.GetDataBase(a1EditBox);

			// With nothing selected, the stored concrete name is left as it was.
			if (concretesCombo.SelectedItem != null)
			{
				data.Concrete.Name = concretesCombo.SelectedItem.ToString();
			}

		}

		/// <summary>
		/// Items 0, 1 and 2 index the three bitmaps in the order they are added, so the image order
		/// and the switch below must stay aligned. An unlisted foot type leaves no item selected,
		/// and the change handler does not run.
		/// </summary>
		private void SwitchFootPicture()
		{
			FootTypeImageList.Images.Clear();

			FootTypeImageList.Images.Add(REX.DSteelConnColumnC.Properties.Resources.ComboFootRectBitmap());
			FootTypeImageList.Images.Add(REX.DSteelConnColumnC.Properties.Resources.ComboFootSteppedBitmap());
			FootTypeImageList.Images.Add(REX.DSteelConnColumnC.Properties.Resources.ComboFootSlopedBitmap());
			TypeComboBoxImage.SetImageList(FootTypeImageList);

			TypeComboBoxImage.Items.Clear();
			TypeComboBoxImage.Items.Add(new ImageComboItem(0));
			TypeComboBoxImage.Items.Add(new ImageComboItem(1));
			TypeComboBoxImage.Items.Add(new ImageComboItem(2));

			switch (data.Foot.Type)
			{
				case ConnectionData.FootTypes.FootType.None:
					TypeComboBoxImage.SelectedIndex = 0;
					break;
				case ConnectionData.FootTypes.FootType.Pyramid:
					TypeComboBoxImage.SelectedIndex = 1;
					break;
				case ConnectionData.FootTypes.FootType.Welded:
					TypeComboBoxImage.SelectedIndex = 2;
					break;
				default:
					break;
			}
			return;
		}

		/// <summary>
		/// L, B, H, o1, o2 and a1 stay enabled for every type. Only the two sets of three boxes
		/// follow the foot type: None turns both sets off, Pyramid keeps the first set, and Welded
		/// keeps both.
		/// </summary>
		private void checkTypeEditBoxes()
		{
			switch (data.Foot.Type)
			{
				case ConnectionData.FootTypes.FootType.None:
					// The disable action is set before Enabled changes so that the switch to
					// disabled uses OnDisable_Clear rather than the designer's OnDisable_Disable.
					l1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Clear;
					l1EditBox.Enabled = false;
					b1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Clear;
					b1EditBox.Enabled = false;
					h1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Clear;
					h1EditBox.Enabled = false;
					l2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Clear;
					l2EditBox.Enabled = false;
					b2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Clear;
					b2EditBox.Enabled = false;
					h2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Clear;
					h2EditBox.Enabled = false;
					break;
				case ConnectionData.FootTypes.FootType.Pyramid:
					l1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
					l1EditBox.Enabled = true;
					b1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
					b1EditBox.Enabled = true;
					h1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
					h1EditBox.Enabled = true;
					l2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Clear;
					l2EditBox.Enabled = false;
					b2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Clear;
					b2EditBox.Enabled = false;
					h2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Clear;
					h2EditBox.Enabled = false;
					break;
				case ConnectionData.FootTypes.FootType.Welded:
					l1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
					l1EditBox.Enabled = true;
					b1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
					b1EditBox.Enabled = true;
					h1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
					h1EditBox.Enabled = true;
					l2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
					l2EditBox.Enabled = true;
					b2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
					b2EditBox.Enabled = true;
					h2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisable_Disable;
					h2EditBox.Enabled = true;
					break;
				default:
					break;
			}
			return;
		}

		/// <summary>
		/// Shows the large picture for the current foot type, then has the foot and reinforcement
		/// dialogs refresh their own pictures, since those depend on the same type.
		/// </summary>
		private void SwitchPicture()
		{
			switch (data.Foot.Type)
			{
				case ConnectionData.FootTypes.FootType.None:
					pictureBox.Image = REX.DSteelConnColumnC.Properties.Resources.FootRectBitmap();
					break;
				case ConnectionData.FootTypes.FootType.Pyramid:
					pictureBox.Image = REX.DSteelConnColumnC.Properties.Resources.FootSteppedBitmap();
					break;
				case ConnectionData.FootTypes.FootType.Welded:
					pictureBox.Image = REX.DSteelConnColumnC.Properties.Resources.FootSlopedBitmap();
					break;
				default:
					break;
			}
			((SteelConnectionExtension)this.ThisExtension).DialogFoot().SetProperPicture();
			((SteelConnectionExtension)this.ThisExtension).DialogReinforcement().SetProperPicture();
			return;
		}

		private void TypeComboBoxImage_SelectedIndexChanged(object sender, EventArgs e)
		{
			TypeComboBox combo = sender as TypeComboBox;
			// An index outside 0 to 2, such as -1, keeps the current type but still refreshes the
			// picture and boxes.
			switch (combo.SelectedIndex)
			{
				case 0:
					data.Foot.Type = ConnectionData.FootTypes.FootType.None;
					break;
				case 1:
					data.Foot.Type = ConnectionData.FootTypes.FootType.Pyramid;
					break;
				case 2:
					data.Foot.Type = ConnectionData.FootTypes.FootType.Welded;
					break;
				default:
					break;
			}
			// Runs after the type is stored because both calls branch on data.Foot.Type.
			SwitchPicture();
			checkTypeEditBoxes();
		}
		#endregion		
	}
}
