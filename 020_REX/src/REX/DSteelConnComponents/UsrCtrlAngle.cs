/*
 * A WinForms panel for editing one angle cleat of a steel beam connection: its length, its
 * distance, whether it is centred, its side, how it is fixed to the main member and to the beam,
 * and the bolt orientation. The constructor keeps the shared connection data and angle parameters
 * and puts a profile sub-control into profilePanel. SetLayout registers units and binds the
 * section, SetDialog loads stored values into the controls, and SetData writes control values
 * back. Change handlers write into the shared data straight away, ask the picture manager to
 * redraw, and in some cases tell the extension to refresh its layouts or recompute e1.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ImageComboControls;

using REX.Common;
using static REX.Common.REXUnits;
using REX.Common.Engine.Controls;
using REX.Common.Robot.Tools;

using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;

using RobotOM;

using REX.DSteelConnBeamData;
using static REX.DSteelConnBeamData.Data;
using REX.Common.Robot.Components;

using AngleProviders;
using LayoutHelpers;

namespace REX.DSteelConnComponents
{
	 public class UsrCtrlAngle : REXExtensionControl, Common.Robot.Tools.RassExtensionDialInterface
	 {
		  #region UI

        private System.ComponentModel.IContainer components;
		  private System.Windows.Forms.GroupBox TittleGroupBox;
		  private System.Windows.Forms.GroupBox ConnectedGroupBox;
		  private System.Windows.Forms.Label DistanceLabel;
		  private System.Windows.Forms.Label LengthLabel;
		  private System.Windows.Forms.Label Conn2BeamLabel;
		  private System.Windows.Forms.Label Conn2MainLabel;
		  private ImageComboBox Conn2MainComboBoxImage;
		  private ImageComboBox Conn2BeamComboBoxImage;
		  private System.Windows.Forms.Label PositionLabel;
		  private REXIndexLabel daIndexLabel;
		  private REXIndexLabel laIndexLabel;
		  private CheckBox CentralCheckBox;
		  private REXEditBox daEditBox;
		  private REXEditBox laEditBox;
		  private ImageComboBox PositionComboBoxImage;
		  private Panel profilePanel;
		  private UserControlRevitElem userControlRevitElem;
		  private UserCtrlProfileWithLabels userControlProfile;
		  private CheckBox boltsPosCheckBox;
		  private ImageComboBox cm66PositionComboBox;

		  #endregion

		  #region
		  RobotOM.RJointConnectionInfo jointInfo;
		  RobotOM.RJointProfile angleProfile;
		  REX.DSteelConnBeamData.Data data;
		  AngleParams angle_data;
		  /// <summary>
		  /// Picks which beam's height (BeamLeft or BeamRight) onCenter uses, and lets only the
		  /// left instance act on EnableControls.
		  /// </summary>
		  bool isLeft;
		  string mainText;
		  /// <summary>
		  /// Set for the whole of SetDialog, and every handler returns at once while it holds, so
		  /// setting SelectedIndex or Checked from code does not write back into data or redraw the
		  /// picture.
		  /// </summary>
		  bool isInit;
		  REXDFM dfm;
		  JointPictureSelector m_manager;
		  /// <summary>
		  /// Computed only in SetDialog, so SetLayout sees false until SetDialog has run at least
		  /// once.
		  /// </summary>
		  bool isEurocode2004;

		  REXExtension m_Ext;

		  REXInterfaceType _interfType;
		  #endregion

		  #region Guzik
		  /// <summary>
		  /// Hooks an external button so a click recomputes the centred distance from the current
		  /// angle parameters.
		  /// </summary>
		  public void SetProperties( Button button )
		  {
				button.Click += new EventHandler( buttonClick );
		  }

		  private void buttonClick( object _object, System.EventArgs _e )
		  {
				onCenter( angle_data.center );
		  }
		  #endregion

		  #region Constructors

		  internal UsrCtrlAngle( REXExtension Ext, JointPictureSelector mngr, ref AngleParams angle_data, ref REX.DSteelConnBeamData.Data data, bool isLeft, string mainText )
				: base( Ext )
		  {
				InitializeComponent();

				m_Ext = Ext;

				dfm = ThisExtension.DFM;
				m_manager = mngr;
				this.data = data;
				this.angle_data = angle_data;
				this.isLeft = isLeft;
				this.mainText = mainText;

				// _interfType decides which profile sub-control goes into profilePanel; for Robot
				// it is a UserCtrlProfileWithLabels set up for angle components.
				_interfType = REXInterfaceType.Robot;
				if ( REXInterfaceType.Revit == _interfType )
				{
					 userControlRevitElem = new UserControlRevitElem( ThisExtension );
					 profilePanel.Controls.Add( userControlRevitElem );
				}
				else
				{
					 userControlProfile = new UserCtrlProfileWithLabels();
					 userControlProfile.SetParameters( ThisExtension, RobotOM.IRJointComponentType.I_JC_ANGLE );
					 profilePanel.Controls.Add( userControlProfile );
				}
		  }
		  #endregion

		  #region Dispose
		  /// <summary> 
		  /// Clean up any resources being used.
		  /// </summary>
		  protected override void Dispose( bool disposing )
		  {
				if ( disposing && ( components != null ) )
				{
					 components.Dispose();
				}
				base.Dispose( disposing );
		  }
		  #endregion

		  #region UserCtrlInit
		  // Required method for Designer support - do not modify
		  // the contents of this method with the code editor.
		  private void InitializeComponent()
		  {
				this.components = new System.ComponentModel.Container();
				System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager( typeof( UsrCtrlAngle ) );
				this.TittleGroupBox = new System.Windows.Forms.GroupBox();
				this.boltsPosCheckBox = new System.Windows.Forms.CheckBox();
				this.profilePanel = new System.Windows.Forms.Panel();
				this.PositionComboBoxImage = new ImageComboBox();
				this.PositionLabel = new System.Windows.Forms.Label();
				this.daIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
				this.laIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
				this.CentralCheckBox = new System.Windows.Forms.CheckBox();
				this.daEditBox = new Autodesk.REX.Controls.REXEditBox();
				this.laEditBox = new Autodesk.REX.Controls.REXEditBox();
				this.DistanceLabel = new System.Windows.Forms.Label();
				this.LengthLabel = new System.Windows.Forms.Label();
				this.ConnectedGroupBox = new System.Windows.Forms.GroupBox();
				this.cm66PositionComboBox = new ImageComboBox();
				this.Conn2BeamLabel = new System.Windows.Forms.Label();
				this.Conn2MainLabel = new System.Windows.Forms.Label();
				this.Conn2BeamComboBoxImage = new ImageComboBox();
				this.Conn2MainComboBoxImage = new ImageComboBox();
				this.TittleGroupBox.SuspendLayout();
				this.ConnectedGroupBox.SuspendLayout();
				this.SuspendLayout();
				// 
				// TittleGroupBox
				// 
				this.TittleGroupBox.Controls.Add( this.boltsPosCheckBox );
				this.TittleGroupBox.Controls.Add( this.profilePanel );
				this.TittleGroupBox.Controls.Add( this.PositionComboBoxImage );
				this.TittleGroupBox.Controls.Add( this.PositionLabel );
				this.TittleGroupBox.Controls.Add( this.daIndexLabel );
				this.TittleGroupBox.Controls.Add( this.laIndexLabel );
				this.TittleGroupBox.Controls.Add( this.CentralCheckBox );
				this.TittleGroupBox.Controls.Add( this.daEditBox );
				this.TittleGroupBox.Controls.Add( this.laEditBox );
				this.TittleGroupBox.Controls.Add( this.DistanceLabel );
				this.TittleGroupBox.Controls.Add( this.LengthLabel );
				this.TittleGroupBox.Controls.Add( this.ConnectedGroupBox );
				resources.ApplyResources( this.TittleGroupBox, "TittleGroupBox" );
				this.TittleGroupBox.Name = "TittleGroupBox";
				this.TittleGroupBox.TabStop = false;
				// 
				// boltsPosCheckBox
				// 
				resources.ApplyResources( this.boltsPosCheckBox, "boltsPosCheckBox" );
				this.boltsPosCheckBox.Name = "boltsPosCheckBox";
				this.boltsPosCheckBox.UseVisualStyleBackColor = true;
				this.boltsPosCheckBox.CheckedChanged += new System.EventHandler( this.boltsPosCheckBox_CheckedChanged );
				// 
				// profilePanel
				// 
				resources.ApplyResources( this.profilePanel, "profilePanel" );
				this.profilePanel.Name = "profilePanel";
				// 
				// PositionComboBoxImage
				// 
				this.PositionComboBoxImage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
				this.PositionComboBoxImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.PositionComboBoxImage.FormattingEnabled = true;
				resources.ApplyResources( this.PositionComboBoxImage, "PositionComboBoxImage" );
				this.PositionComboBoxImage.Items.AddRange( new object[] {
            resources.GetString("PositionComboBoxImage.Items"),
            resources.GetString("PositionComboBoxImage.Items1")} );
				this.PositionComboBoxImage.Name = "PositionComboBoxImage";
				this.PositionComboBoxImage.SelectedIndexChanged += new System.EventHandler( this.onPositionChanged );
				// 
				// PositionLabel
				// 
				resources.ApplyResources( this.PositionLabel, "PositionLabel" );
				this.PositionLabel.Name = "PositionLabel";
				// 
				// daIndexLabel
				// 
				this.daIndexLabel.IndexCoeff = 0.9;
				this.daIndexLabel.LeftAlign = false;
				resources.ApplyResources( this.daIndexLabel, "daIndexLabel" );
				this.daIndexLabel.Name = "daIndexLabel";
				// 
				// laIndexLabel
				// 
				this.laIndexLabel.IndexCoeff = 0.9;
				this.laIndexLabel.LeftAlign = false;
				resources.ApplyResources( this.laIndexLabel, "laIndexLabel" );
				this.laIndexLabel.Name = "laIndexLabel";
				// 
				// CentralCheckBox
				// 
				resources.ApplyResources( this.CentralCheckBox, "CentralCheckBox" );
				this.CentralCheckBox.Name = "CentralCheckBox";
				this.CentralCheckBox.UseVisualStyleBackColor = true;
				this.CentralCheckBox.CheckedChanged += new System.EventHandler( this.CentralCheckBox_CheckedChanged );
				// 
				// daEditBox
				// 
				this.daEditBox.BackColor = System.Drawing.SystemColors.Window;
				this.daEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
				this.daEditBox.Complex = false;
				this.daEditBox.ComplexSpaceSeparator = false;
				this.daEditBox.ComplexUnitOnEnd = false;
				this.daEditBox.CorrectValue = "";
				this.daEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.ECtReal;
				this.daEditBox.Epsilon = 0;
				this.daEditBox.InvalidCharacters = "";
				resources.ApplyResources( this.daEditBox, "daEditBox" );
				this.daEditBox.MaxTokens = 0;
				this.daEditBox.MinTokens = 0;
				this.daEditBox.Name = "daEditBox";
				this.daEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ECtDisabled;
				this.daEditBox.OriginalTextOnEnter = true;
				this.daEditBox.RangeMax = 0;
				this.daEditBox.RangeMin = 0;
				this.daEditBox.RememberCorrect = true;
				this.daEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ECrFracPlain;
				this.daEditBox.RoundingIncrement = 1E-08;
				this.daEditBox.Separator = ".";
				// 
				// laEditBox
				// 
				this.laEditBox.BackColor = System.Drawing.SystemColors.Window;
				this.laEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
				this.laEditBox.Complex = false;
				this.laEditBox.ComplexSpaceSeparator = false;
				this.laEditBox.ComplexUnitOnEnd = false;
				this.laEditBox.CorrectValue = "";
				this.laEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.ECtReal;
				this.laEditBox.Epsilon = 0;
				this.laEditBox.InvalidCharacters = "";
				resources.ApplyResources( this.laEditBox, "laEditBox" );
				this.laEditBox.MaxTokens = 0;
				this.laEditBox.MinTokens = 0;
				this.laEditBox.Name = "laEditBox";
				this.laEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ECtDisabled;
				this.laEditBox.OriginalTextOnEnter = true;
				this.laEditBox.RangeMax = 0;
				this.laEditBox.RangeMin = 0;
				this.laEditBox.RememberCorrect = true;
				this.laEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ECrFracPlain;
				this.laEditBox.RoundingIncrement = 1E-08;
				this.laEditBox.Separator = ".";
				this.laEditBox.Leave += new System.EventHandler( this.onLengthLeave );
				// 
				// DistanceLabel
				// 
				resources.ApplyResources( this.DistanceLabel, "DistanceLabel" );
				this.DistanceLabel.Name = "DistanceLabel";
				// 
				// LengthLabel
				// 
				resources.ApplyResources( this.LengthLabel, "LengthLabel" );
				this.LengthLabel.Name = "LengthLabel";
				// 
				// ConnectedGroupBox
				// 
				this.ConnectedGroupBox.Controls.Add( this.cm66PositionComboBox );
				this.ConnectedGroupBox.Controls.Add( this.Conn2BeamLabel );
				this.ConnectedGroupBox.Controls.Add( this.Conn2MainLabel );
				this.ConnectedGroupBox.Controls.Add( this.Conn2BeamComboBoxImage );
				this.ConnectedGroupBox.Controls.Add( this.Conn2MainComboBoxImage );
				resources.ApplyResources( this.ConnectedGroupBox, "ConnectedGroupBox" );
				this.ConnectedGroupBox.Name = "ConnectedGroupBox";
				this.ConnectedGroupBox.TabStop = false;
				// 
				// cm66PositionComboBox
				// 
				this.cm66PositionComboBox.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
				this.cm66PositionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.cm66PositionComboBox.FormattingEnabled = true;
				resources.ApplyResources( this.cm66PositionComboBox, "cm66PositionComboBox" );
				this.cm66PositionComboBox.Name = "cm66PositionComboBox";
				this.cm66PositionComboBox.SelectedIndexChanged += new System.EventHandler( this.boltsPosComboBox_SelectedIndexChanged );
				// 
				// Conn2BeamLabel
				// 
				resources.ApplyResources( this.Conn2BeamLabel, "Conn2BeamLabel" );
				this.Conn2BeamLabel.Name = "Conn2BeamLabel";
				// 
				// Conn2MainLabel
				// 
				resources.ApplyResources( this.Conn2MainLabel, "Conn2MainLabel" );
				this.Conn2MainLabel.Name = "Conn2MainLabel";
				// 
				// Conn2BeamComboBoxImage
				// 
				this.Conn2BeamComboBoxImage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
				this.Conn2BeamComboBoxImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.Conn2BeamComboBoxImage.FormattingEnabled = true;
				resources.ApplyResources( this.Conn2BeamComboBoxImage, "Conn2BeamComboBoxImage" );
				this.Conn2BeamComboBoxImage.Items.AddRange( new object[] {
            resources.GetString("Conn2BeamComboBoxImage.Items"),
            resources.GetString("Conn2BeamComboBoxImage.Items1")} );
				this.Conn2BeamComboBoxImage.Name = "Conn2BeamComboBoxImage";
				this.Conn2BeamComboBoxImage.SelectedIndexChanged += new System.EventHandler( this.ComboBoxImageConn2Beam_SelectedIndexChanged );
				// 
				// Conn2MainComboBoxImage
				// 
				this.Conn2MainComboBoxImage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
				this.Conn2MainComboBoxImage.DropDownHeight = 240;
				this.Conn2MainComboBoxImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
				this.Conn2MainComboBoxImage.DropDownWidth = 57;
				this.Conn2MainComboBoxImage.FormattingEnabled = true;
				resources.ApplyResources( this.Conn2MainComboBoxImage, "Conn2MainComboBoxImage" );
				this.Conn2MainComboBoxImage.Name = "Conn2MainComboBoxImage";
				this.Conn2MainComboBoxImage.SelectedIndexChanged += new System.EventHandler( this.ComboBoxImageConn2Main_SelectedIndexChanged );
				// 
				// UsrCtrlAngle
				// 
				resources.ApplyResources( this, "$this" );
				this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
				this.Controls.Add( this.TittleGroupBox );
				this.Name = "UsrCtrlAngle";
				this.VisibleChanged += new System.EventHandler( this.UsrCtrlAngle_VisibleChanged );
				this.TittleGroupBox.ResumeLayout( false );
				this.TittleGroupBox.PerformLayout();
				this.ConnectedGroupBox.ResumeLayout( false );
				this.ConnectedGroupBox.PerformLayout();
				this.ResumeLayout( false );

		  }
		  #endregion
		  /// <summary>
		  /// Registers both edit boxes as connection dimensions with the unit system and gives them
		  /// a tiny positive base minimum, so a zero length or distance is not accepted.
		  /// </summary>
		  public void SetLayout()
		  {
				LayoutHelper.ApplyLayout( ThisExtension, this );

				dfm.AddUnitObject( daEditBox, EnumUnits.Dimensions_ConnectionDim, 1 );
				dfm.AddUnitObject( laEditBox, EnumUnits.Dimensions_ConnectionDim, 1 );

				dfm.SetBaseMinValue( daEditBox, true, 0.000000000001 );
				dfm.SetBaseMinValue( laEditBox, true, 0.000000000001 );

				if ( REXInterfaceType.Revit == _interfType )
				{
					userControlRevitElem.SetLayout( angle_data.section );
				}
				else
				{
					userControlProfile.BindSection( angle_data.section, new SetDialogDelegate( SetDialog ) );
				}

				// The bolts check box stays hidden; the cm66 combo box shows in its place when the
				// code is not one of the Eurocode 2004 family.
				boltsPosCheckBox.Visible = false;

				cm66PositionComboBox.Visible = ! isEurocode2004;

				Conn2BeamComboBoxImage.Visible = isEurocode2004;
				Conn2BeamLabel.Visible = isEurocode2004;
				Conn2MainComboBoxImage.Visible = isEurocode2004;
				Conn2MainLabel.Visible = isEurocode2004;
				Conn2MainLabel.Text = mainText;
		  }

		  /// <summary>
		  /// Keeps the Robot joint info and angle profile for the profile sub-control, then reloads
		  /// every control.
		  /// </summary>
		  public void SetDialog( RobotOM.RJointConnectionInfo JointInfo, RobotOM.RJointProfile angleProfile )
		  {
				jointInfo = JointInfo;
				this.angleProfile = angleProfile;

				SetDialog();
		  }
		  public void SetDialog()
		  {
				// True for EURO2004, its Polish and French variants, and PN03200.
				isEurocode2004 = data.Global.code == JointCodeNumber.EURO2004 || data.Global.code == JointCodeNumber.EURO2004_POL || data.Global.code == JointCodeNumber.EURO2004_FRA || data.Global.code == JointCodeNumber.PN03200;

				isInit = true;

				dfm.SetDataBase( laEditBox, angle_data.length.val );
				dfm.SetDataBase( daEditBox, angle_data.distance );

				// The combo boxes must be filled before the SelectedIndex assignments below, or
				// those indexes would be out of range.
				m_manager.InitComboBoxes( ref Conn2MainComboBoxImage, ref Conn2BeamComboBoxImage, ref PositionComboBoxImage, ref cm66PositionComboBox, data, angle_data );
				m_manager.SetJointCode( data.Global.code );

				// FixType.SSP maps to index 0 and every other fix type to 1; Position.LEFT maps to
				// 0 and every other position to 1.
				Conn2MainComboBoxImage.SelectedIndex = ( angle_data.joint2main == FixType.SSP ) ? 0 : 1;
				Conn2BeamComboBoxImage.SelectedIndex = ( angle_data.joint2beam == FixType.SSP ) ? 0 : 1;
				PositionComboBoxImage.SelectedIndex = ( angle_data.position == Position.LEFT ) ? 0 : 1;
				// onCenter is called directly because the Checked assignment on the next line
				// happens under isInit, so its handler returns without acting.
				onCenter( angle_data.center );
				CentralCheckBox.Checked = angle_data.center;

				if ( REXInterfaceType.Revit == _interfType )
				{
					userControlRevitElem.SetDialog();
				}
				else
				{
					userControlProfile.SetDialog( angleProfile, jointInfo );
				}


				Conn2MainComboBoxImage.Visible = isEurocode2004;
				Conn2MainLabel.Visible = isEurocode2004;
				Conn2BeamLabel.Visible = isEurocode2004;
				Conn2BeamComboBoxImage.Visible = isEurocode2004;
				cm66PositionComboBox.Visible = ! isEurocode2004;

				// cm66PositionComboBox takes Conn2MainComboBoxImage's spot, since the visibility
				// rules above show only one of the two.
				cm66PositionComboBox.Location = new System.Drawing.Point( Conn2MainComboBoxImage.Location.X, Conn2MainComboBoxImage.Location.Y );
				cm66PositionComboBox.SelectedIndex = data.Global.boltsType == GlobalParams.BoltsType.OUTWARDS ? 0 : 1;

				m_manager.UpdateBackground();

				isInit = false;
		  }

		  /// <summary>
		  /// joint2main is not written here; the main-fix handler has already copied it into both
		  /// angles.
		  /// </summary>
		  public void SetData()
		  {
				angle_data.length.val = dfm.GetDataBase( laEditBox );
				angle_data.distance = dfm.GetDataBase( daEditBox );

				angle_data.joint2beam = ( Conn2BeamComboBoxImage.SelectedIndex == 0 ) ? FixType.SSP : FixType.Welded;
				angle_data.position = ( PositionComboBoxImage.SelectedIndex == 0 ) ? Position.LEFT : Position.RIGHT;
				angle_data.center = CentralCheckBox.Checked;

				data.Global.boltsType = ( cm66PositionComboBox.SelectedIndex == 0 ) ? GlobalParams.BoltsType.OUTWARDS : GlobalParams.BoltsType.INWARDS;

				if ( REXInterfaceType.Revit == _interfType )
				{
					userControlRevitElem.SetData();
				}
				else
				{
					userControlProfile.SetData();
				}
		  }

		  /// <summary>
		  /// Only the left instance acts, so one call enables or disables a single group box.
		  /// </summary>
		  public void EnableControls( bool enable )
		  {
				if ( isLeft == false )
				{
					 return;
				}

				TittleGroupBox.Enabled = enable;
		  }

		  //helpers
		  private void onCenter( bool b )
		  {
				daEditBox.Enabled = !b;
				if ( b )
				{
					 // Centres the angle along the beam height: with h = 300 and length = 200,
					 // distance = (300 − 200) / 2 = 50.
					 angle_data.distance = ( ( isLeft ? data.BeamLeft.Dimens.h : data.BeamRight.Dimens.h ) - angle_data.length.val ) / 2;
					 dfm.SetDataBase( daEditBox, angle_data.distance );
				}
		  }

		  private void UsrCtrlAngle_VisibleChanged( object s, EventArgs e )
		  {
				if ( isInit )
				{
					 return;
				}
				// Re-reads joint2main on show, because the other side's control may have changed
				// that shared value.
				Conn2MainComboBoxImage.SelectedIndex = ( angle_data.joint2main == FixType.SSP ) ? 0 : 1;
				m_manager.UpdateBackground();
		  }

		  private void ComboBoxImageConn2Beam_SelectedIndexChanged( object s, EventArgs e )
		  {
				if ( isInit )
				{
					 return;

				}
				ImageComboBox _cbox = s as ImageComboBox;
				// The selected index is cast straight to FixType, unlike the ternary mapping used
				// in SetData.
				angle_data.joint2beam = (FixType)_cbox.SelectedIndex;
				m_manager.UpdateBackground();

				( ( Common.Robot.Tools.RassExtensionInterface ) ( m_Ext ) ).SetVisibleLayouts();
		  }

		  private void onPositionChanged( object s, EventArgs e )
		  {
				if ( isInit )
				{
					 return;
				}
				ImageComboBox _cbox = s as ImageComboBox;
				angle_data.position = (Position)_cbox.SelectedIndex;

				m_manager.UpdateBackground();
		  }

		  private void ComboBoxImageConn2Main_SelectedIndexChanged( object s, EventArgs e )
		  {
				if ( isInit )
				{
					 return;
				}

				ImageComboBox _cbox = s as ImageComboBox;
				// Keeps both angles on the same fix to the main member, whichever side's control
				// changed it.
				data.AngleRight.joint2main = ( FixType ) ( _cbox.SelectedIndex );
				data.AngleLeft.joint2main = data.AngleRight.joint2main;

				m_manager.UpdateBackground();

				( ( Common.Robot.Tools.RassExtensionInterface ) ( m_Ext ) ).SetVisibleLayouts();
		  }

		  private void CentralCheckBox_CheckedChanged( object s, EventArgs e )
		  {
				if ( isInit )
				{
					 return;
				}

				CheckBox _cbox = s as CheckBox;

				angle_data.center = _cbox.Checked;
				onCenter( _cbox.Checked );
		  }

		  private void onLengthLeave( object s, EventArgs e )
		  {
				if ( isInit )
				{
					 return;
				}

				// Takes the new length as soon as focus leaves the box, so a centred distance is
				// recomputed before the extension updates e1.
				angle_data.length.val = dfm.GetDataBase( laEditBox );

				onCenter( angle_data.center );

				( ( Common.Robot.Tools.RassExtensionInterface ) ( m_Ext ) ).SetE1();
		  }

		  private void boltsPosCheckBox_CheckedChanged( object s, EventArgs e )
		  {
				if ( isInit )
				{
					 return;
				}

				CheckBox _cbox = s as CheckBox;

				RassExtensionInterface _ext = (RassExtensionInterface)ThisExtension;
				// A checked box passes false to SwitchRowsWithColumns.
				_ext.SwitchRowsWithColumns( ! _cbox.Checked );
		  }

		  private void boltsPosComboBox_SelectedIndexChanged( object s, EventArgs e )
		  {
				if ( isInit )
				{
					 return;
				}

				ImageComboBox _cbox = s as ImageComboBox;

				data.Global.boltsType = _cbox.SelectedIndex == 0 ? GlobalParams.BoltsType.OUTWARDS : GlobalParams.BoltsType.INWARDS;

				RassExtensionInterface _ext = ( RassExtensionInterface ) ThisExtension;
				// Index 0 (outwards) passes true to SwitchRowsWithColumns, after the global bolts
				// type has been stored.
				_ext.SwitchRowsWithColumns( _cbox.SelectedIndex == 0 );
		  }

      }
}
