/*
 * Edits the weld sizes of a column base connection (main plate, wedge, washer, stiffeners, bearing
 * and extra plates) by overriding the hooks of the base connection editor. The constructor builds
 * the controls, and InitializeControl_Common registers the six edit boxes as length values.
 * SetDialog_Common copies ThisData.Welds into the boxes and sets which controls are enabled or
 * visible, and SetData_Common writes the boxes and checkbox back. The IsPinned query is answered
 * from ThisData or from the Robot factory, depending on which Query override runs. The public
 * Refresh methods let other code re-evaluate the stiffener and wedge controls and the diagram
 * after those settings change.
 */
using ColumnBaseJoint;
using RobotIntegration;
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Common.Engine.Controls;
using REX.Common.Steel.Connections;
using static REX.DSteelConnColumnB.Data;
using REX.DSteelConnColumnB.Properties;

namespace SteelConnectionWelds
{
	/// <summary>
	/// User control with welds.
	/// </summary>
	internal class WeldsControl : ConnectionEditing.ConnectionEditorControl
	{
		/// <summary>
		/// Query: "IsPinned"
		/// </summary>
		private const string IsPinnedQuery = "IsPinned";

		#region Variables

		private IContainer components;
		private REXPictureBox pictureBox;
		/// <summary>
		/// Each float edit box is paired with one ThisData.Welds member through DFM: asEditBox with
		/// aStiff, aEditBox with aWasher, awEditBox with aWedge and apEditBox with aPlate;
		/// abEditBox and ap1EditBox, declared below, go with aBearn and aPlates.
		/// </summary>
		private REXEditBox asEditBox;
		private REXEditBox aEditBox;
		private REXEditBox awEditBox;
		private REXEditBox apEditBox;
		private REXIndexLabel apIndexLabel;
		private Label StiffenersLabel;
		private Label WasherLabel;
		private Label WedgeLabel;
		private Label MainPlateLabel;
		private REXIndexLabel asIndexLabel;
		private GroupBox WeldsGroupBox;
		private REXIndexLabel aIndexLabel;
		private REXIndexLabel awIndexLabel;
		/// <summary>
		/// Holds ThisData.Welds.isPlatesWeld while the page is open, and its CheckedChanged handler
		/// enables or disables ap1EditBox.
		/// </summary>
		private CheckBox AddPlateCheckBox;
		private REXIndexLabel abIndexLabel;
		private REXEditBox abEditBox;
		private Label BearningLabel;
		private REXEditBox ap1EditBox;
		private REXIndexLabel ap1IndexLabel;
		#endregion //Variables

		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="Ext">Extension.</param>
		public WeldsControl(REX.Common.REXExtension Ext) : base(Ext)
		{
			// The designer controls must exist before InitializeControl runs, because the Common
			// overrides below use these fields.
			InitializeComponent();
			InitializeControl();
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Dispose.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			// components stays null unless the designer created non-control components, so it is
			// disposed only when present.
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer layout, with text and positions taken from the resources. Every edit box starts
		/// as a Float field with OnDisableAction SetEmpty; the code below switches that per box
		/// before disabling it.
		/// </summary>
		private void InitializeComponent()
		{
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WeldsControl));
			this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
			this.asEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.aEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.apEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.apIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.awEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.StiffenersLabel = new System.Windows.Forms.Label();
			this.WasherLabel = new System.Windows.Forms.Label();
			this.WedgeLabel = new System.Windows.Forms.Label();
			this.MainPlateLabel = new System.Windows.Forms.Label();
			this.asIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.WeldsGroupBox = new System.Windows.Forms.GroupBox();
			this.ap1EditBox = new Autodesk.REX.Controls.REXEditBox();
			this.ap1IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.abIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.abEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.BearningLabel = new System.Windows.Forms.Label();
			this.AddPlateCheckBox = new System.Windows.Forms.CheckBox();
			this.aIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.awIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
			this.WeldsGroupBox.SuspendLayout();
			this.SuspendLayout();
			// 
			// pictureBox
			// 
			this.pictureBox.BackColor = System.Drawing.Color.White;
			this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			resources.ApplyResources(this.pictureBox, "pictureBox");
			this.pictureBox.Name = "pictureBox";
			this.pictureBox.TabStop = false;
			// 
			// asEditBox
			// 
			this.asEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.asEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.asEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.asEditBox.Complex = false;
			this.asEditBox.ComplexSpaceSeparator = false;
			this.asEditBox.ComplexUnitOnEnd = false;
			this.asEditBox.CorrectValue = "";
			this.asEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
			this.asEditBox.Epsilon = 0;
			this.asEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.asEditBox, "asEditBox");
			this.asEditBox.MaxTokens = 0;
			this.asEditBox.MinTokens = 0;
			this.asEditBox.Name = "asEditBox";
			this.asEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SetEmpty;
			this.asEditBox.OriginalTextOnEnter = true;
			this.asEditBox.RangeMax = 0;
			this.asEditBox.RangeMin = 0;
			this.asEditBox.RememberCorrect = true;
			this.asEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Precision;
			this.asEditBox.RoundingIncrement = 1E-08;
			this.asEditBox.Separator = ".";
			// 
			// aEditBox
			// 
			this.aEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.aEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.aEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.aEditBox.Complex = false;
			this.aEditBox.ComplexSpaceSeparator = false;
			this.aEditBox.ComplexUnitOnEnd = false;
			this.aEditBox.CorrectValue = "";
			this.aEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
			this.aEditBox.Epsilon = 0;
			this.aEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.aEditBox, "aEditBox");
			this.aEditBox.MaxTokens = 0;
			this.aEditBox.MinTokens = 0;
			this.aEditBox.Name = "aEditBox";
			this.aEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SetEmpty;
			this.aEditBox.OriginalTextOnEnter = true;
			this.aEditBox.RangeMax = 0;
			this.aEditBox.RangeMin = 0;
			this.aEditBox.RememberCorrect = true;
			this.aEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Precision;
			this.aEditBox.RoundingIncrement = 1E-08;
			this.aEditBox.Separator = ".";
			// 
			// apEditBox
			// 
			this.apEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.apEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.apEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.apEditBox.Complex = false;
			this.apEditBox.ComplexSpaceSeparator = false;
			this.apEditBox.ComplexUnitOnEnd = false;
			this.apEditBox.CorrectValue = "";
			this.apEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
			this.apEditBox.Epsilon = 0;
			this.apEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.apEditBox, "apEditBox");
			this.apEditBox.MaxTokens = 0;
			this.apEditBox.MinTokens = 0;
			this.apEditBox.Name = "apEditBox";
			this.apEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SetEmpty;
			this.apEditBox.OriginalTextOnEnter = true;
			this.apEditBox.RangeMax = 0;
			this.apEditBox.RangeMin = 0;
			this.apEditBox.RememberCorrect = true;
			this.apEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Precision;
			this.apEditBox.RoundingIncrement = 1E-08;
			this.apEditBox.Separator = ".";
			// 
			// apIndexLabel
			// 
			this.apIndexLabel.IndexCoeff = 0.9;
			this.apIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.apIndexLabel, "apIndexLabel");
			this.apIndexLabel.Name = "apIndexLabel";
			// 
			// awEditBox
			// 
			this.awEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.awEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.awEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.awEditBox.Complex = false;
			this.awEditBox.ComplexSpaceSeparator = false;
			this.awEditBox.ComplexUnitOnEnd = false;
			this.awEditBox.CorrectValue = "";
			this.awEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
			this.awEditBox.Epsilon = 0;
			this.awEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.awEditBox, "awEditBox");
			this.awEditBox.MaxTokens = 0;
			this.awEditBox.MinTokens = 0;
			this.awEditBox.Name = "awEditBox";
			this.awEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SetEmpty;
			this.awEditBox.OriginalTextOnEnter = true;
			this.awEditBox.RangeMax = 0;
			this.awEditBox.RangeMin = 0;
			this.awEditBox.RememberCorrect = true;
			this.awEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Precision;
			this.awEditBox.RoundingIncrement = 1E-08;
			this.awEditBox.Separator = ".";
			// 
			// StiffenersLabel
			// 
			resources.ApplyResources(this.StiffenersLabel, "StiffenersLabel");
			this.StiffenersLabel.Name = "StiffenersLabel";
			// 
			// WasherLabel
			// 
			resources.ApplyResources(this.WasherLabel, "WasherLabel");
			this.WasherLabel.Name = "WasherLabel";
			// 
			// WedgeLabel
			// 
			resources.ApplyResources(this.WedgeLabel, "WedgeLabel");
			this.WedgeLabel.Name = "WedgeLabel";
			// 
			// MainPlateLabel
			// 
			resources.ApplyResources(this.MainPlateLabel, "MainPlateLabel");
			this.MainPlateLabel.Name = "MainPlateLabel";
			// 
			// asIndexLabel
			// 
			this.asIndexLabel.IndexCoeff = 0.9;
			this.asIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.asIndexLabel, "asIndexLabel");
			this.asIndexLabel.Name = "asIndexLabel";
			// 
			// WeldsGroupBox
			// 
			this.WeldsGroupBox.Controls.Add(this.ap1EditBox);
			this.WeldsGroupBox.Controls.Add(this.ap1IndexLabel);
			this.WeldsGroupBox.Controls.Add(this.abIndexLabel);
			this.WeldsGroupBox.Controls.Add(this.abEditBox);
			this.WeldsGroupBox.Controls.Add(this.BearningLabel);
			this.WeldsGroupBox.Controls.Add(this.AddPlateCheckBox);
			this.WeldsGroupBox.Controls.Add(this.asEditBox);
			this.WeldsGroupBox.Controls.Add(this.aEditBox);
			this.WeldsGroupBox.Controls.Add(this.awEditBox);
			this.WeldsGroupBox.Controls.Add(this.apEditBox);
			this.WeldsGroupBox.Controls.Add(this.asIndexLabel);
			this.WeldsGroupBox.Controls.Add(this.aIndexLabel);
			this.WeldsGroupBox.Controls.Add(this.awIndexLabel);
			this.WeldsGroupBox.Controls.Add(this.apIndexLabel);
			this.WeldsGroupBox.Controls.Add(this.StiffenersLabel);
			this.WeldsGroupBox.Controls.Add(this.WasherLabel);
			this.WeldsGroupBox.Controls.Add(this.WedgeLabel);
			this.WeldsGroupBox.Controls.Add(this.MainPlateLabel);
			resources.ApplyResources(this.WeldsGroupBox, "WeldsGroupBox");
			this.WeldsGroupBox.Name = "WeldsGroupBox";
			this.WeldsGroupBox.TabStop = false;
			// 
			// ap1EditBox
			// 
			this.ap1EditBox.BackColor = System.Drawing.SystemColors.Window;
			this.ap1EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.ap1EditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.ap1EditBox.Complex = false;
			this.ap1EditBox.ComplexSpaceSeparator = false;
			this.ap1EditBox.ComplexUnitOnEnd = false;
			this.ap1EditBox.CorrectValue = "";
			this.ap1EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
			this.ap1EditBox.Epsilon = 0;
			this.ap1EditBox.InvalidCharacters = "";
			resources.ApplyResources(this.ap1EditBox, "ap1EditBox");
			this.ap1EditBox.MaxTokens = 0;
			this.ap1EditBox.MinTokens = 0;
			this.ap1EditBox.Name = "ap1EditBox";
			this.ap1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SetEmpty;
			this.ap1EditBox.OriginalTextOnEnter = true;
			this.ap1EditBox.RangeMax = 0;
			this.ap1EditBox.RangeMin = 0;
			this.ap1EditBox.RememberCorrect = true;
			this.ap1EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Precision;
			this.ap1EditBox.RoundingIncrement = 1E-08;
			this.ap1EditBox.Separator = ".";
			// 
			// ap1IndexLabel
			// 
			this.ap1IndexLabel.IndexCoeff = 0.9;
			this.ap1IndexLabel.LeftAlign = false;
			resources.ApplyResources(this.ap1IndexLabel, "ap1IndexLabel");
			this.ap1IndexLabel.Name = "ap1IndexLabel";
			// 
			// abIndexLabel
			// 
			this.abIndexLabel.IndexCoeff = 0.9;
			this.abIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.abIndexLabel, "abIndexLabel");
			this.abIndexLabel.Name = "abIndexLabel";
			// 
			// abEditBox
			// 
			this.abEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.abEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.abEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
			this.abEditBox.Complex = false;
			this.abEditBox.ComplexSpaceSeparator = false;
			this.abEditBox.ComplexUnitOnEnd = false;
			this.abEditBox.CorrectValue = "";
			this.abEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Float;
			this.abEditBox.Epsilon = 0;
			this.abEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.abEditBox, "abEditBox");
			this.abEditBox.MaxTokens = 0;
			this.abEditBox.MinTokens = 0;
			this.abEditBox.Name = "abEditBox";
			this.abEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SetEmpty;
			this.abEditBox.OriginalTextOnEnter = true;
			this.abEditBox.RangeMax = 0;
			this.abEditBox.RangeMin = 0;
			this.abEditBox.RememberCorrect = true;
			this.abEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Precision;
			this.abEditBox.RoundingIncrement = 1E-08;
			this.abEditBox.Separator = ".";
			// 
			// BearningLabel
			// 
			resources.ApplyResources(this.BearningLabel, "BearningLabel");
			this.BearningLabel.Name = "BearningLabel";
			// 
			// AddPlateCheckBox
			// 
			resources.ApplyResources(this.AddPlateCheckBox, "AddPlateCheckBox");
			this.AddPlateCheckBox.Name = "AddPlateCheckBox";
			this.AddPlateCheckBox.UseVisualStyleBackColor = true;
			this.AddPlateCheckBox.CheckedChanged += new System.EventHandler(this.AddPlateCheckBox_CheckedChanged);
			// 
			// aIndexLabel
			// 
			this.aIndexLabel.IndexCoeff = 0.9;
			this.aIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.aIndexLabel, "aIndexLabel");
			this.aIndexLabel.Name = "aIndexLabel";
			// 
			// awIndexLabel
			// 
			this.awIndexLabel.IndexCoeff = 0.9;
			this.awIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.awIndexLabel, "awIndexLabel");
			this.awIndexLabel.Name = "awIndexLabel";
			// 
			// UsrCtrlWelds
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.WeldsGroupBox);
			this.Controls.Add(this.pictureBox);
			this.Name = "UsrCtrlWelds";
			((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
			this.WeldsGroupBox.ResumeLayout(false);
			this.WeldsGroupBox.PerformLayout();
			this.ResumeLayout(false);

		}
		#endregion //Windows Form Designer generated code

		/// <summary>
		/// Initialization of the control data (initialization common to both calculation engines).
		/// </summary>
		protected override void InitializeControl_Common()
		{
			//Operations with a universal calculation module:
			REX.Common.REXUnits.EnumUnits unitType = REX.Common.REXUnits.EnumUnits.Length_mm;
			// All six boxes are registered with the same length unit and factor 1, which are the
			// same boxes that SetDataBase and GetDataBase use later.
			base.DFM.AddUnitObject(apEditBox, unitType, 1);
			base.DFM.AddUnitObject(awEditBox, unitType, 1);
			base.DFM.AddUnitObject(aEditBox, unitType, 1);
			base.DFM.AddUnitObject(asEditBox, unitType, 1);
			base.DFM.AddUnitObject(abEditBox, unitType, 1);
			base.DFM.AddUnitObject(ap1EditBox, unitType, 1);
		}

		/// <summary>
		/// Set the general layout of the control (settings common to both calculation cores).
		/// If there is a need to configure the control in the design (through checkbuttons, comboboxes, 
		/// and others), then it is necessary to do that after including LoadContent () in the InitializeControl method.
		/// </summary>
		protected override void SetLayout_Common()
		{
		}

		/// <summary>
		/// Setting default data in dialog.
		/// </summary>
		protected override void SetDialog_Common()
		{
			// Initializing data/controls that are common to both cores of calculation.
			base.DFM.SetDataBase(apEditBox, ThisData.Welds.aPlate);
			base.DFM.SetDataBase(awEditBox, ThisData.Welds.aWedge);
			base.DFM.SetDataBase(aEditBox, ThisData.Welds.aWasher);
			base.DFM.SetDataBase(asEditBox, ThisData.Welds.aStiff);
			base.DFM.SetDataBase(abEditBox, ThisData.Welds.aBearn);
			base.DFM.SetDataBase(ap1EditBox,ThisData.Welds.aPlates);
			
			// code and isPin together decide which controls this dialog offers.
			JointCodeNumber code = ThisData.Global.code;
			bool isPin = false;
			
			// If the query returns null, isPin stays false and the bearing controls stay hidden.
			object tmp = base.Query(IsPinnedQuery);
			if (tmp != null)
			{
				isPin = (bool)tmp;
			}

			// WinForms raises CheckedChanged only when Checked actually changes. If the box
			// already matches isPlatesWeld, the handler is called directly; otherwise assigning
			// Checked raises it. Either way, ap1EditBox is set up exactly once.
			if ((JointCodeNumber.EURO == code) 
			    || (JointCodeNumber.CM66 == code))
			{
				AddPlateCheckBox.Enabled = true;
				if(AddPlateCheckBox.Checked == ThisData.Welds.isPlatesWeld)
				{
					//Запуск события, инициализацию скинет на событие
					AddPlateCheckBox_CheckedChanged(this.AddPlateCheckBox, null);
				}
				else
				{
					//При обновлении состояния говорим, что состояние сменилось
					AddPlateCheckBox.Checked = ThisData.Welds.isPlatesWeld;
				}
			}
			else
			{
				// Codes other than EURO and CM66 force the extra-plate weld off by the same
				// either/or route, so ap1EditBox ends up disabled.
				AddPlateCheckBox.Enabled = false;
				if(AddPlateCheckBox.Checked)
				{
					//при сбросе состояния говорим, что состояние сменилось
					AddPlateCheckBox.Checked = false;
				}
				else
				{
					AddPlateCheckBox_CheckedChanged(this.AddPlateCheckBox, null);
				}
			}
			
			
			//Parameters relating to pinned (hinge) column base.
			if ((isPin) &&
			    ((JointCodeNumber.EURO == code) ||
			     (JointCodeNumber.CM66 == code)))
			{
				// This sets visibility only. Whether the bearing box is editable is decided
				// separately in UpdateStiffenerControls.
				BearningLabel.Visible = true;
				abIndexLabel.Visible = true;
				abEditBox.Visible = true;
			}
			else
			{
				BearningLabel.Visible = false;
				abIndexLabel.Visible = false;
				abEditBox.Visible = false;
			}
			
			//Set stiff/welds params.
			WasherLabel.Enabled = false;
			// The washer weld row is always disabled here. StayLastData is set before Enabled is
			// cleared, so the disable uses that action rather than the designer's SetEmpty.
			aIndexLabel.Enabled = false;
			aEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StayLastData;
			aEditBox.Enabled = false;

			//Обновление состояния.
			UpdateStiffenerControls();
			// The stiffener and wedge states are applied before the image is picked, and the image
			// depends on both of those settings.
			UpdateWedgeControls();
			UpdateDiagramImage();
		}

		/// <summary>
		/// Transfer control data into the corresponding variables.
		/// </summary>
		protected override void SetData_Common()
		{
			// Data transfer variables. Clearing data is performed when loading the page.
			ThisData.Welds.aPlate=base.DFM.GetDataBase(apEditBox);
			ThisData.Welds.aWedge=base.DFM.GetDataBase(awEditBox);
			ThisData.Welds.aWasher=base.DFM.GetDataBase(aEditBox);
			ThisData.Welds.aStiff=base.DFM.GetDataBase(asEditBox);
			ThisData.Welds.aBearn=base.DFM.GetDataBase(abEditBox);
			ThisData.Welds.aPlates=base.DFM.GetDataBase(ap1EditBox);
			// Storing the checkbox lets the next SetDialog_Common restore it.
			ThisData.Welds.isPlatesWeld = AddPlateCheckBox.Checked;
		}

		#region Query
		/// <summary>
		/// Check the universal calculation module queries.
		/// </summary>
		/// <param name="strQuery">Query string that identifies exactly what user needs to know.</param>
		/// <param name="paArgs">Additional arguments information of which that is dependent on the query itself. These arguments may be
		/// needed for the clarification of the query.</param>
		/// <returns>Returns the object with the meaning of the request (soft core).</returns>
		protected override object Query_CodeIndependent(string strQuery, params object[] paArgs)
		{
			// Only IsPinnedQuery is recognised; any other string returns null.
			switch (strQuery)
			{
					//Determining the calculation scheme.
				case IsPinnedQuery:
					return ThisData.Global.columnBaseType == REX.DSteelConnColumnB.Data.ColumnBaseType.PINNED;
					
					
				default:
					break;
			}
			
			return null;
		}

		/// <summary>
		/// Check the soft core queries.
		/// </summary>
		/// <param name="strQuery">Query string that identifies exactly what user needs to know.</param>
		/// <param name="paArgs">Additional arguments information of which that is dependent on the query itself. These arguments may be
		/// needed for the clarification of the query.</param>
		/// <returns>Returns the object with the meaning of the request (soft core).</returns>
		protected override object Query_Robot(string strQuery, params object[] paArgs)
		{
			switch (strQuery)
			{
					//Determining the calculation scheme.
				case IsPinnedQuery:
					// The Robot path asks the Robot factory for the joint kind instead of reading
					// ThisData; it needs ThisExtension to be a ColumnBaseExtension.
					return (ColumnBaseConnection.JointKind.Pinned == ((ColumnBaseExtension)base.ThisExtension).RobotFactoryAccess.GetJointKind());
					
				default:
					break;
			}
			
			return null;
		}
		#endregion

		/// <summary>
		/// Updates the stiffener weld controls and the image.
		/// </summary>
		public void RefreshStiffenerState()
		{
			// Other code calls these public entry points when stiffener or wedge settings change,
			// so that the enabled state and the diagram stay consistent.
			UpdateStiffenerControls();
			UpdateDiagramImage();
			return;
		}

		/// <summary>
		/// Updates the wedge weld controls and the image.
		/// </summary>
		public void RefreshWedgeState()
		{
			UpdateWedgeControls();
			UpdateDiagramImage();
			return;
		}

		/// <summary>
		/// Setting conditions: If responsible for the dimensions of the stop of the stiffeners.
		/// </summary>
		public void UpdateStiffenerControls()
		{
			// If no data is loaded yet, the controls are left as they are.
			if (ThisData == null)
			{
				return;
			}
			
			//Setting logic.
			if ((ThisData.BaseStiffTypes.stiffType != BaseStiffTypesParams.StiffTypes.none) ||
			    ((BaseStiffTypesParams.PinnCompls.welds == ThisData.BaseStiffTypes.pinnCompl) && 
			     (BaseStiffTypesParams.PinnComplStiffTypes.none != ThisData.BaseStiffTypes.pinnComplStiffType)))
			{
				// Stiffener welds are enabled when any base stiffener type is set, or when the
				// pinned completion is welds and has a stiffener type. For example, with stiffType
				// none, pinnCompl welds and pinnComplStiffType none, this row is disabled.
				StiffenersLabel.Enabled = true;
				asIndexLabel.Enabled = true;
				
				asEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SetEmpty;
				asEditBox.Enabled = true;
			}
			else
			{
				StiffenersLabel.Enabled = false;
				asIndexLabel.Enabled = false;
				
				// StayLastData is set before disabling so the box keeps its last value instead of
				// being emptied.
				asEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StayLastData;
				asEditBox.Enabled = false;
			}
			
			//Parameters relating to pinned (hinge) column base.
			//Getting data.
			bool isPin = (REX.DSteelConnColumnB.Data.ColumnBaseType.PINNED == ThisData.Global.columnBaseType);
			// The bearing weld needs all three conditions: a pinned base, pinnCompl set to welds,
			// and code EURO or CM66.
			JointCodeNumber code = ThisData.Global.code;
			
			//Setting logic.
			if ((isPin) && (BaseStiffTypesParams.PinnCompls.welds == ThisData.BaseStiffTypes.pinnCompl) && 
			    ((JointCodeNumber.EURO == code) || 
			     (JointCodeNumber.CM66 == code)))
			{
				BearningLabel.Enabled = true;
				abIndexLabel.Enabled = true;
				abEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SetEmpty;
				abEditBox.Enabled = true;
			}
			else
			{
				BearningLabel.Enabled = false;
				abIndexLabel.Enabled = false;
				abEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StayLastData;
				abEditBox.Enabled = false;
			}
		}

		/// <summary>
		/// Setting conditions: if responsible for dimensions among plates or gum.
		/// </summary>
		public void UpdateWedgeControls()
		{
			if (ThisData == null)
			{
				return;
			}
			
			//Setting logic.
			if (ThisData.Wedge.type != WedgeParams.Types.no)
			{
				// The wedge weld is editable for any wedge type except no.
				WedgeLabel.Enabled = true;
				awIndexLabel.Enabled = true;
				awEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SetEmpty;
				awEditBox.Enabled = true;
			}
			else
			{
				WedgeLabel.Enabled = false;
				awIndexLabel.Enabled = false;
				awEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StayLastData;
				awEditBox.Enabled = false;
			}
		}

		/// <summary>
		/// Image setting.
		/// </summary>
		public void UpdateDiagramImage()
		{
			if (ThisData == null)
			{
				return;
			}
			
			//Change image on the assumption of wedges.
			//Setting logic.
			if ((ThisData.BaseStiffTypes.stiffType != BaseStiffTypesParams.StiffTypes.none) ||
			    (ThisData.BaseStiffTypes.pinnCompl == BaseStiffTypesParams.PinnCompls.welds))
			{
				// The image is one of four, from two tests: stiffeners yes/no and wedge yes/no.
				// The stiffener test here ignores pinnComplStiffType, so pinnCompl welds alone
				// selects a stiffener image.
				if (ThisData.Wedge.type == WedgeParams.Types.no)
				{
					pictureBox.Image = Resources.BmpWeldsWithoutWedgeWithStiff();
				}
				else
				{
					pictureBox.Image = Resources.BmpWeldsWithStiffs();
				}
			}
			else
			{
				if (ThisData.Wedge.type == WedgeParams.Types.no)
				{
					pictureBox.Image = Resources.BmpWeldsWithoutWedgeStiffs();
				}
				else
				{
					pictureBox.Image = Resources.BmpWeldsWithoutStiffs();
				}
			}
		}

		/// <summary>
		/// Changes to the stiffener/plates weld select checkbox.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void AddPlateCheckBox_CheckedChanged(object sender, System.EventArgs e)
		{
			// The sender must be a CheckBox. SetDialog_Common passes AddPlateCheckBox itself with
			// null event args, which this handler does not read.
			CheckBox cb = (CheckBox) sender;
			if(cb.Checked)
			{
				// A positive stored value is kept. Zero or a negative value is replaced with
				// 3.0/1000 (0.003) before the box is enabled.
				double val=DFM.GetDataBase(ap1EditBox);
				if(val>0)
				{
					
				}
				else
				{
					DFM.SetDataBase(ap1EditBox, 3.0/1000);
				}
				ap1IndexLabel.Enabled = true;

				ap1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SetEmpty;
				ap1EditBox.Enabled = true;
			}
			else
			{
				// When unchecked, the box is disabled with StayLastData so its value is kept
				// rather than cleared.
				ap1IndexLabel.Enabled = false;

				ap1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StayLastData;
				ap1EditBox.Enabled = false;
			}
			
			return;
		}
	}
}
