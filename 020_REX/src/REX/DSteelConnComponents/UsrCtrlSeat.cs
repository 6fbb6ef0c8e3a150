/*
 * Edits one seat of a steel connection, upper or lower on one side, against the shared Data object
 * and that seat's SeatParams. Setup stores the data, SetLayout binds units, combos and the profile
 * control, SetDialog copies parameters into the controls, and SetData writes them back. The
 * m_alreadyCreated flag stays true until the first SetDialog finishes, so change handlers fired
 * while controls are being filled do nothing. After that, each handler writes its change straight
 * into the seat parameters and, for the joint combos, asks the extension to refresh its layouts.
 */
using REX.DSteelConnBeamData;
using System;
using REX.Common.Robot.Components;
using REX.Common;
using RobotOM;
using System.Collections.Generic;
using System.Windows.Forms;
using REX.Common.Robot.Tools;
using Autodesk.REX.Controls.Common;
using Autodesk.REX.Common;
using REX.Common.Robot;
using SteelConnectionImages;
using LayoutHelpers;

namespace REX.DSteelConnComponents
{
	public partial class UsrCtrlSeat : REXExtensionControl, RassExtensionDialInterface
	{
		public UsrCtrlSeat()
		{
			InitializeComponent();
		}
		
		#region fields
		
		private UserControlRevitElem seatImageUserControl;
		private UserCtrlProfile ucProfile;
		private Data m_Data;
		private Data.SeatParams m_seatParams;
		private REXDFM m_DFM;
		private ConnectionImageSet m_Images;
		private bool m_upper;
		private bool m_mirrored;
		private string m_mainText;
		private List<Control> m_controlsList;
		private REXInterfaceType m_extensionType;
		private RJointConnectionInfo m_JointInfo;
		private RJointProfile m_SeatProfile;
		/// <summary>
		/// Starting true keeps every handler silent during InitializeComponent, Setup and
		/// SetLayout, until SetDialog clears it.
		/// </summary>
		private bool m_alreadyCreated = true;
		
		#endregion

		internal void Setup(REXExtension Ext, ConnectionImageSet images, ref Data.SeatParams seatParams, ref Data data, bool u, bool m, string mainText)
		{
			ThisExtension = Ext;
			m_DFM = ThisExtension.DFM;
			m_Images = images;

			m_Data = data;
			m_seatParams = seatParams;
			m_upper = u;
			m_mirrored = m;
			m_mainText = mainText;
			m_controlsList = new List<Control>();
			// This snapshot is the set that UpdateControlsEnabling toggles as a group.
			foreach (Control ctrl in TittleGroupBox.Controls)
				m_controlsList.Add(ctrl);
			
			// The exist check box stays enabled when the seat does not exist
			m_controlsList.Remove(existCheckBox);
			
			// Extension interface type
			m_extensionType = REXInterfaceType.cREX_Robot_Interface;
			
			// The type was set to the Robot interface just above, so execution goes on to build
			// the profile control.
			if (m_extensionType == REXInterfaceType.cREX_Interface)
				return;
			
			// Create UserCtrlProfile
			ucProfile = new UserCtrlProfile();
			// A seat type of 0 maps to the clip component and any other value to the leg;
			// UpdateProfileInformation applies the same mapping.
			ucProfile.SetParameters(ThisExtension, (int)m_Data.SeatRight.seatType == 0 ? IRJointComponentType.jctClip : IRJointComponentType.jctLeg);
			profilePanel.Controls.Add(ucProfile);
		}
		
