/*
 * Edits the wedge of a column base connection: its type (profile, X or none), its length, height,
 * width and thickness, and its section and material. The base class drives Initialize, SetLayout,
 * SetDialog and SetData steps, and each step here runs a Common part plus either a CodeIndependent
 * part, which hosts a UserCtrlProfile, or a Robot part, which hosts a UserCtrlProfileWithLabels
 * tied to the Robot wedge profile. Both branches share ThisData.Wedge as the state copied into the
 * edit boxes and read back from them. A type change goes through SetAppearanceOptions, which
 * enables the edit boxes and sends a query string that Query_CodeIndependent or Query_Robot turns
 * into enabling or clearing the section and material controls.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using REX.Common;
using REX.Common.Engine.Controls;
using REX.Common.Robot.Components;
using REX.Common.Robot.Tools;
using REX.DSteelConnColumnB.Properties;
using REX.DSteelConnColumnB.Resources.Dialogs.Revit;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using ColumnBaseJoint;
using ConnectionEditing;
using ImageComboControls;
using RobotIntegration;
using Data = REX.DSteelConnColumnB.Data;
using UserCtrlProfile = REX.DSteelConnColumnB.Resources.Dialogs.Revit.UserCtrlProfile;

namespace WedgeDialogs
{
	internal class WedgeControl : ConnectionEditorControl
	{
		#region Query strings

		/// <summary>
		/// Query strings sent through Query; each one has a case in both Query_CodeIndependent and
		/// Query_Robot, so a new string needs a case in both.
		/// </summary>
		private const String QUERY_COMBO_INITIALIZE = "ComboInitialize";
		private const String QUERY_ENABLE_NO_CONTROLS = "EnableNoControls";
		private const String QUERY_ENABLE_X_CONTROLS = "EnableXControls";
		private const String QUERY_ENABLE_PROF_CONTROLS = "EnableProfControls";

		#endregion

		/// <summary>
		/// Created only in InitializeControl_Robot; on the CodeIndependent branch it stays null, so
		/// only Robot-branch methods may touch it.
		/// </summary>
		private UserCtrlProfileWithLabels userCtrlProfile;
		/// <summary>
		/// Created only in InitializeControl_CodeIndependent; on the Robot branch it stays null, so
		/// only CodeIndependent-branch methods may touch it.
		/// </summary>
		private UserCtrlProfile section;
		private System.ComponentModel.ComponentResourceManager resources;

		public WedgeControl(REXExtension Ext):base(Ext)
		{
			// InitializeComponent has to run first, because the Initialize steps register the edit
			// boxes it creates and add controls to its sectionPanel.
			InitializeComponent();
			InitializeControl();
		}

		protected override void InitializeControl_Common()
		{
			REXUnits.EnumUnits lengthUnit = REXUnits.EnumUnits.UNITS_LENGTH;

			// Registers the four edit boxes with DFM as length values, which the later
			// DFM.SetDataBase and DFM.GetDataBase calls on these boxes rely on.
			DFM.AddUnitObject(this.hwEditBox, lengthUnit, 1);
			DFM.AddUnitObject(this.lwEditBox, lengthUnit, 1);
			DFM.AddUnitObject(this.bwEditBox, lengthUnit, 1);
			DFM.AddUnitObject(this.ThickBox, lengthUnit, 1);
		}

		protected override void InitializeControl_CodeIndependent()
		{
			InitializeControl_Common();

			section = new UserCtrlProfile(ThisMainExtension);
			sectionPanel.Controls.Add(section);
			section.Dock = DockStyle.Fill;
		}
		protected override void InitializeControl_Robot()
		{
			InitializeControl_Common();

			userCtrlProfile = new UserCtrlProfileWithLabels();
			userCtrlProfile.Name = "userCtrlProfile";
			if (resources != null)
			{
				resources.ApplyResources(userCtrlProfile, "usrCtrlProfile");
			}
			// Binds the profile control to the Robot column wedge joint component type.
			userCtrlProfile.SetParameters(ThisExtension, RobotOM.IRJointComponentType.I_JCT_CONNECTION_COLUMN_WEDGE);

			sectionPanel.Controls.Add(userCtrlProfile);
			userCtrlProfile.Dock = DockStyle.Fill;
		}

		protected override void SetLayout_Common()
		{
			// FillAppearanceCombo must come first: it fills the type combo and fires the
			// combo-initialize query that loads materials, and only then does SetAppearanceOptions
			// enable controls for the current type.
			FillAppearanceCombo();
			SetAppearanceOptions();
		}

		protected override void SetLayout_CodeIndependent()
		{
			SetLayout_Common();

			// OnSectionChanged is passed as the callback, so a newly picked section refreshes the
			// height, width and thickness boxes.
			section.SetLayout(ThisData.Wedge.section, OnSectionChanged);
		}
		protected override void SetLayout_Robot()
		{
			SetLayout_Common();

			userCtrlProfile.BindSection(ThisData.Wedge.section, OnSectionChanged);
		}

		protected override void SetDialog_Common()
		{
			DFM.SetDataBase(hwEditBox, ThisData.Wedge.length);
			DFM.SetDataBase(lwEditBox, ThisData.Wedge.height);
			DFM.SetDataBase(bwEditBox, ThisData.Wedge.width);
			DFM.SetDataBase(ThickBox, ThisData.Wedge.thick);

			// An X wedge shows its width as its height, so the height box copies the width box
			// text instead of keeping the stored height.
			if (ThisData.Wedge.type == Data.WedgeParams.Types.x)
			{
				lwEditBox.Text = bwEditBox.Text;
			}
		}
		protected override void SetDialog_CodeIndependent()
		{
			SetDialog_Common();
			FillMats();

			// Index mapping 0 = prof, 1 = x, 2 = no must match SetData_Common, the type-change
			// handler and the image order in FillAppearanceCombo; changing SelectedIndex also runs
			// TypeComboBoxImage_SelectedIndexChanged.
			switch (ThisData.Wedge.type)
			{
				case Data.WedgeParams.Types.prof:
					TypeComboBoxImage.SelectedIndex = 0;
                    // In profile mode the stored width and thickness are replaced by the section's
                    // flange width b and flange thickness tf.
                    ThisData.Wedge.width = ThisData.Wedge.section.Dimens.b;
                    ThisData.Wedge.thick = ThisData.Wedge.section.Dimens.tf;
					break;
				case Data.WedgeParams.Types.x:
					TypeComboBoxImage.SelectedIndex = 1;
					break;
				case Data.WedgeParams.Types.no:
					TypeComboBoxImage.SelectedIndex = 2;
					break;
			}

			section.SetDialog();
		}
		protected override void SetDialog_Robot()
		{
			SetDialog_Common();

			// RobotFactoryAccess is reached by casting ThisExtension to ColumnBaseExtension; that
			// cast throws InvalidCastException for any other extension type.
			ColumnBaseConnection tmp = ((ColumnBaseExtension)ThisExtension).RobotFactoryAccess;
			userCtrlProfile.SetDialog(tmp.GetWedgeProfile(), tmp.GetConnectionInfo());

			switch (ThisData.Wedge.type)
			{
				case Data.WedgeParams.Types.prof:
					TypeComboBoxImage.SelectedIndex = 0;

					// Reads the Robot wedge profile into ThisData.Wedge.section by ref, then
					// copies its h, b and tf into the wedge and shows them, so in profile mode the
					// boxes show Robot's section and not the stored values.
					RobotDataManagers.ReadSectionData(tmp.GetWedgeProfile(), ref ThisData.Wedge.section,
						tmp.GetApplication(), ThisExtension.Units, ((RobotOM.IRJointConnectionInfo)tmp.GetConnectionInfo()).DefType);

					ThisData.Wedge.height = ThisData.Wedge.section.Dimens.h;
					ThisData.Wedge.width = ThisData.Wedge.section.Dimens.b;
					ThisData.Wedge.thick = ThisData.Wedge.section.Dimens.tf;

					DFM.SetDataBase(lwEditBox, ThisData.Wedge.height);
					DFM.SetDataBase(bwEditBox, ThisData.Wedge.width);
					DFM.SetDataBase(ThickBox, ThisData.Wedge.thick);

					break;
				case Data.WedgeParams.Types.x:
					TypeComboBoxImage.SelectedIndex = 1;
					break;
				case Data.WedgeParams.Types.no:
					TypeComboBoxImage.SelectedIndex = 2;
					break;
			}
		}

		protected override void SetData_Common()
		{
			// Inverse of the index mapping in SetDialog; with nothing selected (index -1) no case
			// matches and the stored type is kept.
			switch (TypeComboBoxImage.SelectedIndex)
			{
				case 0:
					{
						ThisData.Wedge.type = Data.WedgeParams.Types.prof;
						break;
					}
				case 1:
					{
						ThisData.Wedge.type = Data.WedgeParams.Types.x;
						break;
					}
				case 2:
					{
						ThisData.Wedge.type = Data.WedgeParams.Types.no;
						break;
					}
			}

			// All four boxes are read back whatever the type; which boxes are enabled, and their
			// OnDisableAction, were set by SetAppearanceOptions.
			ThisData.Wedge.length = DFM.GetDataBase(hwEditBox);
			ThisData.Wedge.height = DFM.GetDataBase(lwEditBox);
			ThisData.Wedge.width = DFM.GetDataBase(bwEditBox);
			ThisData.Wedge.thick = DFM.GetDataBase(ThickBox);
		}
		protected override void SetData_CodeIndependent()
		{
			SetData_Common();
			section.SetData();
		}
		protected override void SetData_Robot()
		{
			SetData_Common();
			// Only profile mode commits the whole profile control; X mode stores just the material
			// combo text, and type no writes nothing to the section.
			if (ThisData.Wedge.type == Data.WedgeParams.Types.prof)
			{
				userCtrlProfile.SetData();
			}
			if (ThisData.Wedge.type == Data.WedgeParams.Types.x)
			{
				userCtrlProfile.m_Section.materialName = userCtrlProfile.materialCombo.Text;
			}
		}

		/// <summary>
		/// Every query returns null, and a string that matches no case is ignored.
		/// </summary>
		protected override object Query_CodeIndependent(string sQueryText, params object[] Data)
		{
			switch (sQueryText)
			{
				case QUERY_COMBO_INITIALIZE:
				{
					FillMats();
					break;
				}
				case QUERY_ENABLE_NO_CONTROLS:
				{
					DisableMaterialGroup();
					break;
				}
				case QUERY_ENABLE_PROF_CONTROLS:
				{
					ShowUserCtrlWithGroup();
					break;
				}
				case QUERY_ENABLE_X_CONTROLS:
				{
					ECMUEnableGroup();
					break;
				}
			}

			return null;
		}
		protected override object Query_Robot(string sQueryText, params object[] Data)
		{
			switch (sQueryText)
			{
				case QUERY_COMBO_INITIALIZE:
				{
					FillRobotMats();
					break;
				}
				case QUERY_ENABLE_NO_CONTROLS:
				{
					DisableRobotControls();
					break;
				}
				case QUERY_ENABLE_PROF_CONTROLS:
				{
					EnableRobotControls();
					break;
				}
				case QUERY_ENABLE_X_CONTROLS:
				{
					EnableRobotXControls();
					break;
				}
			}

			return null;
		}

		/// <summary>
		/// Called by the section control after a section is picked; it refreshes the label or
		/// profile type for the active interface, then shows the section height and width.
		/// </summary>
		private void OnSectionChanged()
		{
            if (ThisMainExtension.IsInterfaceType4)
            {
                FillRobotLabel();
            }
            else if (ThisMainExtension.IsInterfaceType1)
            {
                UpdateProfTypeName();
            }

            DFM.SetDataBase(this.lwEditBox, ThisData.Wedge.section.Dimens.h);
            DFM.SetDataBase(this.bwEditBox, ThisData.Wedge.section.Dimens.b);
			
            // Only a profile wedge takes its thickness from the section's tf; the other types keep
            // the stored thickness.
            if (ThisData.Wedge.type == Data.WedgeParams.Types.prof)
			{
				DFM.SetDataBase(this.ThickBox, ThisData.Wedge.section.Dimens.tf);
			}
            else
            {
                DFM.SetDataBase(this.ThickBox, ThisData.Wedge.thick);
            }
        }
		
        private void UpdateProfTypeName()
        {
            String profName = section.GetSectionComboBox().SelectedItem.ToString();
            if (ThisMainExtension.RevitFactoryAccess.GetSettings().IsProfileL(profName))
            {
                ThisData.Wedge.profType = Data.WedgeParams.ProfTypes.prof_L;
            }
            else
            {
                ThisData.Wedge.profType = Data.WedgeParams.ProfTypes.prof_I;
            }
        }

		/// <summary>
		/// Shows the Robot wedge profile's section name on the section button.
		/// </summary>
		private void FillRobotLabel()
		{
			userCtrlProfile.sectionButton.Text = ((RobotOM.IRJointProfile)((ColumnBaseExtension)ThisExtension).RobotFactoryAccess.GetWedgeProfile()).Section;
		}

		private void TypeComboBoxImage_SelectedIndexChanged(object sender, EventArgs e)
		{
			// The handler does nothing when the sender is not a ComboBox.
			ComboBox cmb = sender as ComboBox;
			if (cmb == null)
				return;
			switch (cmb.SelectedIndex)
			{
				case 0:
					{
						ThisData.Wedge.type = Data.WedgeParams.Types.prof;

						// Picking profile mode overwrites height, width and thickness with the
						// current section's h, b and tf.
						DFM.SetDataBase(this.lwEditBox, ThisData.Wedge.section.Dimens.h);
						DFM.SetDataBase(this.bwEditBox, ThisData.Wedge.section.Dimens.b);
						DFM.SetDataBase(this.ThickBox, ThisData.Wedge.section.Dimens.tf);
						break;
					}
				case 1:
					{
						ThisData.Wedge.type = Data.WedgeParams.Types.x;
						// The X wedge takes its height from its width, and bwEditBox_TextChanged
						// keeps the two in step after this.
						this.lwEditBox.Text = this.bwEditBox.Text;
						break;
					}
				case 2:
					{
						ThisData.Wedge.type = Data.WedgeParams.Types.no;
						break;
					}
			}
			// Refreshes control enabling for the new type, then asks the extension's Welds object
			// to refresh its wedge state.
			SetAppearanceOptions();

			((ColumnBaseExtension)ThisExtension).Welds.RefreshWedgeState();
		}

		private void FillAppearanceCombo()
		{
			// Images are added in the order profile, X, none, so ImageComboItem(i) gives combo
			// indexes 0, 1 and 2 that match the type switches elsewhere.
			imageList1.Images.Clear();
			imageList1.Images.Add(Resources.ComboWedgeProf());
			imageList1.Images.Add(Resources.ComboWedgeX());
			imageList1.Images.Add(Resources.ComboWedgeNo());

			TypeComboBoxImage.SetImageList(imageList1);

			TypeComboBoxImage.Items.Clear();

			for (int i = 0; i < imageList1.Images.Count; i++)
			{
				TypeComboBoxImage.Items.Add(new ImageComboItem(i));
			}

			// This query loads the material list and, on the CodeIndependent branch, the section
			// list as well.
			Query(QUERY_COMBO_INITIALIZE);
		}

		/// <summary>
		/// Clears and refills both combos: materials from the global list, then section names as
		/// the sorted I-profile keys followed by the sorted L-profile keys.
		/// </summary>
		private void FillMats()
		{
			section.GetMaterialComboBox().Items.Clear();
			section.GetMaterialComboBox().Items.AddRange(ThisData.Global.availableMaterials);

			section.GetSectionComboBox().Items.Clear();
            section.AddSectionItems(ThisMainExtension.RevitFactoryAccess.GetSettings().GetSortedIprofiles().Keys.ToArray());
            section.AddSectionItems(ThisMainExtension.RevitFactoryAccess.GetSettings().GetSortedLprofiles().Keys.ToArray());
		}
		
		private void FillRobotMats()
		{
			userCtrlProfile.materialCombo.Items.AddRange(ThisData.Global.availableMaterials);
		}
		
		/// <summary>
		/// In profile mode only the length box is editable, since the section gives the other
		/// sizes. In X mode the length, width and thickness boxes are editable and height stays
		/// disabled, mirroring width. With type no every box is disabled and set to CLEAR_DATA.
		/// </summary>
		private void SetAppearanceOptions()
		{
			switch (ThisData.Wedge.type)
			{
				case Data.WedgeParams.Types.prof:
					Query(QUERY_ENABLE_PROF_CONTROLS);

					this.hwLabel.Enabled = true;
					this.hwIndexLabel.Enabled = true;
					this.hwEditBox.Enabled = true;
					// DO_NOTHING keeps the section-derived values shown in the disabled boxes,
					// where type no uses CLEAR_DATA.
					this.hwEditBox.OnDisableAction = EOnDisable.DO_NOTHING;
					
                    this.LengthLabel.Enabled = false;
					this.lwIndexLabel.Enabled = false;
					this.lwEditBox.Enabled = false;
					this.lwEditBox.OnDisableAction = EOnDisable.DO_NOTHING;
					this.WidthLabel.Enabled = false;
					this.bwIndexLabel.Enabled = false;
					this.bwEditBox.Enabled = false;
					this.bwEditBox.OnDisableAction = EOnDisable.DO_NOTHING;
					this.ThickLabel.Enabled = false;
					this.twIndexLabel.Enabled = false;
					this.ThickBox.Enabled = false;
					this.ThickBox.OnDisableAction = EOnDisable.DO_NOTHING;
					break;
				case Data.WedgeParams.Types.x:
					Query(QUERY_ENABLE_X_CONTROLS);

					this.hwLabel.Enabled = true;
					this.hwIndexLabel.Enabled = true;
					this.hwEditBox.Enabled = true;
					this.hwEditBox.OnDisableAction = EOnDisable.DO_NOTHING;

                    this.LengthLabel.Enabled = false;
                    this.lwIndexLabel.Enabled = false;
                    this.lwEditBox.Enabled = false;
                    this.lwEditBox.OnDisableAction = EOnDisable.DO_NOTHING;

					this.WidthLabel.Enabled = true;
					this.bwIndexLabel.Enabled = true;
					this.bwEditBox.Enabled = true;
					this.bwEditBox.OnDisableAction = EOnDisable.DO_NOTHING;
					this.ThickLabel.Enabled = true;
					this.twIndexLabel.Enabled = true;
					this.ThickBox.Enabled = true;
					this.ThickBox.OnDisableAction = EOnDisable.DO_NOTHING;
					break;
				case Data.WedgeParams.Types.no:
					Query(QUERY_ENABLE_NO_CONTROLS);

					this.hwLabel.Enabled = false;
					this.hwIndexLabel.Enabled = false;
					this.hwEditBox.Enabled = false;
					this.hwEditBox.OnDisableAction = EOnDisable.CLEAR_DATA;

					this.LengthLabel.Enabled = false;
					this.lwIndexLabel.Enabled = false;
					this.lwEditBox.Enabled = false;
					this.lwEditBox.OnDisableAction = EOnDisable.CLEAR_DATA;
					this.WidthLabel.Enabled = false;
					this.bwIndexLabel.Enabled = false;
					this.bwEditBox.Enabled = false;
					this.bwEditBox.OnDisableAction = EOnDisable.CLEAR_DATA;
					this.ThickLabel.Enabled = false;
					this.twIndexLabel.Enabled = false;
					this.ThickBox.Enabled = false;
					this.ThickBox.OnDisableAction = EOnDisable.CLEAR_DATA;
					break;
			}
		}

		private void DisableMaterialGroup()
		{
			// Clears the selections before disabling, so a wedge of type no shows no section or
			// material.
			section.GetSectionComboBox().SelectedIndex = -1;
			section.GetMaterialComboBox().SelectedIndex = -1;
			section.GetSectionComboBox().Enabled = false;
			section.GetMaterialComboBox().Enabled = false;
		}

		private void DisableRobotControls()
		{
			userCtrlProfile.sectionLabel.Enabled = false;
			userCtrlProfile.sectionButton.Enabled = false;
			userCtrlProfile.sectionButton.Text = "";

			userCtrlProfile.materialLabel.Enabled = false;
			userCtrlProfile.materialCombo.Enabled = false;
			// The material text is saved before the selection is cleared, so EnableRobotXControls
			// or EnableRobotControls can reselect it later.
			ThisData.Wedge.section.materialName = userCtrlProfile.materialCombo.Text;
			userCtrlProfile.materialCombo.SelectedIndex = -1;
		}

		private void ECMUEnableGroup()
		{
			// An X wedge has no section, only a material, which SelectMaterial restores from the
			// stored name.
			section.GetSectionComboBox().SelectedIndex = -1;
			section.GetSectionComboBox().Enabled = false;
			section.GetMaterialComboBox().Enabled = true;
			section.SelectMaterial(ThisData.Wedge.section.materialName);
		}
		
		private void EnableRobotXControls()
		{
			userCtrlProfile.sectionLabel.Enabled = false;
			userCtrlProfile.sectionButton.Enabled = false;
			userCtrlProfile.sectionButton.Text = "";

			userCtrlProfile.materialLabel.Enabled = true;
			userCtrlProfile.materialCombo.Enabled = true;
			// Reselects only when nothing is selected. For example, a stored name at position 2 in
			// the list selects index 2, while a name not in the list gives IndexOf -1 and leaves
			// the combo empty.
			if (userCtrlProfile.materialCombo.SelectedIndex < 0)
			{
				int i = userCtrlProfile.materialCombo.Items.IndexOf(ThisData.Wedge.section.materialName);
				if (i >= 0) userCtrlProfile.materialCombo.SelectedIndex = i;
			}
		}

		private void ShowUserCtrlWithGroup()
		{
			section.GetSectionComboBox().Enabled = true;
			section.GetMaterialComboBox().Enabled = true;
			section.SelectMaterial(ThisData.Wedge.section.materialName);
			section.SelectSection(ThisData.Wedge.section.name);
		}

		private void EnableRobotControls()
		{
			userCtrlProfile.sectionLabel.Enabled = true;
			userCtrlProfile.sectionButton.Enabled = true;
			// Shows the stored section name on the button that had been blanked while in X or none
			// mode.
			userCtrlProfile.sectionButton.Text = ThisData.Wedge.section.name;

			userCtrlProfile.materialLabel.Enabled = true;
			userCtrlProfile.materialCombo.Enabled = true;
			// Unlike the X variant, this also requires a stored material name with length above
			// zero before it looks it up.
			if (userCtrlProfile.materialCombo.SelectedIndex < 0 && ThisData.Wedge.section.materialName.Length > 0)
			{
				int i = userCtrlProfile.materialCombo.Items.IndexOf(ThisData.Wedge.section.materialName);
				if (i >= 0) userCtrlProfile.materialCombo.SelectedIndex = i;
			}
		}

		private void bwEditBox_TextChanged(object sender, EventArgs e)
		{
			// Only X wedges keep height equal to width; in the other modes the two boxes are
			// independent.
			if (ThisData.Wedge.type == Data.WedgeParams.Types.x)
			{
				this.lwEditBox.Text = this.bwEditBox.Text;
			}
		}

		/// <summary>
		/// Disposes the designer container, which holds imageList1, before the base disposal.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WedgeControl));
			this.WedgeGroupBox = new System.Windows.Forms.GroupBox();
			this.hwEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.hwIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.hwLabel = new System.Windows.Forms.Label();
			this.sectionPanel = new System.Windows.Forms.Panel();
			this.TypeLabel = new System.Windows.Forms.Label();
			this.TypeComboBoxImage = new ImageComboControls.ImageComboBox();
			this.ThickBox = new Autodesk.REX.Controls.REXEditBox();
			this.bwEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.lwEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.twIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.bwIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.lwIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.ThickLabel = new System.Windows.Forms.Label();
			this.WidthLabel = new System.Windows.Forms.Label();
			this.LengthLabel = new System.Windows.Forms.Label();
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
			this.WedgeGroupBox.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
			this.SuspendLayout();
			// 
			// WedgeGroupBox
			// 
			this.WedgeGroupBox.Controls.Add(this.hwEditBox);
			this.WedgeGroupBox.Controls.Add(this.hwIndexLabel);
			this.WedgeGroupBox.Controls.Add(this.hwLabel);
			this.WedgeGroupBox.Controls.Add(this.sectionPanel);
			this.WedgeGroupBox.Controls.Add(this.TypeLabel);
			this.WedgeGroupBox.Controls.Add(this.TypeComboBoxImage);
			this.WedgeGroupBox.Controls.Add(this.ThickBox);
			this.WedgeGroupBox.Controls.Add(this.bwEditBox);
			this.WedgeGroupBox.Controls.Add(this.lwEditBox);
			this.WedgeGroupBox.Controls.Add(this.twIndexLabel);
			this.WedgeGroupBox.Controls.Add(this.bwIndexLabel);
			this.WedgeGroupBox.Controls.Add(this.lwIndexLabel);
			this.WedgeGroupBox.Controls.Add(this.ThickLabel);
			this.WedgeGroupBox.Controls.Add(this.WidthLabel);
			this.WedgeGroupBox.Controls.Add(this.LengthLabel);
			resources.ApplyResources(this.WedgeGroupBox, "WedgeGroupBox");
			this.WedgeGroupBox.Name = "WedgeGroupBox";
			this.WedgeGroupBox.TabStop = false;
			// 
			// hwEditBox
			// 
			this.hwEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.hwEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.hwEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.hwEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
			this.hwEditBox.Complex = false;
			this.hwEditBox.ComplexSpaceSeparator = false;
			this.hwEditBox.ComplexUnitOnEnd = false;
			this.hwEditBox.CorrectValue = "";
			this.hwEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.UNIT;
			this.hwEditBox.Epsilon = 0D;
			this.hwEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.hwEditBox, "hwEditBox");
			this.hwEditBox.MaxTokens = 0;
			this.hwEditBox.MinTokens = 0;
			this.hwEditBox.Name = "hwEditBox";
			this.hwEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.DO_NOTHING;
			this.hwEditBox.OriginalTextOnEnter = true;
			this.hwEditBox.RangeMax = 0D;
			this.hwEditBox.RangeMin = 0D;
			this.hwEditBox.RememberCorrect = true;
			this.hwEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.NONE;
			this.hwEditBox.RoundingIncrement = 1E-08D;
			this.hwEditBox.Separator = ".";
			// 
			// hwIndexLabel
			// 
			resources.ApplyResources(this.hwIndexLabel, "hwIndexLabel");
			this.hwIndexLabel.IndexCoeff = 0.9D;
			this.hwIndexLabel.LeftAlign = false;
			this.hwIndexLabel.Name = "hwIndexLabel";
			// 
			// hwLabel
			// 
			resources.ApplyResources(this.hwLabel, "hwLabel");
			this.hwLabel.Name = "hwLabel";
			// 
			// sectionPanel
			// 
			resources.ApplyResources(this.sectionPanel, "sectionPanel");
			this.sectionPanel.Name = "sectionPanel";
			// 
			// TypeLabel
			// 
			resources.ApplyResources(this.TypeLabel, "TypeLabel");
			this.TypeLabel.Name = "TypeLabel";
			// 
			// TypeComboBoxImage
			// 
			this.TypeComboBoxImage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.TypeComboBoxImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.TypeComboBoxImage.FormattingEnabled = true;
			resources.ApplyResources(this.TypeComboBoxImage, "TypeComboBoxImage");
			this.TypeComboBoxImage.Name = "TypeComboBoxImage";
			this.TypeComboBoxImage.SelectedIndexChanged += new System.EventHandler(this.TypeComboBoxImage_SelectedIndexChanged);
			// 
			// ThickBox
			// 
			this.ThickBox.BackColor = System.Drawing.SystemColors.Window;
			this.ThickBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.ThickBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.ThickBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
			this.ThickBox.Complex = false;
			this.ThickBox.ComplexSpaceSeparator = false;
			this.ThickBox.ComplexUnitOnEnd = false;
			this.ThickBox.CorrectValue = "";
			this.ThickBox.DataType = Autodesk.REX.Controls.Common.EControlType.UNIT;
			this.ThickBox.Epsilon = 0D;
			this.ThickBox.InvalidCharacters = "";
			resources.ApplyResources(this.ThickBox, "twEditBox");
			this.ThickBox.MaxTokens = 0;
			this.ThickBox.MinTokens = 0;
			this.ThickBox.Name = "twEditBox";
			this.ThickBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.DO_NOTHING;
			this.ThickBox.OriginalTextOnEnter = true;
			this.ThickBox.RangeMax = 0D;
			this.ThickBox.RangeMin = 0D;
			this.ThickBox.RememberCorrect = true;
			this.ThickBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.NONE;
			this.ThickBox.RoundingIncrement = 1E-08D;
			this.ThickBox.Separator = ".";
			// 
			// bwEditBox
			// 
			this.bwEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.bwEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.bwEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.bwEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
			this.bwEditBox.Complex = false;
			this.bwEditBox.ComplexSpaceSeparator = false;
			this.bwEditBox.ComplexUnitOnEnd = false;
			this.bwEditBox.CorrectValue = "";
			this.bwEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.UNIT;
			this.bwEditBox.Epsilon = 0D;
			this.bwEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.bwEditBox, "bwEditBox");
			this.bwEditBox.MaxTokens = 0;
			this.bwEditBox.MinTokens = 0;
			this.bwEditBox.Name = "bwEditBox";
			this.bwEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.DO_NOTHING;
			this.bwEditBox.OriginalTextOnEnter = true;
			this.bwEditBox.RangeMax = 0D;
			this.bwEditBox.RangeMin = 0D;
			this.bwEditBox.RememberCorrect = true;
			this.bwEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.NONE;
			this.bwEditBox.RoundingIncrement = 1E-08D;
			this.bwEditBox.Separator = ".";
			this.bwEditBox.TextChanged += new System.EventHandler(this.bwEditBox_TextChanged);
			// 
			// lwEditBox
			// 
			this.lwEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.lwEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.lwEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.lwEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
			this.lwEditBox.Complex = false;
			this.lwEditBox.ComplexSpaceSeparator = false;
			this.lwEditBox.ComplexUnitOnEnd = false;
			this.lwEditBox.CorrectValue = "";
			this.lwEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.UNIT;
			this.lwEditBox.Epsilon = 0D;
			this.lwEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.lwEditBox, "lwEditBox");
			this.lwEditBox.MaxTokens = 0;
			this.lwEditBox.MinTokens = 0;
			this.lwEditBox.Name = "lwEditBox";
			this.lwEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.DO_NOTHING;
			this.lwEditBox.OriginalTextOnEnter = true;
			this.lwEditBox.RangeMax = 0D;
			this.lwEditBox.RangeMin = 0D;
			this.lwEditBox.RememberCorrect = true;
			this.lwEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.NONE;
			this.lwEditBox.RoundingIncrement = 1E-08D;
			this.lwEditBox.Separator = ".";
			// 
			// twIndexLabel
			// 
			this.twIndexLabel.IndexCoeff = 0.9D;
			this.twIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.twIndexLabel, "twIndexLabel");
			this.twIndexLabel.Name = "twIndexLabel";
			// 
			// bwIndexLabel
			// 
			this.bwIndexLabel.IndexCoeff = 0.9D;
			this.bwIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.bwIndexLabel, "bwIndexLabel");
			this.bwIndexLabel.Name = "bwIndexLabel";
			// 
			// lwIndexLabel
			// 
			this.lwIndexLabel.IndexCoeff = 0.9D;
			this.lwIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.lwIndexLabel, "lwIndexLabel");
			this.lwIndexLabel.Name = "lwIndexLabel";
			// 
			// ThickLabel
			// 
			resources.ApplyResources(this.ThickLabel, "ThickLabel");
			this.ThickLabel.Name = "ThickLabel";
			// 
			// WidthLabel
			// 
			resources.ApplyResources(this.WidthLabel, "WidthLabel");
			this.WidthLabel.Name = "WidthLabel";
			// 
			// LengthLabel
			// 
			resources.ApplyResources(this.LengthLabel, "LengthLabel");
			this.LengthLabel.Name = "LengthLabel";
			// 
			// imageList1
			// 
			this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
			resources.ApplyResources(this.imageList1, "TypeImageList");
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// pictureBox
			// 
			this.pictureBox.BackColor = System.Drawing.Color.White;
			this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.pictureBox.Image = Resources.BmpWedge();
			resources.ApplyResources(this.pictureBox, "pictureBox");
			this.pictureBox.Name = "pictureBox";
			this.pictureBox.TabStop = false;
			// 
			// WedgeControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.WedgeGroupBox);
			this.Controls.Add(this.pictureBox);
			this.Name = "UsrCtrlWedge";
			this.WedgeGroupBox.ResumeLayout(false);
			this.WedgeGroupBox.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
			this.ResumeLayout(false);
		}

		/// <summary>
		/// Designer container; imageList1 is created with it, so Dispose releases both.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private Autodesk.REX.Controls.REXPictureBox pictureBox;
		private System.Windows.Forms.GroupBox WedgeGroupBox;
		private System.Windows.Forms.Label ThickLabel;
		private System.Windows.Forms.Label WidthLabel;
		private System.Windows.Forms.Label LengthLabel;
		private Autodesk.REX.Controls.REXEditBox bwEditBox;
		private Autodesk.REX.Controls.REXEditBox lwEditBox;
		private REX.Common.Engine.Controls.REXIndexLabel twIndexLabel;
		private REX.Common.Engine.Controls.REXIndexLabel bwIndexLabel;
		private REX.Common.Engine.Controls.REXIndexLabel lwIndexLabel;
		private System.Windows.Forms.Label TypeLabel;
		private ImageComboControls.ImageComboBox TypeComboBoxImage;
		public Autodesk.REX.Controls.REXEditBox ThickBox;
		private System.Windows.Forms.ImageList imageList1;
		private System.Windows.Forms.Panel sectionPanel;
		private Autodesk.REX.Controls.REXEditBox hwEditBox;
		private REX.Common.Engine.Controls.REXIndexLabel hwIndexLabel;
		private System.Windows.Forms.Label hwLabel;
	}
}
