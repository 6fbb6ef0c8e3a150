/*
 * Fills a read-only panel from the extension's beam data and binds its eleven edit boxes to a
 * ParameterBinder by slot index. LoadBeamData does the work: it registers each control, writes
 * section snapshot values and span geometry into them, hides the fields that do not apply to
 * Robot, then disables every edit box and picks the picture. SetPicture and SetAllFloors read the
 * beamData field that LoadBeamData assigns, so they only work after it. SaveOptions writes the one
 * editable choice, the checkbox, back to the same beamData object.
 */
using System;
using System.Windows.Forms;
using static REX.DReinfBeam.Resources.Strings.Texts;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using CREXEditbox = Autodesk.REX.Controls.CREXEditbox;
using REX.API;
using BeamReinforcement;
using BeamDesign;
using BeamParameters;
using ExtensionLaunching;

namespace BeamGeometry
{
	internal partial class BeamGeometryControl : REX.Common.REXExtensionControl
	{
		public BeamGeometryControl(REX.Common.REXExtension Ext) : base(Ext)
		{
			//
			// The InitializeComponent() call is required for Windows Forms designer support.
			//
			InitializeComponent();
		}

		public void ShowPanel()
		{
			BeamReinforcementExtension extension = (BeamReinforcementExtension)ThisExtension;
			ExtensionLauncher.ApplyLabels(extension, this);
		}

		public void LoadBeamData()
		{
			BeamReinforcementExtension extension = (BeamReinforcementExtension)ThisExtension;
			beamData = extension.GetBeamData();
			// The binder is sized for slots 0 to 10, matching the SetControl indices below; each
			// control is registered before any SetText or SetValue writes to its slot.
			parameterBinder = new ParameterBinder(extension, 11, extension.ThisApplication.Context2.Product.Type);

			BeamDesignData.SectionSnapshot snapshot = beamData.Results as BeamDesignData.SectionSnapshot;
			parameterBinder.SetControl(0, edFamily);
			parameterBinder.SetControl(1, edType);
			parameterBinder.SetControl(2, edLevel);
			parameterBinder.SetControl(3, edSpanCount);
			parameterBinder.SetControl(4, edB);
			parameterBinder.SetControl(5, edH);
			parameterBinder.SetControl(6, edLb);
			parameterBinder.SetControl(7, edCount);
			parameterBinder.SetControl(8, edE0);
			parameterBinder.SetControl(9, edE1);
			parameterBinder.SetControl(10, edHs);
			// If Results is not a SectionSnapshot, slots 0–2 and 7–10 are left unfilled, but the
			// span geometry below is still loaded.
			if (snapshot != null)
			{
				parameterBinder.SetText(0, snapshot.Material);
				parameterBinder.SetText(1, snapshot.Quantity);
				parameterBinder.SetText(2, snapshot.Grade);

				parameterBinder.SetValue(7, snapshot.Number);
				parameterBinder.SetValue(8, snapshot.Spacing);
				parameterBinder.SetValue(9, snapshot.EndSpacing);
				if (extension.Context.Product.Type == REXInterfaceType.Robot)
				{
					parameterBinder.SetValue(10, beamData.SpanGeometry.GeomH1);
				}
				else if (beamData.SpanGeometry.Section == REX.DReinfBeam.eBeamSection.Tshape)
				{
					// For a T-section outside Robot, slot 10 shows total height minus GeomH1; e.g.
					// GeomHBeam 0.60 and GeomH1 0.15 give 0.45.
					parameterBinder.SetValue(10, beamData.SpanGeometry.GeomHBeam - beamData.SpanGeometry.GeomH1);
				}
				else
				{
					parameterBinder.SetValue(10, beamData.SpanGeometry.GeomH1);
				}

				// Switching away from the designer's BackToCorrect matters because
				// DisableEditBoxes later disables every edit box.
				if (snapshot.SpacingEnabled == false)
				{
					edE0.OnDisableAction = CREXEditbox.EditBox.EOnDisable.WriteCorrectValue;
					edE1.OnDisableAction = CREXEditbox.EditBox.EOnDisable.WriteCorrectValue;
				}
				if (snapshot.IsEnabled == false)
				{
					edLevel.OnDisableAction = CREXEditbox.EditBox.EOnDisable.WriteCorrectValue;
				}
			}

			parameterBinder.SetValue(3, beamData.SpanGeometry.GeomNumberSpan);
			parameterBinder.SetValue(4, beamData.SpanGeometry.GeomBBeam);
			parameterBinder.SetValue(5, beamData.SpanGeometry.GeomHBeam);
			parameterBinder.SetValue(6, beamData.SpanGeometry.GeomLength);

			chkSaveDataOnly.Checked = beamData.UseAltLayout;
			if (extension.Context.Product.Type == REXInterfaceType.Robot)
			{
				// On Robot the type, level, count and spacing fields and the save-data checkbox
				// are hidden.
				foreach (Control c in new Control[] {chkSaveDataOnly, label2, edType, groupBox3, label23,
				edCount, label7, edLevel, label21, label9, edE0, label12, label16, edE1})
				{
					c.Visible = false;
				}
				chkSaveDataOnly.Enabled = false;
				label1.Text = MsgRobotElemName();
			}

			// Walks the whole control tree, so the group boxes' edit boxes become read-only too.
			DisableEditBoxes(Controls);

			// Set picture
			SetPicture();

			// All floors
			SetAllFloors();
		}

		public void SaveOptions()
		{
			// Does nothing if LoadBeamData has not run yet.
			if (beamData != null)
			{
				beamData.UseAltLayout = chkSaveDataOnly.Checked;
			}
		}

		#region PRIVATE METHODS
		private void SetAllFloors()
		{
			if (ThisApplication.Context2.Product.Type == REXInterfaceType.Structure)
			{
				// Whole floors
				beamData.CrossSection.SpanFlags = new bool[3 * beamData.SpanGeometry.GeomNumberSpan];
				for (int ii = 0; ii < beamData.CrossSection.SpanFlags.Length; ii++)
				{
					beamData.CrossSection.SpanFlags[ii] = true;
				}
			}
		}

		private void SetPicture()
		{
			if (ThisApplication.Context.Product.Type != REXInterfaceType.Robot)
			{
				// A GeomH1 above 0.001 selects the T-section picture; anything smaller counts as
				// no flange.
				if (beamData.SpanGeometry.GeomH1 > 0.001)
				{
					pictureBox3.BackgroundImage = REX.DReinfBeam.Resources.Images.Images.BeamGeomT();
				}
				else
				{
					pictureBox3.BackgroundImage = REX.DReinfBeam.Resources.Images.Images.BeamGeom();
				}
			}
			else
			{
				pictureBox3.BackgroundImage = REX.DReinfBeam.Resources.Images.Images.BeamGeomRobot();
			}
		}

		private void DisableEditBoxes(System.Windows.Forms.Control.ControlCollection controls)
		{
			NumericUpDown upDown;
			CREXEditbox.EditBox editBox;
			
			foreach (Control control in controls)
			{
				upDown = control as NumericUpDown;
				// A NumericUpDown is skipped together with its children; every other control is
				// checked and then searched recursively.
				if (upDown == null)
				{
					editBox = control as CREXEditbox.EditBox;
					if (editBox != null)
					{
						editBox.Enabled = false;
					}

					if (control.Controls.Count > 0)
					{
						DisableEditBoxes(control.Controls);
					}
				}
			}
		}
		#endregion
	}
}