		public void SetLayout()
		{
			// Layout
			LayoutHelper.ApplyLayout(ThisExtension, this);
			m_Images.UpdateCombos(ref Conn2MainComboBoxImage, ref Conn2BeamComboBoxImage, ref PositionComboBoxImage, m_Data, m_seatParams);
			m_DFM.AddUnitObject(lsEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
			// Registers the length box in connection-dimension units with a base minimum of 1e-12.
			m_DFM.SetBaseMinValue(lsEditBox, true, 0.000000000001);
			
			if (m_extensionType == REXInterfaceType.cREX_Interface)
			{
				seatImageUserControl.SetLayout(m_seatParams.section);
			}
			else
			{
				// SetDialog(RJointConnectionInfo, RJointProfile) is passed as the callback the
				// profile control is bound with.
				ucProfile.BindSection(m_seatParams.section, new SetDialogDelegate(SetDialog));
			}
			
			Conn2MainLabel.Text = m_mainText;
			
			if (m_upper)
				lsIndexLabel.Text = "l{su} =";
			else
				lsIndexLabel.Text = "l{sd} =";
		}
		
		public void SetDialog(RJointConnectionInfo JointInfo, RJointProfile seatProfile)
		{
			m_JointInfo = JointInfo;
			m_SeatProfile = seatProfile;
			SetDialog();
		}
		
		/// <summary>
		/// m_alreadyCreated is raised first so the SelectedIndex and Checked assignments below do
		/// not write back through their handlers; it is cleared at the end.
		/// </summary>
		public void SetDialog()
		{
			m_alreadyCreated = true;
			m_DFM.SetDataBase(lsEditBox, m_seatParams.length.val);
			// Only the upper seat shows the exist check box; the lower seat shows the side label
			// instead.
			sideLabel.Visible = !m_upper;
			existCheckBox.Visible = m_upper;
			Disable();
			
			// Assign data
			Conn2MainComboBoxImage.SelectedIndex = (int)m_seatParams.joint2main;
			Conn2BeamComboBoxImage.SelectedIndex = (int)m_seatParams.joint2beam;
			// Any nonzero position maps to index 1.
			PositionComboBoxImage.SelectedIndex = (int)m_seatParams.position == 0 ? 0 : 1;
			
			if (m_extensionType == REXInterfaceType.cREX_Interface)
			{
				seatImageUserControl.SetDialog();
			}
			else
			{
				// Section
				UpdateProfileInformation();
				ucProfile.SetDialog(m_SeatProfile, m_JointInfo);
			}
			
			m_Images.UpdateBackgroundImage();
			m_alreadyCreated = false;
		}
		
		public void SetData()
		{
			m_seatParams.length.val = m_DFM.GetDataBase(lsEditBox);
			m_seatParams.exist = existCheckBox.Checked;
			// Unlike the handlers, this casts the index directly, so index 2 would become FixType
			// 2.
			m_seatParams.joint2main = (Data.FixType)Conn2MainComboBoxImage.SelectedIndex;
			m_seatParams.joint2beam = (Data.FixType)Conn2BeamComboBoxImage.SelectedIndex;
			m_seatParams.position = (Data.Position)(PositionComboBoxImage.SelectedIndex == 0 ? 0 : 1);
			if (m_extensionType == REXInterfaceType.cREX_Interface)
			{
				seatImageUserControl.SetData();
			}
			else
			{
				ucProfile.SetData();
			}
		}
		
		public void EnableControls(bool enable)
		{
			TittleGroupBox.Enabled = enable;
			// Re-enabling the group box does not restore the per-control state, so the upper seat
			// reapplies the exist check box state.
			if (m_upper)
				if (enable)
					UpdateControlsEnabling(existCheckBox.Checked);
		}
		
		private void Disable()
		{
			// The seat counts as disabled when neither angle nor plate is selected, or when a
			// selected one does not exist on this side (left when mirrored, right otherwise).
			// Example: not mirrored, angle selected, AngleRight.exist false gives true.
			bool disabled = !m_Data.Selection.angle && !m_Data.Selection.plate;
			
			if (m_mirrored)
			{
				if (m_Data.Selection.angle && !m_Data.AngleLeft.exist)
					disabled = true;
				if (m_Data.Selection.plate && !m_Data.PlateLeft.exist)
					disabled = true;
			}
			else
			{
				if (m_Data.Selection.angle && !m_Data.AngleRight.exist)
					disabled = true;
				if (m_Data.Selection.plate && !m_Data.PlateRight.exist)
					disabled = true;
			}
			
			existCheckBox.Enabled = !disabled;
			if (m_upper)
			{
				// Exist false and disabled true gives true, which forces the seat on with its
				// check box locked. Exist false and disabled false gives false, which turns the
				// controls off but leaves the box for the user to tick.
				bool enableExist = m_seatParams.exist ? true : disabled;
				// Setting Checked to its current value raises no event, so the update is done
				// directly. Otherwise the update is left to existCheckBox_CheckedChanged, which
				// acts only when m_alreadyCreated is false.
				if (enableExist == existCheckBox.Checked)
					UpdateControlsEnabling(enableExist);
				else
					existCheckBox.Checked = enableExist;
			}
		}
		
		private void UpdateControlsEnabling(bool enable)
		{
			foreach (Control ctrl in m_controlsList)
				ctrl.Enabled = enable;
			m_Images.UpdateBackgroundImage();
		}
		
		private void Conn2MainComboBoxImage_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (m_alreadyCreated)
				return;
			ComboBox comboBox = sender as ComboBox;
			// Index 0 stays 0; any other index becomes 1.
			m_seatParams.joint2main = (Data.FixType)(comboBox.SelectedIndex == 0 ? 0 : 1);
			if (m_upper)
			{
				m_Data.SeatRight.upper.joint2main = (Data.FixType)(comboBox.SelectedIndex == 0 ? 0 : 1);
				// The right and left seats at this level always get the same joint-to-main type.
				m_Data.SeatLeft.upper.joint2main = m_Data.SeatRight.upper.joint2main;
			}
			else
			{
				m_Data.SeatRight.lower.joint2main = (Data.FixType)(comboBox.SelectedIndex == 0 ? 0 : 1);
				m_Data.SeatLeft.lower.joint2main = m_Data.SeatRight.lower.joint2main;
			}
			
			((RassExtensionInterface)ThisExtension).SetVisibleLayouts();
			m_Images.UpdateBackgroundImage();
		}
		
