/*
 * Implements the geometry page of a tube-truss joint dialog: a picker of six joint types, chord
 * and post bar editors, two dimension edits and a layered preview picture. The extension builds
 * the control, calls SetLayout to register units and hook section buttons, SetDialog to load the
 * shared Data object into the controls, and SetData to write control values back. Choosing a joint
 * type runs the JointType setter, which updates the shared data, the diagonals page, the post
 * controls and page visibility. Chord profile edits come back through ProfilesUpdated, which sets
 * ChordType. Both setters end in SetProperPicture, which rebuilds the preview from the current
 * flags.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using REX.Common;
using static REX.Common.REXUnits;
using REX.Common.Engine.Controls;
using REX.Common.Robot.Components;
using RobotOM;

namespace REX.DSteelConnTubeTruss.Resources.Dialogs
{
	/// <summary>
	/// Keeps no joint data of its own except the cached joint and chord types; every edit goes into
	/// the Data object obtained from the extension, which the diagonals and brackets pages also
	/// read.
	/// </summary>
	public class UsrCtrlGeometry : REXExtensionControl
	{
		/// <summary>
		/// Designer container; it owns TubeTypeImageList and is disposed in Dispose.
		/// </summary>
		private IContainer components;

        /// <summary>
        /// Target of SetProperPicture; each redraw assigns a fresh bitmap sized to this box's
        /// current width and height.
        /// </summary>
        private REXPictureBox pictureBox = null;

        private GroupBox ChordGroupBox;

        /// <summary>
        /// Item order is fixed: indexes 0 to 5 are T, Y, X, N, K and KT. InitializeCombo, SetDialog
        /// and USRCTRLTubeTYPE_SelectedIndexChanged all depend on this order, so all three must
        /// change together.
        /// </summary>
        private ImageComboControls.ImageComboBox TubeTypeComboBoxImage;

        private Label TypeLabel;

        private Label EccentrityLabel;

        private REXEditBox e0EditBox;

        private REXIndexLabel e0IndexLabel;

        private Label RadiusLabel;

        private Label ThickWebLabel;

        private Label NumberLabel;

        private Label ThickFlangeLabel;

        private Label WidthLabel;

        private Label HeightLabel;

        private Label MaterialLabel;

        private Label ProfileLabel;

        private GroupBox PostGroupBox;

        /// <summary>
        /// Chord bar editor, bound in the constructor to m_dialogData.flange with ProfilesUpdated
        /// as its change callback.
        /// </summary>
        private UsrCtrlBar ChordUsrCtrlBar;

        /// <summary>
        /// Post bar editor, bound to m_dialogData.post; the JointType setter enables it only for
        /// joint types that have a post.
        /// </summary>
        private UsrCtrlBar PostUsrCtrlBar;

        /// <summary>
        /// Filled by InitializeCombo so that image i is shown by combo item i.
        /// </summary>
        private ImageList TubeTypeImageList;

        /// <summary>
        /// Holds m_UsrCtrlRobotJointNoName outside INTERFACE_AAD; in that interface it stays empty.
        /// </summary>
        private Panel jointNoNamePanel;

        private REXIndexLabel aIndexLabel;

        private REXEditBox aEditBox;

        private Label BarWeldsLabel;

        private Label LengthLabel;

        /// <summary>
        /// Null under INTERFACE_AAD, because the constructor creates it only for other product
        /// types; every later use is guarded by the same product-type check.
        /// </summary>
        public UserControlJointNoName m_UsrCtrlRobotJointNoName;

        /// <summary>
        /// Data object shared with the other pages of the extension; values written here are what
        /// they read.
        /// </summary>
        private Data m_dialogData;

        /// <summary>
        /// Converts between displayed units and base values for both edit boxes.
        /// </summary>
        private REXDFM m_UnitsManager;

        /// <summary>
        /// Starts at tube_NONE, and SetDialog resets it to tube_NONE, so the next combo selection
        /// always differs and runs the full JointType setter.
        /// </summary>
        private Data.TubeType m_JointType;

        /// <summary>
        /// Starts at chord_Prof_NONE, so the first classification in ProfilesUpdated always passes
        /// the setter's inequality check.
        /// </summary>
        private Data.ChordProfType m_ChordType;

        /// <summary>
        /// True only while SetDialog runs; TubeTypeComboBoxImage_VisibleChanged checks it so that
        /// no preview is drawn while the controls are still half loaded.
        /// </summary>
        private bool m_DialogOpened;

        /// <summary>
        /// Designer-only constructor: it builds the controls but fetches no data and no units
        /// manager, so SetLayout, SetDialog or SetData on such an instance would dereference null
        /// fields.
        /// </summary>
        public UsrCtrlGeometry()
        {
            //
            // REQUIRED FOR DESIGNER SUPPORT
            //
            InitializeComponent();
        }

        /// <summary>
        /// Runtime constructor. The data and unit manager are taken from the extension, which must
        /// be a TubeTrussExtension or the casts throw.
        /// </summary>
        public UsrCtrlGeometry(REXExtension Ext)
            : base(Ext)
        {
            // Fetched before InitializeComponent, but it is first used only after the controls
            // exist.
            m_dialogData = ((SteelConnExtension.TubeTrussExtension)Ext).GetTubeData();
            m_JointType = Data.TubeType.tube_NONE;
            m_ChordType = Data.ChordProfType.chord_Prof_NONE;
            // Must run before the panel and bar calls below, since those controls are created
            // here.
            InitializeComponent();
            // The joint-name control is created only when the product is not INTERFACE_AAD;
            // SetLayout, SetDialog and SetData repeat this check before touching it.
            if (base.ThisExtension.ThisApplication.Context2.Product.Type != REXInterfaceType.INTERFACE_AAD)
            {
                m_UsrCtrlRobotJointNoName = new UserControlJointNoName(base.ThisExtension);
                jointNoNamePanel.Controls.Add(m_UsrCtrlRobotJointNoName);
            }
            EnumUnits type = EnumUnits.Dimensions_ConnectionDim;
            m_UnitsManager = ((SteelConnExtension.TubeTrussExtension)base.ThisExtension).DFM;
            // The callback lets a chord profile change reclassify ChordType and redraw the
            // preview; the post bar only triggers a redraw.
            ChordUsrCtrlBar.Initialize(0, Ext, m_dialogData.flange, ProfilesUpdated);
            PostUsrCtrlBar.Initialize(3, Ext, m_dialogData.post, Post_UpdateProfile);
            // Only e0EditBox is registered here; aEditBox is registered later in SetLayout.
            m_UnitsManager.AddUnitObject(e0EditBox, type, 1);
        }

        /// <summary>
        /// Standard designer dispose; child controls are released by the base class.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer-generated layout. Positions and texts come from the resource file. It wires
        /// three events: VisibleChanged and SelectedIndexChanged on the type combo, and Leave on
        /// e0EditBox, so gaps are recomputed only when focus leaves that box, not on each
        /// keystroke.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlGeometry));
            this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
            this.ChordGroupBox = new System.Windows.Forms.GroupBox();
            this.ChordUsrCtrlBar = new REX.DSteelConnTubeTruss.Resources.Dialogs.UsrCtrlBar();
            this.TubeTypeComboBoxImage = new ImageComboControls.ImageComboBox();
            this.TypeLabel = new System.Windows.Forms.Label();
            this.EccentrityLabel = new System.Windows.Forms.Label();
            this.e0EditBox = new Autodesk.REX.Controls.REXEditBox();
            this.e0IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.RadiusLabel = new System.Windows.Forms.Label();
            this.ThickWebLabel = new System.Windows.Forms.Label();
            this.NumberLabel = new System.Windows.Forms.Label();
            this.ThickFlangeLabel = new System.Windows.Forms.Label();
            this.WidthLabel = new System.Windows.Forms.Label();
            this.HeightLabel = new System.Windows.Forms.Label();
            this.MaterialLabel = new System.Windows.Forms.Label();
            this.ProfileLabel = new System.Windows.Forms.Label();
            this.PostGroupBox = new System.Windows.Forms.GroupBox();
            this.PostUsrCtrlBar = new REX.DSteelConnTubeTruss.Resources.Dialogs.UsrCtrlBar();
            this.TubeTypeImageList = new System.Windows.Forms.ImageList(this.components);
            this.jointNoNamePanel = new System.Windows.Forms.Panel();
            this.aIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.aEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.BarWeldsLabel = new System.Windows.Forms.Label();
            this.LengthLabel = new System.Windows.Forms.Label();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.ChordGroupBox.SuspendLayout();
            this.PostGroupBox.SuspendLayout();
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
            // ChordGroupBox
            // 
            this.ChordGroupBox.Controls.Add(this.ChordUsrCtrlBar);
            resources.ApplyResources(this.ChordGroupBox, "ChordGroupBox");
            this.ChordGroupBox.Name = "ChordGroupBox";
            this.ChordGroupBox.TabStop = false;
            // 
            // ChordUsrCtrlBar
            // 
            this.ChordUsrCtrlBar.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.ChordUsrCtrlBar, "ChordUsrCtrlBar");
            this.ChordUsrCtrlBar.Name = "ChordUsrCtrlBar";
            this.ChordUsrCtrlBar.ThisExtension = null;
            // 
            // TubeTypeComboBoxImage
            // 
            this.TubeTypeComboBoxImage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.TubeTypeComboBoxImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.TubeTypeComboBoxImage.DropDownWidth = 57;
            this.TubeTypeComboBoxImage.FormattingEnabled = true;
            resources.ApplyResources(this.TubeTypeComboBoxImage, "TubeTypeComboBoxImage");
            this.TubeTypeComboBoxImage.Name = "TubeTypeComboBoxImage";
            this.TubeTypeComboBoxImage.VisibleChanged += new System.EventHandler(this.TubeTypeComboBoxImage_VisibleChanged);
            this.TubeTypeComboBoxImage.SelectedIndexChanged += new System.EventHandler(this.USRCTRLTubeTYPE_SelectedIndexChanged);
            // 
            // TypeLabel
            // 
            resources.ApplyResources(this.TypeLabel, "TypeLabel");
            this.TypeLabel.Name = "TypeLabel";
            // 
            // EccentrityLabel
            // 
            resources.ApplyResources(this.EccentrityLabel, "EccentrityLabel");
            this.EccentrityLabel.Name = "EccentrityLabel";
            // 
            // e0EditBox
            // 
            this.e0EditBox.BackColor = System.Drawing.SystemColors.Window;
            this.e0EditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.e0EditBox.Complex = false;
            this.e0EditBox.ComplexSeparator = ",";
            this.e0EditBox.ComplexSpaceSeparator = false;
            this.e0EditBox.ComplexUnitOnEnd = false;
            this.e0EditBox.CorrectValue = "";
            this.e0EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.dAnyEditBox;
            this.e0EditBox.Epsilon = 0;
            this.e0EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.e0EditBox, "e0EditBox");
            this.e0EditBox.MaxTokens = 0;
            this.e0EditBox.MinTokens = 0;
            this.e0EditBox.Name = "e0EditBox";
            this.e0EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.tOEDNoChange;
            this.e0EditBox.OriginalTextOnEnter = true;
            this.e0EditBox.RangeMax = 0;
            this.e0EditBox.RangeMin = 0;
            this.e0EditBox.RememberCorrect = true;
            this.e0EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.tNoFractions;
            this.e0EditBox.RoundingIncrement = 1E-08;
            this.e0EditBox.Separator = ".";
            this.e0EditBox.Leave += new System.EventHandler(this.Eccentrity_Changed);
            // 
            // e0IndexLabel
            // 
            this.e0IndexLabel.IndexCoeff = 0.9D;
            this.e0IndexLabel.LeftAlign = false;
            resources.ApplyResources(this.e0IndexLabel, "e0IndexLabel");
            this.e0IndexLabel.Name = "e0IndexLabel";
            // 
            // RadiusLabel
            // 
            resources.ApplyResources(this.RadiusLabel, "RadiusLabel");
            this.RadiusLabel.Name = "RadiusLabel";
            // 
            // ThickWebLabel
            // 
            resources.ApplyResources(this.ThickWebLabel, "ThickWebLabel");
            this.ThickWebLabel.Name = "ThickWebLabel";
            // 
            // NumberLabel
            // 
            resources.ApplyResources(this.NumberLabel, "NumberLabel");
            this.NumberLabel.Name = "NumberLabel";
            // 
            // ThickFlangeLabel
            // 
            resources.ApplyResources(this.ThickFlangeLabel, "ThickFlangeLabel");
            this.ThickFlangeLabel.Name = "ThickFlangeLabel";
            // 
            // WidthLabel
            // 
            resources.ApplyResources(this.WidthLabel, "WidthLabel");
            this.WidthLabel.Name = "WidthLabel";
            // 
            // HeightLabel
            // 
            resources.ApplyResources(this.HeightLabel, "HeightLabel");
            this.HeightLabel.Name = "HeightLabel";
            // 
            // MaterialLabel
            // 
            resources.ApplyResources(this.MaterialLabel, "MaterialLabel");
            this.MaterialLabel.Name = "MaterialLabel";
            // 
            // ProfileLabel
            // 
            resources.ApplyResources(this.ProfileLabel, "ProfileLabel");
            this.ProfileLabel.Name = "ProfileLabel";
            // 
            // PostGroupBox
            // 
            this.PostGroupBox.Controls.Add(this.PostUsrCtrlBar);
            resources.ApplyResources(this.PostGroupBox, "PostGroupBox");
            this.PostGroupBox.Name = "PostGroupBox";
            this.PostGroupBox.TabStop = false;
            // 
            // PostUsrCtrlBar
            // 
            this.PostUsrCtrlBar.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.PostUsrCtrlBar, "PostUsrCtrlBar");
            this.PostUsrCtrlBar.Name = "PostUsrCtrlBar";
            this.PostUsrCtrlBar.ThisExtension = null;
            // 
            // TubeTypeImageList
            // 
            this.TubeTypeImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
            resources.ApplyResources(this.TubeTypeImageList, "TubeTypeImageList");
            this.TubeTypeImageList.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // jointNoNamePanel
            // 
            resources.ApplyResources(this.jointNoNamePanel, "jointNoNamePanel");
            this.jointNoNamePanel.Name = "jointNoNamePanel";
            // 
            // aIndexLabel
            // 
            resources.ApplyResources(this.aIndexLabel, "aIndexLabel");
            this.aIndexLabel.IndexCoeff = 0.9D;
            this.aIndexLabel.LeftAlign = false;
            this.aIndexLabel.Name = "aIndexLabel";
            // 
            // aEditBox
            // 
            this.aEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.aEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.aEditBox.Complex = false;
            this.aEditBox.ComplexSeparator = ",";
            this.aEditBox.ComplexSpaceSeparator = false;
            this.aEditBox.ComplexUnitOnEnd = false;
            this.aEditBox.CorrectValue = "";
            this.aEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.dAnyEditBox;
            this.aEditBox.Epsilon = 0;
            this.aEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.aEditBox, "aEditBox");
            this.aEditBox.MaxTokens = 0;
            this.aEditBox.MinTokens = 0;
            this.aEditBox.Name = "aEditBox";
            this.aEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.tOEDNoChange;
            this.aEditBox.OriginalTextOnEnter = true;
            this.aEditBox.RangeMax = 0;
            this.aEditBox.RangeMin = 0;
            this.aEditBox.RememberCorrect = true;
            this.aEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.tNoFractions;
            this.aEditBox.RoundingIncrement = 1E-08;
            this.aEditBox.Separator = ".";
            // 
            // BarWeldsLabel
            // 
            resources.ApplyResources(this.BarWeldsLabel, "BarWeldsLabel");
            this.BarWeldsLabel.Name = "BarWeldsLabel";
            // 
            // LengthLabel
            // 
            resources.ApplyResources(this.LengthLabel, "LengthLabel");
            this.LengthLabel.Name = "LengthLabel";
            // 
            // UsrCtrlGeometry
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.LengthLabel);
            this.Controls.Add(this.aIndexLabel);
            this.Controls.Add(this.aEditBox);
            this.Controls.Add(this.BarWeldsLabel);
            this.Controls.Add(this.jointNoNamePanel);
            this.Controls.Add(this.PostGroupBox);
            this.Controls.Add(this.RadiusLabel);
            this.Controls.Add(this.ThickWebLabel);
            this.Controls.Add(this.NumberLabel);
            this.Controls.Add(this.ThickFlangeLabel);
            this.Controls.Add(this.WidthLabel);
            this.Controls.Add(this.HeightLabel);
            this.Controls.Add(this.MaterialLabel);
            this.Controls.Add(this.ProfileLabel);
            this.Controls.Add(this.e0IndexLabel);
            this.Controls.Add(this.e0EditBox);
            this.Controls.Add(this.EccentrityLabel);
            this.Controls.Add(this.TypeLabel);
            this.Controls.Add(this.TubeTypeComboBoxImage);
            this.Controls.Add(this.ChordGroupBox);
            this.Controls.Add(this.pictureBox);
            this.Name = "UsrCtrlGeometry";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.ChordGroupBox.ResumeLayout(false);
            this.PostGroupBox.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// Call once, after construction and before SetDialog. Each call attaches the
        /// section-button handlers again, so a second call would run SetGaps twice per click.
        /// </summary>
        public void SetLayout()
        {
            m_UnitsManager.AddUnitObject(aEditBox, EnumUnits.Dimensions_ConnectionDim, 1);
            // Gives aEditBox a base-unit minimum of 1E-12, a bound just above zero.
            m_UnitsManager.SetBaseMinValue(aEditBox, true, 1E-12);
            if (base.ThisExtension.ThisApplication.Context2.Product.Type != REXInterfaceType.INTERFACE_AAD)
            {
                m_UsrCtrlRobotJointNoName.SetLayout();
            }
            ChordUsrCtrlBar.SetLayout();
            PostUsrCtrlBar.SetLayout();
            // The section buttons are hooked for every product type except OnlyModel; picking a
            // section then refreshes the diagonal gaps.
            if (base.ThisExtension.ThisApplication.Context2.Product.Type != REXInterfaceType.OnlyModel)
            {
                ChordUsrCtrlBar.m_CtrlRobotElem.usrCtrlProfile.sectionButton.Click += new EventHandler(Profile_SectionButtonClicked);
                PostUsrCtrlBar.m_CtrlRobotElem.usrCtrlProfile.sectionButton.Click += new EventHandler(Profile_SectionButtonClicked);
            }
        }

        /// <summary>
        /// Loads the shared data into the page. Order matters: InitializeCombo clears the items, so
        /// SelectedIndex falls to -1. Setting an index in the switch then always raises
        /// SelectedIndexChanged, and because m_JointType was reset to tube_NONE, the JointType
        /// setter runs in full.
        /// </summary>
        public void SetDialog(RobotOM.RJointConnectionInfo jointInfo, RobotOM.RJointProfile chord, RobotOM.RJointProfile post)
        {
            // Set for the whole load so VisibleChanged skips redrawing; cleared at the end.
            m_DialogOpened = true;
            m_JointType = Data.TubeType.tube_NONE;
            if (base.ThisExtension.ThisApplication.Context2.Product.Type != REXInterfaceType.INTERFACE_AAD)
            {
                m_UsrCtrlRobotJointNoName.SetDialog();
            }
            InitializeCombo();
            // ReferenceValue and GeneralValue are held in base units and shown converted by the
            // units manager.
            m_UnitsManager.SetDataBase(e0EditBox, m_dialogData.ReferenceValue);
            m_UnitsManager.SetDataBase(aEditBox, m_dialogData.GeneralValue);
            ChordUsrCtrlBar.SetDialog(jointInfo, chord);
            // When the joint comes from the structure, its type is fixed and the picker is locked.
            TubeTypeComboBoxImage.Enabled = (!m_dialogData.global.isFromStructure);
            PostUsrCtrlBar.SetDialog(jointInfo, post);
            // Maps the stored type to the combo index (T=0 to KT=5). tube_NONE matches no case,
            // leaving the combo at -1 and the JointType setter not called.
            switch (m_dialogData.global.tubeType)
            {
                case Data.TubeType.tube_T:
                    TubeTypeComboBoxImage.SelectedIndex = 0;
                    break;
                case Data.TubeType.tube_Y:
                    TubeTypeComboBoxImage.SelectedIndex = 1;
                    break;
                case Data.TubeType.tube_X:
                    TubeTypeComboBoxImage.SelectedIndex = 2;
                    break;
                case Data.TubeType.tube_N:
                    TubeTypeComboBoxImage.SelectedIndex = 3;
                    break;
                case Data.TubeType.tube_K:
                    TubeTypeComboBoxImage.SelectedIndex = 4;
                    break;
                case Data.TubeType.tube_KT:
                    TubeTypeComboBoxImage.SelectedIndex = 5;
                    break;
            }
            // Cleared only after the type selection, so the setter's redraw is the preview shown
            // after loading.
            m_DialogOpened = false;
        }

        /// <summary>
        /// Writes the page back to the shared data in base units; the two bar editors write their
        /// own profiles.
        /// </summary>
        public void SetData()
        {
            if (base.ThisExtension.ThisApplication.Context2.Product.Type != REXInterfaceType.INTERFACE_AAD)
            {
                m_UsrCtrlRobotJointNoName.SetData();
            }
            // Read back through the units manager, so the stored value is in base units whatever
            // unit is displayed.
            m_dialogData.ReferenceValue = m_UnitsManager.GetDataBase(e0EditBox);
            m_dialogData.GeneralValue = m_UnitsManager.GetDataBase(aEditBox);
            ChordUsrCtrlBar.SetData();
            PostUsrCtrlBar.SetData();
        }

        /// <summary>
        /// Rebuilds the preview by drawing resource bitmaps onto a new bitmap, all at (0,0), so
        /// every layer must share the picture box's frame. Later layers cover earlier ones: chord,
        /// axes and brackets, post, left diagonal, right diagonal, overlay, welds.
        /// </summary>
        public void SetProperPicture()
        {
            if (m_dialogData != null)
            {
                // A new bitmap per call, sized to the box at the moment of drawing.
                Bitmap bitmap = new Bitmap(pictureBox.Width, pictureBox.Height);
                Graphics graphics = Graphics.FromImage(bitmap);
                Image image = null;
                Image bracketVTUBE = null;
                Image profileTUBE = null;
                Image profileDIAG = null;
                // Chord layer: X joints use the TypeX variants. For chord_Prof_NONE no chord image
                // is chosen and that layer is skipped.
                switch (m_ChordType)
                {
                    case Data.ChordProfType.chord_Prof_O:
                        if (m_dialogData.global.tubeType == Data.TubeType.tube_X)
                        {
                            image = Properties.Resources.GeomTypeXChordProfOBitmap();
                        }
                        else
                        {
                            image = Properties.Resources.GeomChordProfOBitmap();
                        }
                        break;
                    case Data.ChordProfType.chord_Prof_R:
                        if (m_dialogData.global.tubeType == Data.TubeType.tube_X)
                        {
                            image = Properties.Resources.GeomTypeXChordProfRBitmap();
                        }
                        else
                        {
                            image = Properties.Resources.GeomChordProfRBitmap();
                        }
                        break;
                    case Data.ChordProfType.chord_Prof_I:
                        if (m_dialogData.global.tubeType == Data.TubeType.tube_X)
                        {
                            image = Properties.Resources.GeomTypeXChordProfIBitmap();
                        }
                        else
                        {
                            image = Properties.Resources.GeomChordProfIBitmap();
                        }
                        break;
                }
                // Shape codes 36 and 93 select the O member images, and any other code the R
                // images. X joints read the lower-left diagonal, other joints the left diagonal.
                bool leftDiagonalTube;
                if (m_dialogData.global.tubeType == Data.TubeType.tube_X)
                {
                    leftDiagonalTube = (m_dialogData.diagLeftLower.bar.section.shapeType == 36 || m_dialogData.diagLeftLower.bar.section.shapeType == 93);
                }
                else
                {
                    leftDiagonalTube = (m_dialogData.diagLeft.bar.section.shapeType == 36 || m_dialogData.diagLeft.bar.section.shapeType == 93);
                }
                // The right diagonal comes from diagRight for every joint type.
                bool rightDiagonalTube = m_dialogData.diagRight.bar.section.shapeType == 36 || m_dialogData.diagRight.bar.section.shapeType == 93;
                // Member layers follow the cached m_JointType, while later steps read
                // global.tubeType. The setter keeps them equal, but between SetDialog's reset and
                // the combo selection m_JointType is tube_NONE and no member layers are drawn. In
                // each branch, an existing horizontal bracket selects the Move variant.
                switch (m_JointType)
                {
                    // K joint: left and right diagonal layers, no post layer.
                    case Data.TubeType.tube_K:
                        if (leftDiagonalTube)
                        {
                            if (m_dialogData.brackets.bracketH.exist)
                            {
                                bracketVTUBE = Properties.Resources.GeomDiagLeftProfOMoveBitmap();
                            }
                            else
                            {
                                bracketVTUBE = Properties.Resources.GeomDiagLeftProfOBitmap();
                            }
                        }
                        else if (m_dialogData.brackets.bracketH.exist)
                        {
                            bracketVTUBE = Properties.Resources.GeomDiagLeftProfRMoveBitmap();
                        }
                        else
                        {
                            bracketVTUBE = Properties.Resources.GeomDiagLeftProfRBitmap();
                        }
                        if (rightDiagonalTube)
                        {
                            if (m_dialogData.brackets.bracketH.exist)
                            {
                                profileDIAG = Properties.Resources.GeomDiagRightProfOMoveBitmap();
                            }
                            else
                            {
                                profileDIAG = Properties.Resources.GeomDiagRightProfOBitmap();
                            }
                        }
                        else if (m_dialogData.brackets.bracketH.exist)
                        {
                            profileDIAG = Properties.Resources.GeomDiagRightProfRMoveBitmap();
                        }
                        else
                        {
                            profileDIAG = Properties.Resources.GeomDiagRightProfRBitmap();
                        }
                        break;
                    // KT joint: post, left diagonal and right diagonal layers; the post's O or R
                    // image comes from the post editor, not from a shape code.
                    case Data.TubeType.tube_KT:
                        if (PostUsrCtrlBar.isTubeProfile())
                        {
                            if (m_dialogData.brackets.bracketH.exist)
                            {
                                profileTUBE = Properties.Resources.GeomPostProfOMoveBitmap();
                            }
                            else
                            {
                                profileTUBE = Properties.Resources.GeomPostProfOBitmap();
                            }
                        }
                        else if (m_dialogData.brackets.bracketH.exist)
                        {
                            profileTUBE = Properties.Resources.GeomPostProfRMoveBitmap();
                        }
                        else
                        {
                            profileTUBE = Properties.Resources.GeomPostProfRBitmap();
                        }
                        if (leftDiagonalTube)
                        {
                            if (m_dialogData.brackets.bracketH.exist)
                            {
                                bracketVTUBE = Properties.Resources.GeomDiagLeftProfOMoveBitmap();
                            }
                            else
                            {
                                bracketVTUBE = Properties.Resources.GeomDiagLeftProfOBitmap();
                            }
                        }
                        else if (m_dialogData.brackets.bracketH.exist)
                        {
                            bracketVTUBE = Properties.Resources.GeomDiagLeftProfRMoveBitmap();
                        }
                        else
                        {
                            bracketVTUBE = Properties.Resources.GeomDiagLeftProfRBitmap();
                        }
                        if (rightDiagonalTube)
                        {
                            if (m_dialogData.brackets.bracketH.exist)
                            {
                                profileDIAG = Properties.Resources.GeomDiagRightProfOMoveBitmap();
                            }
                            else
                            {
                                profileDIAG = Properties.Resources.GeomDiagRightProfOBitmap();
                            }
                        }
                        else if (m_dialogData.brackets.bracketH.exist)
                        {
                            profileDIAG = Properties.Resources.GeomDiagRightProfRMoveBitmap();
                        }
                        else
                        {
                            profileDIAG = Properties.Resources.GeomDiagRightProfRBitmap();
                        }
                        break;
                    // N joint: post and right diagonal, no left diagonal.
                    case Data.TubeType.tube_N:
                        if (PostUsrCtrlBar.isTubeProfile())
                        {
                            if (m_dialogData.brackets.bracketH.exist)
                            {
                                profileTUBE = Properties.Resources.GeomPostProfOMoveBitmap();
                            }
                            else
                            {
                                profileTUBE = Properties.Resources.GeomPostProfOBitmap();
                            }
                        }
                        else if (m_dialogData.brackets.bracketH.exist)
                        {
                            profileTUBE = Properties.Resources.GeomPostProfRMoveBitmap();
                        }
                        else
                        {
                            profileTUBE = Properties.Resources.GeomPostProfRBitmap();
                        }
                        if (rightDiagonalTube)
                        {
                            if (m_dialogData.brackets.bracketH.exist)
                            {
                                profileDIAG = Properties.Resources.GeomDiagRightProfOMoveBitmap();
                            }
                            else
                            {
                                profileDIAG = Properties.Resources.GeomDiagRightProfOBitmap();
                            }
                        }
                        else if (m_dialogData.brackets.bracketH.exist)
                        {
                            profileDIAG = Properties.Resources.GeomDiagRightProfRMoveBitmap();
                        }
                        else
                        {
                            profileDIAG = Properties.Resources.GeomDiagRightProfRBitmap();
                        }
                        break;
                    // T joint: post layer only.
                    case Data.TubeType.tube_T:
                        if (PostUsrCtrlBar.isTubeProfile())
                        {
                            if (m_dialogData.brackets.bracketH.exist)
                            {
                                profileTUBE = Properties.Resources.GeomPostProfOMoveBitmap();
                            }
                            else
                            {
                                profileTUBE = Properties.Resources.GeomPostProfOBitmap();
                            }
                        }
                        else if (m_dialogData.brackets.bracketH.exist)
                        {
                            profileTUBE = Properties.Resources.GeomPostProfRMoveBitmap();
                        }
                        else
                        {
                            profileTUBE = Properties.Resources.GeomPostProfRBitmap();
                        }
                        break;
                    // X joint: lower-left and upper-right diagonal images instead of the left and
                    // right ones.
                    case Data.TubeType.tube_X:
                        if (leftDiagonalTube)
                        {
                            if (m_dialogData.brackets.bracketH.exist)
                            {
                                bracketVTUBE = Properties.Resources.GeomDiagLeftLowerProfOMoveBitmap();
                            }
                            else
                            {
                                bracketVTUBE = Properties.Resources.GeomDiagLeftLowerProfOBitmap();
                            }
                        }
                        else if (m_dialogData.brackets.bracketH.exist)
                        {
                            bracketVTUBE = Properties.Resources.GeomDiagLeftLowerProfRMoveBitmap();
                        }
                        else
                        {
                            bracketVTUBE = Properties.Resources.GeomDiagLeftLowerProfRBitmap();
                        }
                        if (rightDiagonalTube)
                        {
                            if (m_dialogData.brackets.bracketH.exist)
                            {
                                profileDIAG = Properties.Resources.GeomDiagRightUpperProfOMoveBitmap();
                            }
                            else
                            {
                                profileDIAG = Properties.Resources.GeomDiagRightUpperProfOBitmap();
                            }
                        }
                        else if (m_dialogData.brackets.bracketH.exist)
                        {
                            profileDIAG = Properties.Resources.GeomDiagRightUpperProfRMoveBitmap();
                        }
                        else
                        {
                            profileDIAG = Properties.Resources.GeomDiagRightUpperProfRBitmap();
                        }
                        break;
                    // Y joint: right diagonal only.
                    case Data.TubeType.tube_Y:
                        if (rightDiagonalTube)
                        {
                            if (m_dialogData.brackets.bracketH.exist)
                            {
                                profileDIAG = Properties.Resources.GeomDiagRightProfOMoveBitmap();
                            }
                            else
                            {
                                profileDIAG = Properties.Resources.GeomDiagRightProfOBitmap();
                            }
                        }
                        else if (m_dialogData.brackets.bracketH.exist)
                        {
                            profileDIAG = Properties.Resources.GeomDiagRightProfRMoveBitmap();
                        }
                        else
                        {
                            profileDIAG = Properties.Resources.GeomDiagRightProfRBitmap();
                        }
                        break;
                }
                // The chord layer is drawn first so every other layer sits on top of it.
                if (image != null)
                {
                    graphics.DrawImage(image, 0, 0);
                }
                if (m_dialogData.global.tubeType == Data.TubeType.tube_X)
                {
                    if (m_dialogData.brackets.bracketV.exist)
                    {
                        if (m_ChordType == Data.ChordProfType.chord_Prof_R)
                        {
                            graphics.DrawImage(Properties.Resources.GeomBracketVTypeXChordProfRBitmap(), 0, 0);
                        }
                        else
                        {
                            graphics.DrawImage(Properties.Resources.GeomBracketVTypeXChordProfIBitmap(), 0, 0);
                        }
                    }
                    graphics.DrawImage(Properties.Resources.AxisTypeXChordBitmap(), 0, 0);
                }
                else
                {
                    graphics.DrawImage(Properties.Resources.AxisChordBitmap(), 0, 0);
                    if (m_dialogData.brackets.bracketH.exist)
                    {
                        if (m_ChordType == Data.ChordProfType.chord_Prof_I)
                        {
                            graphics.DrawImage(Properties.Resources.GeomBracketHChordProfIBitmap(), 0, 0);
                        }
                        else
                        {
                            graphics.DrawImage(Properties.Resources.GeomBracketHChordProfRBitmap(), 0, 0);
                        }
                    }
                    if (m_dialogData.brackets.bracketV.exist)
                    {
                        if (m_ChordType == Data.ChordProfType.chord_Prof_I)
                        {
                            graphics.DrawImage(Properties.Resources.GeomBracketVChordProfIBitmap(), 0, 0);
                        }
                        else
                        {
                            graphics.DrawImage(Properties.Resources.GeomBracketVChordProfRBitmap(), 0, 0);
                        }
                    }
                }
                if (profileTUBE != null)
                {
                    graphics.DrawImage(profileTUBE, 0, 0);
                    // The post axis is drawn only when a post layer exists.
                    graphics.DrawImage(Properties.Resources.AxisPostBitmap(), 0, 0);
                }
                if (bracketVTUBE != null)
                {
                    graphics.DrawImage(bracketVTUBE, 0, 0);
                    // X joints get no diagonal axis layers; their axis comes with
                    // AxisTypeXChordBitmap.
                    if (m_dialogData.global.tubeType != Data.TubeType.tube_X)
                    {
                        graphics.DrawImage(Properties.Resources.AxisDiagLeftBitmap(), 0, 0);
                    }
                }
                if (profileDIAG != null)
                {
                    graphics.DrawImage(profileDIAG, 0, 0);
                    if (m_dialogData.global.tubeType != Data.TubeType.tube_X)
                    {
                        graphics.DrawImage(Properties.Resources.AxisDiagRightBitmap(), 0, 0);
                    }
                }
                // The overlay is drawn for T, N, K and KT; NONE, Y and X get none.
                if (m_dialogData.global.tubeType != Data.TubeType.tube_NONE && m_dialogData.global.tubeType != Data.TubeType.tube_Y && m_dialogData.global.tubeType != Data.TubeType.tube_X)
                {
                    graphics.DrawImage(Properties.Resources.GeomOverlayBitmap(), 0, 0);
                }
                // Weld layers are chosen from the stored joint type and drawn last, so they sit
                // above every member and bracket image.
                switch (m_dialogData.global.tubeType)
                {
                    case Data.TubeType.tube_K:
                        graphics.DrawImage(Properties.Resources.DiagonalWeldsPostBitmap(), 0, 0);
                        graphics.DrawImage(Properties.Resources.DiagonalWeldsDiagLeftBitmap(), 0, 0);
                        graphics.DrawImage(Properties.Resources.DiagonalWeldsDiagRightBitmap(), 0, 0);
                        break;
                    case Data.TubeType.tube_KT:
                        graphics.DrawImage(Properties.Resources.DiagonalWeldsDiagRightBitmap(), 0, 0);
                        break;
                    case Data.TubeType.tube_N:
                        graphics.DrawImage(Properties.Resources.DiagonalWeldsPostBitmap(), 0, 0);
                        graphics.DrawImage(Properties.Resources.DiagonalWeldsDiagRightBitmap(), 0, 0);
                        break;
                    case Data.TubeType.tube_T:
                        graphics.DrawImage(Properties.Resources.DiagonalWeldsPostBitmap(), 0, 0);
                        break;
                    case Data.TubeType.tube_X:
                        graphics.DrawImage(Properties.Resources.DiagonalWeldsDiagLeftLowerBitmap(), 0, 0);
                        graphics.DrawImage(Properties.Resources.DiagonalWeldsDiagRightUpperBitmap(), 0, 0);
                        break;
                    case Data.TubeType.tube_Y:
                        graphics.DrawImage(Properties.Resources.DiagonalWeldsDiagRightBitmap(), 0, 0);
                        break;
                }
                // Shows the finished bitmap, replacing the previous one.
                pictureBox.Image = bitmap;
            }
        }

        /// <summary>
        /// Reloads e0EditBox from ReferenceValue, so a value changed in the data elsewhere reaches
        /// the box.
        /// </summary>
        public void SetEccentrity()
        {
            m_UnitsManager.SetDataBase(e0EditBox, m_dialogData.ReferenceValue);
        }

        public Data.ChordProfType ChordType
        {
            get
            {
                return m_ChordType;
            }
            set
            {
                if (m_ChordType != value)
                {
                    m_ChordType = value;
                    ((SteelConnExtension.TubeTrussExtension)base.ThisExtension).GetDiagonalsControl().ChordType = m_ChordType;
                    ((SteelConnExtension.TubeTrussExtension)base.ThisExtension).GetBracketsControl().ChordType = m_ChordType;
                    base.ThisExtension.Layout.GetItem("Brackets").Visible = (m_ChordType != Data.ChordProfType.chord_Prof_O);
                    base.ThisExtension.Layout.Update();
                    SetProperPicture();
                }
            }
        }

        /// <summary>
        /// Joint-type setter, normally reached from the combo. It does nothing when the value is
        /// unchanged, so repeating a selection causes no redraw or page reset.
        /// </summary>
        public Data.TubeType JointType
        {
            get
            {
                return m_JointType;
            }
            set
            {
                bool enabled = true;
                if (m_JointType != value)
                {
                    m_JointType = value;
                    // Stored in the shared data first, because the diagonals page, the preview and
                    // Eccentrity_Changed read the type from there.
                    m_dialogData.global.tubeType = m_JointType;
                    // Supplies the diagonal profiles passed to the diagonals page below.
                    SteelTubeTruss.TubeTrussConnectionExtension robotConnector = ((SteelConnExtension.TubeTrussExtension)base.ThisExtension).GetRobotConnector();
                    // The post group is enabled only for T, N, KT or no type. For Y, X and K it
                    // stays disabled.
                    bool hasPost = m_JointType == Data.TubeType.tube_NONE || m_JointType == Data.TubeType.tube_KT || m_JointType == Data.TubeType.tube_N || m_JointType == Data.TubeType.tube_T;
                    // Disabling both the group and the bar keeps their states in step.
                    PostGroupBox.Enabled = hasPost;
                    PostUsrCtrlBar.SetEnabled(hasPost);
                    ((SteelConnExtension.TubeTrussExtension)base.ThisExtension).GetDiagonalsControl().JointType = m_JointType;
                    // X joints pair the lower-left diagonal with the upper-right one; other types
                    // pair the upper-left with the upper-right.
                    if (m_JointType == Data.TubeType.tube_X)
                    {
                        ((SteelConnExtension.TubeTrussExtension)base.ThisExtension).GetDiagonalsControl().SetDiagonalsParams(m_dialogData.diagLeftLower, m_dialogData.diagRight, robotConnector.GetDiagLeftLowerProfile(), robotConnector.GetDiagRightUpperProfile());
                    }
                    else
                    {
                        ((SteelConnExtension.TubeTrussExtension)base.ThisExtension).GetDiagonalsControl().SetDiagonalsParams(m_dialogData.diagLeft, m_dialogData.diagRight, robotConnector.GetDiagLeftUpperProfile(), robotConnector.GetDiagRightUpperProfile());
                    }
                    // The post editor is reloaded and written back after its enabled state
                    // changes, then the diagonals page writes its data.
                    PostUsrCtrlBar.SetDialog();
                    PostUsrCtrlBar.SetData();
                    ((SteelConnExtension.TubeTrussExtension)base.ThisExtension).GetDiagonalsControl().SetData();
                    // The e0 box is live only for K, KT and N, the same types for which
                    // Eccentrity_Changed recomputes gaps. When the box is disabled, a different
                    // OnDisable action is set on it.
                    enabled = (m_JointType == Data.TubeType.tube_K || m_JointType == Data.TubeType.tube_KT || m_JointType == Data.TubeType.tube_N);
                    EccentrityLabel.Enabled = enabled;
                    e0EditBox.Enabled = enabled;
                    e0EditBox.OnDisableAction = enabled ? Autodesk.REX.Controls.Common.EOnDisable.tOEDNoChange : Autodesk.REX.Controls.Common.EOnDisable.tOEDChangeBiggest;
                    EccentrityLabel.Enabled = enabled;
                    e0IndexLabel.Enabled = enabled;
                    // The Diagonals page is hidden only for T, the one type drawn without
                    // diagonals.
                    base.ThisExtension.Layout.GetItem("Diagonals").Visible = (m_JointType != Data.TubeType.tube_T);
                    base.ThisExtension.Layout.Update();
                    SetProperPicture();
                }
            }
        }

        private void ProfilesUpdated()
        {
            switch (m_dialogData.flange.section.shapeType)
            {
                case 36:
                case 93:
                    {
                        // Goes through the setter, so a real change also updates the other pages
                        // and redraws once.
                        ChordType = Data.ChordProfType.chord_Prof_O;
                        break;
                    }
                case 10:
                case 11:
                case 12:
                case 13:
                case 14:
                case 15:
                case 20:
                case 21:
                case 22:
                case 23:
                case 24:
                case 25:
                case 30:
                case 50:
                case 51:
                case 52:
                case 88:
                case 89:
                case 90:
                case 94:
                    {
                        ChordType = Data.ChordProfType.chord_Prof_I;
                        break;
                    }
                case 31:
                case 35:
                case 47:
                case 91:
                case 92:
                    {
                        ChordType = Data.ChordProfType.chord_Prof_R;
                        break;
                    }
            }
            // Redraws even when the class did not change, for example after a new size within the
            // same class. After a class change the preview is drawn twice.
            SetProperPicture();
        }

        /// <summary>
        /// Post editor callback; the redraw picks the post O or R image again through
        /// isTubeProfile.
        /// </summary>
        private void Post_UpdateProfile()
        {
            SetProperPicture();
        }

        /// <summary>
        /// Clears images and items first, so repeated SetDialog calls never add entries twice; item
        /// i shows image i.
        /// </summary>
        private void InitializeCombo()
        {
            TubeTypeImageList.Images.Clear();
            TubeTypeImageList.Images.Add(Properties.Resources.ComboTubeTypeTBitmap());
            TubeTypeImageList.Images.Add(Properties.Resources.ComboTubeTypeYBitmap());
            TubeTypeImageList.Images.Add(Properties.Resources.ComboTubeTypeXBitmap());
            TubeTypeImageList.Images.Add(Properties.Resources.ComboTubeTypeNBitmap());
            TubeTypeImageList.Images.Add(Properties.Resources.ComboTubeTypeKBitmap());
            TubeTypeImageList.Images.Add(Properties.Resources.ComboTubeTypeKTBitmap());
            TubeTypeComboBoxImage.SetImageList(TubeTypeImageList);
            TubeTypeComboBoxImage.Items.Clear();
            TubeTypeComboBoxImage.Items.Add(new ImageComboItem(0));
            TubeTypeComboBoxImage.Items.Add(new ImageComboItem(1));
            TubeTypeComboBoxImage.Items.Add(new ImageComboItem(2));
            TubeTypeComboBoxImage.Items.Add(new ImageComboItem(3));
            TubeTypeComboBoxImage.Items.Add(new ImageComboItem(4));
            TubeTypeComboBoxImage.Items.Add(new ImageComboItem(5));
        }

        /// <summary>
        /// Maps combo index 0 to 5 onto T, Y, X, N, K and KT through the JointType setter. Index
        /// -1, raised when the items are cleared, matches no case and changes nothing.
        /// </summary>
        private void USRCTRLTubeTYPE_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The handler is wired only to TubeTypeComboBoxImage, so the cast succeeds.
            ComboBox comboBox = sender as ComboBox;
            switch (comboBox.SelectedIndex)
            {
                case 0:
                    {
                        JointType = Data.TubeType.tube_T;
                        break;
                    }
                case 1:
                    {
                        JointType = Data.TubeType.tube_Y;
                        break;
                    }
                case 2:
                    {
                        JointType = Data.TubeType.tube_X;
                        break;
                    }
                case 3:
                    {
                        JointType = Data.TubeType.tube_N;
                        break;
                    }
                case 4:
                    {
                        JointType = Data.TubeType.tube_K;
                        break;
                    }
                case 5:
                    {
                        JointType = Data.TubeType.tube_KT;
                        break;
                    }
            }
        }

        /// <summary>
        /// Runs when focus leaves e0EditBox. It stores the value for every joint type, but
        /// recomputes gaps only for N, KT and K. For each side the gap is meetingHeight /
        /// tan(angle) - halfPost - h / (2 sin(angle)), with the left angle taken as alpha - π/2.
        /// </summary>
        private void Eccentrity_Changed(object sender, EventArgs e)
        {
            m_dialogData.ReferenceValue = m_UnitsManager.GetDataBase(e0EditBox);
            // Example: h = 100 and alpha = π/4 give 100 / (2 × 0.7071) = 70.71. If the sine is
            // zero, double division gives infinity rather than an exception.
            double rightHalfFootprint = m_dialogData.diagRight.bar.section.Dimens.h / (Math.Sin(m_dialogData.diagRight.alpha) * 2.0);
            double leftHalfFootprint = m_dialogData.diagLeft.bar.section.Dimens.h / (Math.Sin(m_dialogData.diagLeft.alpha - Math.PI / 2.0) * 2.0);
            // K joints have no post, so nothing is subtracted for it; N and KT subtract half the
            // post height.
            double halfPost = (JointType == Data.TubeType.tube_K) ? 0.0 : (m_dialogData.post.section.Dimens.h / 2.0);
            double bracketThickness = m_dialogData.brackets.bracketH.exist ? m_dialogData.brackets.bracketH.thick : 0.0;
            // Example: a chord height of 200, e0 = 0 and no horizontal bracket give 100 + 0 + 0 =
            // 100.
            double meetingHeight = m_dialogData.flange.section.Dimens.h / 2.0 + m_dialogData.ReferenceValue + bracketThickness;
            ((SteelConnExtension.TubeTrussExtension)base.ThisExtension).GetRobotConnector();
            if (JointType == Data.TubeType.tube_N || JointType == Data.TubeType.tube_KT || JointType == Data.TubeType.tube_K)
            {
                // Worked case, K joint with alpha = π/4: 100 / 1 - 0 - 70.71 = 29.29. For N with a
                // post height of 80, 100 - 40 - 70.71 = -10.71, so the result can be negative.
                m_dialogData.diagRight.Gap = meetingHeight / Math.Tan(m_dialogData.diagRight.alpha) - halfPost - rightHalfFootprint;
                m_dialogData.diagLeft.Gap = meetingHeight / Math.Tan(m_dialogData.diagLeft.alpha - Math.PI / 2.0) - halfPost - leftHalfFootprint;
                ((SteelConnExtension.TubeTrussExtension)base.ThisExtension).GetDiagonalsControl().SetGaps();
            }
        }

        /// <summary>
        /// Hooked in SetLayout on both section buttons; after a section pick it asks the diagonals
        /// page to refresh its gaps.
        /// </summary>
        private void Profile_SectionButtonClicked(object sender, EventArgs e)
        {
            ((SteelConnExtension.TubeTrussExtension)base.ThisExtension).GetDiagonalsControl().SetGaps();
        }

        /// <summary>
        /// Redraws when the combo's visibility changes, but not while SetDialog is loading, which
        /// draws through the JointType setter instead.
        /// </summary>
        private void TubeTypeComboBoxImage_VisibleChanged(object sender, EventArgs e)
        {
            if (m_DialogOpened)
            {
                return;
            }
            SetProperPicture();
        }
    }
}