		private void Conn2BeamComboBoxImage_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (m_alreadyCreated)
				return;
			ComboBox comboBox = sender as ComboBox;
			m_seatParams.joint2beam = (Data.FixType)(comboBox.SelectedIndex == 0 ? 0 : 1);
			((RassExtensionInterface)ThisExtension).SetVisibleLayouts();
			m_Images.UpdateBackgroundImage();
		}
		
		private void PositionComboBoxImage_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (m_alreadyCreated)
				return;
			// Only the parameter is stored; no layout or image refresh follows.
			m_seatParams.position = (Data.Position)(PositionComboBoxImage.SelectedIndex == 0 ? 0 : 1);
		}
		
		private void existCheckBox_CheckedChanged(object sender, EventArgs e)
		{
			if (m_alreadyCreated)
				return;
			CheckBox cB = sender as CheckBox;
			
			m_seatParams.exist = cB.Checked;
			UpdateControlsEnabling(cB.Checked);
		}
		
		void UsrCtrlSeat_VisibleChanged(object sender, EventArgs e)
		{
			// Runs only after the first SetDialog, and only when the control becomes visible.
			if (m_alreadyCreated || !Visible)
				return;
			if (ThisExtension.ThisApplication.Context2.Product.Type == REXInterfaceType.cREX_Robot_Interface)
			{
				bool clip = ucProfile.Type == IRJointComponentType.jctClip;
				bool L = m_Data.SeatRight.seatType == Data.SeatsParams.SeatType.seatL;
				
				// True exactly when the profile control's clip/leg type no longer matches the seat
				// type, e.g. seatL with a clip profile, so the profile is reloaded.
				if ((L && !clip) || (!L && clip))
				{
					UpdateProfileInformation();
					ucProfile.SetDialog(m_SeatProfile, m_JointInfo);
				}
			}
			
			RassExtensionInterface ext = (RassExtensionInterface)ThisExtension;
			if (m_upper)
			{
				// Because m_alreadyCreated is false here, this assignment raises the handler,
				// which writes the same value to both sides and refreshes layouts.
				Conn2MainComboBoxImage.SelectedIndex = (int)m_Data.SeatRight.upper.joint2main == 0 ? 0 : 1;
				if (m_Data.Selection.symmetrical && m_mirrored)
				{
					// A symmetrical connection's mirrored seat takes the right seat's parameters,
					// section and material.
					m_seatParams.Copy(m_Data.SeatRight.upper);
					m_SeatProfile.Section = ext.GetRUSeat().Section;
					m_SeatProfile.Material = ext.GetRUSeat().Material;
				}
			}
			else
			{
				Conn2MainComboBoxImage.SelectedIndex = (int)m_Data.SeatRight.lower.joint2main == 0 ? 0 : 1;
				if (m_Data.Selection.symmetrical && m_mirrored)
				{
					m_seatParams.Copy(m_Data.SeatRight.lower);
					m_SeatProfile.Section = ext.GetRLSeat().Section;
					m_SeatProfile.Material = ext.GetRLSeat().Material;
				}
			}
			
			// Update information from mirrored
			if (m_Data.Selection.symmetrical && m_mirrored)
			{
				// These assignments also raise their handlers, which store the values back into
				// m_seatParams.
				existCheckBox.Checked = m_seatParams.exist;
				m_DFM.SetDataBase(lsEditBox, m_seatParams.length.val);
				PositionComboBoxImage.SelectedIndex = (int)m_seatParams.position == 0 ? 0 : 1;
				ucProfile.sectionButton.Text = m_SeatProfile.Section;
				ucProfile.materialCombo.Text = m_SeatProfile.Material;
			}
			
			Disable();
			m_Images.UpdateBackgroundImage();
			// The position choice is shown only for the seatL seat type.
			PositionComboBoxImage.Visible = m_Data.SeatRight.seatType == Data.SeatsParams.SeatType.seatL;
			PositionLabel.Visible = m_Data.SeatRight.seatType == Data.SeatsParams.SeatType.seatL;
		}
		
		private void lsEditBox_Leave(object sender, EventArgs e)
		{
			if (m_alreadyCreated)
				return;
			// Stores the length in base units, then calls SetE1 on the extension.
			m_seatParams.length.val = m_DFM.GetDataBase(lsEditBox);
			((RassExtensionInterface)ThisExtension).SetE1();
		}
		
		// Update information about current profile in rjointprofile from robot.
		private void UpdateProfileInformation()
		{
			ucProfile.Type = (int)m_Data.SeatRight.seatType == 0 ? IRJointComponentType.jctClip : IRJointComponentType.jctLeg;
			RassExtensionInterface ext = (RassExtensionInterface)ThisExtension;
			
			// Mirrored selects a left profile (LU/LL) and m_upper selects upper or lower; exactly
			// one of the four conditions holds.
			if (m_mirrored && m_upper)
				m_SeatProfile = ext.GetLUSeat();
			if (m_mirrored && !m_upper)
				m_SeatProfile = ext.GetLLSeat();
				
			if (!m_mirrored && m_upper)
				m_SeatProfile = ext.GetRUSeat();
			if (!m_mirrored && !m_upper)
				m_SeatProfile = ext.GetRLSeat();
				
			// Read profile.
			RobotApplication robApp = ThisExtension.Robot.RobotApplication as RobotApplication;
			// Requires m_JointInfo to be set, since its DefType is read here. The same profile is
			// read into both the profile control's section and this seat's section.
			RobotDataManagers.ReadSectionData(m_SeatProfile, ref ucProfile.m_Section, robApp, ThisExtension.Units, m_JointInfo.DefType);
			RobotDataManagers.ReadSectionData(m_SeatProfile, ref m_seatParams.section, robApp, ThisExtension.Units, m_JointInfo.DefType);
		}
	}
}
