/*
 * An editor for one bracket: its length, width, thickness, material and whether it joins the beam
 * flexibly or rigidly. SetParameters must come first, because SetLayout reads ThisExtension,
 * redim, ThisData, comboItems and ResourceManager. SetLayout registers the three edit boxes for
 * unit conversion and fills the material list and the two-image connection combo. SetDialog copies
 * the bracket record into the controls while events are blocked, and SetData copies the controls
 * back. Two handlers also write changes straight away: picking a connection type refreshes bitmaps
 * and visible layouts, and leaving the width box triggers SetE1 on the extension.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ImageComboControls;
using REX.Common;
using REX.Common.Robot.Tools;
using REX.Common.Engine.Controls;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.DSteelConnBeamData;
using RUnits = REX.Common.REXUnits;

namespace REX.DSteelConnComponents
{
    public class UsrCtrlBracket : REXExtensionControl, RassExtensionDialInterface
    {
        private System.ComponentModel.IContainer components;
        private Label LengthLabel;
        private Label WidthLabel;
        private Label ThickLabel;
        private Label ConnectedLabel;
        private ImageComboBox Conn2BeamComboBoxImage;
        private Label MaterialLabel;
        private REXEditBox lbEditBox;
        private REXEditBox bbEditBox;
        private REXEditBox tbEditBox;
        private REXIndexLabel lbIndexLabel;
        private REXIndexLabel bbIndexLabel;
        private REXIndexLabel tbIndexLabel;
        private ComboBox MaterialComboBox;
        private GroupBox TitleGroupBox;
        private Data ThisData;
        private Data.BracketParams ThisBracket;
        /// <summary>
        /// This is the unit converter taken from ThisExtension.DFM in SetParameters. SetDataBase
        /// and GetDataBase use it to move values between the displayed units and the stored ones.
        /// </summary>
        private REXDFM redim;

        private BitmapManagerBrackets BManager;
        /// <summary>
        /// These are resource names for the connection images. SetLayout reads entries 0 and 1, so
        /// the array needs at least two items.
        /// </summary>
        private string[] comboItems;

        private System.Resources.ResourceManager ResourceManager;
        /// <summary>
        /// This is true only while SetDialog fills the controls, so setting SelectedIndex
        /// programmatically is not treated as a user edit.
        /// </summary>
        private bool blockEvents = false;
        /// <summary>
        /// This chooses the u or d subscript in the label texts, so the upper and lower instances
        /// can be told apart.
        /// </summary>
        private bool isUpper;

        public UsrCtrlBracket()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlBracket));
            this.LengthLabel = new System.Windows.Forms.Label();
            this.WidthLabel = new System.Windows.Forms.Label();
            this.ThickLabel = new System.Windows.Forms.Label();
            this.ConnectedLabel = new System.Windows.Forms.Label();
            this.Conn2BeamComboBoxImage = new ImageComboBox();
            this.MaterialLabel = new System.Windows.Forms.Label();
            this.lbEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.bbEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.tbEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.lbIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.bbIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.tbIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.MaterialComboBox = new System.Windows.Forms.ComboBox();
            this.TitleGroupBox = new System.Windows.Forms.GroupBox();
            this.TitleGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // LengthLabel
            // 
            resources.ApplyResources(this.LengthLabel, "LengthLabel");
            this.LengthLabel.Name = "LengthLabel";
            // 
            // WidthLabel
            // 
            resources.ApplyResources(this.WidthLabel, "WidthLabel");
            this.WidthLabel.Name = "WidthLabel";
            // 
            // ThickLabel
            // 
            resources.ApplyResources(this.ThickLabel, "ThickLabel");
            this.ThickLabel.Name = "ThickLabel";
            // 
            // ConnectedLabel
            // 
            resources.ApplyResources(this.ConnectedLabel, "ConnectedLabel");
            this.ConnectedLabel.Name = "ConnectedLabel";
            // 
            // Conn2BeamComboBoxImage
            // 
            this.Conn2BeamComboBoxImage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.Conn2BeamComboBoxImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.Conn2BeamComboBoxImage.FormattingEnabled = true;
            resources.ApplyResources(this.Conn2BeamComboBoxImage, "Conn2BeamComboBoxImage");
            this.Conn2BeamComboBoxImage.Name = "Conn2BeamComboBoxImage";
            this.Conn2BeamComboBoxImage.SelectedIndexChanged += new System.EventHandler(this.OnSelectedIndexChanged_Conn2BeamComboBoxImage);
            // 
            // MaterialLabel
            // 
            resources.ApplyResources(this.MaterialLabel, "MaterialLabel");
            this.MaterialLabel.Name = "MaterialLabel";
            // 
            // lbEditBox
            // 
            this.lbEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.lbEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.lbEditBox.Complex = false;
            this.lbEditBox.ComplexSpaceSeparator = false;
            this.lbEditBox.ComplexUnitOnEnd = false;
            this.lbEditBox.CorrectValue = "";
            this.lbEditBox.DataType = ((Autodesk.REX.Controls.Common.EControlType)(3));
            this.lbEditBox.Epsilon = 0;
            this.lbEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.lbEditBox, "lbEditBox");
            this.lbEditBox.MaxTokens = 0;
            this.lbEditBox.MinTokens = 0;
            this.lbEditBox.Name = "lbEditBox";
            this.lbEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisableLeaveEmpty;
            this.lbEditBox.OriginalTextOnEnter = true;
            this.lbEditBox.RangeMax = 0;
            this.lbEditBox.RangeMin = 0;
            this.lbEditBox.RememberCorrect = true;
            this.lbEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundNo;
            this.lbEditBox.RoundingIncrement = 1E-08;
            this.lbEditBox.Separator = ".";
            // 
            // bbEditBox
            // 
            this.bbEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.bbEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.bbEditBox.Complex = false;
            this.bbEditBox.ComplexSpaceSeparator = false;
            this.bbEditBox.ComplexUnitOnEnd = false;
            this.bbEditBox.CorrectValue = "";
            this.bbEditBox.DataType = ((Autodesk.REX.Controls.Common.EControlType)(3));
            this.bbEditBox.Epsilon = 0;
            this.bbEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.bbEditBox, "bbEditBox");
            this.bbEditBox.MaxTokens = 0;
            this.bbEditBox.MinTokens = 0;
            this.bbEditBox.Name = "bbEditBox";
            this.bbEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisableLeaveEmpty;
            this.bbEditBox.OriginalTextOnEnter = true;
            this.bbEditBox.RangeMax = 0;
            this.bbEditBox.RangeMin = 0;
            this.bbEditBox.RememberCorrect = true;
            this.bbEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundNo;
            this.bbEditBox.RoundingIncrement = 1E-08;
            this.bbEditBox.Separator = ".";
            this.bbEditBox.Leave += new System.EventHandler(this.OnLeave_bbEditBox);
            // 
            // tbEditBox
            // 
            this.tbEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.tbEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.tbEditBox.Complex = false;
            this.tbEditBox.ComplexSpaceSeparator = false;
            this.tbEditBox.ComplexUnitOnEnd = false;
            this.tbEditBox.CorrectValue = "";
            this.tbEditBox.DataType = ((Autodesk.REX.Controls.Common.EControlType)(3));
            this.tbEditBox.Epsilon = 0;
            this.tbEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.tbEditBox, "tbEditBox");
            this.tbEditBox.MaxTokens = 0;
            this.tbEditBox.MinTokens = 0;
            this.tbEditBox.Name = "tbEditBox";
            this.tbEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisableLeaveEmpty;
            this.tbEditBox.OriginalTextOnEnter = true;
            this.tbEditBox.RangeMax = 0;
            this.tbEditBox.RangeMin = 0;
            this.tbEditBox.RememberCorrect = true;
            this.tbEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundNo;
            this.tbEditBox.RoundingIncrement = 1E-08;
            this.tbEditBox.Separator = ".";
            // 
            // lbIndexLabel
            // 
            this.lbIndexLabel.IndexCoeff = 0.9D;
            this.lbIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.lbIndexLabel, "lbIndexLabel");
            this.lbIndexLabel.Name = "lbIndexLabel";
            // 
            // bbIndexLabel
            // 
            this.bbIndexLabel.IndexCoeff = 0.9D;
            this.bbIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.bbIndexLabel, "bbIndexLabel");
            this.bbIndexLabel.Name = "bbIndexLabel";
            // 
            // tbIndexLabel
            // 
            this.tbIndexLabel.IndexCoeff = 0.9D;
            this.tbIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.tbIndexLabel, "tbIndexLabel");
            this.tbIndexLabel.Name = "tbIndexLabel";
            // 
            // MaterialComboBox
            // 
            this.MaterialComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.MaterialComboBox, "MaterialComboBox");
            this.MaterialComboBox.Name = "MaterialComboBox";
            // 
            // TitleGroupBox
            // 
            this.TitleGroupBox.Controls.Add(this.lbIndexLabel);
            this.TitleGroupBox.Controls.Add(this.MaterialComboBox);
            this.TitleGroupBox.Controls.Add(this.LengthLabel);
            this.TitleGroupBox.Controls.Add(this.tbIndexLabel);
            this.TitleGroupBox.Controls.Add(this.WidthLabel);
            this.TitleGroupBox.Controls.Add(this.bbIndexLabel);
            this.TitleGroupBox.Controls.Add(this.ThickLabel);
            this.TitleGroupBox.Controls.Add(this.ConnectedLabel);
            this.TitleGroupBox.Controls.Add(this.tbEditBox);
            this.TitleGroupBox.Controls.Add(this.Conn2BeamComboBoxImage);
            this.TitleGroupBox.Controls.Add(this.bbEditBox);
            this.TitleGroupBox.Controls.Add(this.MaterialLabel);
            this.TitleGroupBox.Controls.Add(this.lbEditBox);
            resources.ApplyResources(this.TitleGroupBox, "TitleGroupBox");
            this.TitleGroupBox.Name = "TitleGroupBox";
            this.TitleGroupBox.TabStop = false;
            // 
            // UsrCtrlBracket
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.TitleGroupBox);
            this.Name = "UsrCtrlBracket";
            this.TitleGroupBox.ResumeLayout(false);
            this.TitleGroupBox.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

        /// <summary>
        /// Set parameters.
        /// </summary>
        public void SetParameters(REXExtension Ext, BitmapManagerBrackets bMgr,
                                  string[] combos, Data.BracketParams bracket, 
                                  bool isUpper, Data data, 
                                  System.Resources.ResourceManager ResourceManager)
        {
            ThisExtension = Ext;
            BManager = bMgr;
            ThisBracket = bracket;
            // Ext must not be null here, since its DFM is read at once.
            this.redim = ThisExtension.DFM;
            ThisData = data;
            comboItems = combos;
            this.ResourceManager = ResourceManager;
            this.isUpper = isUpper;
        }

        /// <summary>
        /// Set Layout of dialog.
        /// </summary>
        public void SetLayout()
        {
            LayoutHelpers.LayoutHelper.ApplyLayout(ThisExtension, this);
            // Registering the three edit boxes with the connection-dimension unit is what lets
            // SetDialog and SetData convert their values.
            this.redim.AddUnitObject(lbEditBox, RUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            this.redim.AddUnitObject(bbEditBox, RUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            this.redim.AddUnitObject(tbEditBox, RUnits.EnumUnits.Dimensions_ConnectionDim,1);

            MaterialComboBox.Items.Clear();
            MaterialComboBox.Items.AddRange(ThisData.Global.availableMaterials);

            Conn2BeamComboBoxImage.Items.Clear();
            // The image size is set before any image is added to the list.
            Conn2BeamComboBoxImage.GetImageList().ImageSize=new System.Drawing.Size(55,55);
            // Image 0 appears as item 0, which SetDialog and SetData map to Flexible. Image 1
            // appears as item 1, which maps to Rigid.
            Conn2BeamComboBoxImage.GetImageList().Images.Add((Image)(Bitmap)this.ResourceManager.GetObject(comboItems[0]));
            Conn2BeamComboBoxImage.GetImageList().Images.Add((Image)(Bitmap)this.ResourceManager.GetObject(comboItems[1]));
            Conn2BeamComboBoxImage.Items.Add(new ImageComboItem(0));
            Conn2BeamComboBoxImage.Items.Add(new ImageComboItem(1));

            lbIndexLabel.Text = (this.isUpper ? "l{bu} = " : "l{bd} = ");
            bbIndexLabel.Text = (this.isUpper ? "b{bu} = " : "b{bd} = ");
            tbIndexLabel.Text = (this.isUpper ? "t{bu} = " : "t{bd} = ");
        }

        /// <summary>
        /// Set Information from ThisBracket to the dialog.
        /// </summary>
        public void SetDialog()
        {
            // Without this block, the SelectedIndex assignment below would fire the handler and
            // call ManageBitmaps and SetVisibleLayouts while the controls are only half filled.
            blockEvents = true;
            redim.SetDataBase(lbEditBox, ThisBracket.length.val);
            redim.SetDataBase(bbEditBox, ThisBracket.width.val);
            redim.SetDataBase(tbEditBox, ThisBracket.thick);
            // Any FixType other than Flexible selects item 1.
            Conn2BeamComboBoxImage.SelectedIndex = (ThisBracket.joint2beam == Data.FixType.Flexible) ? 0 : 1;
            MaterialComboBox.SelectedItem = ThisBracket.materialName;
            blockEvents = false;
        }

        /// <summary>
        /// Set Information from the dialog to ThisBracket.
        /// </summary>
        public void SetData()
        {
            ThisBracket.length.val = redim.GetDataBase(lbEditBox);
            ThisBracket.width.val = redim.GetDataBase(bbEditBox);
            ThisBracket.thick = redim.GetDataBase(tbEditBox);
            // This reads Text rather than SelectedItem. Because MaterialComboBox keeps the default
            // editable drop-down style, a typed name is stored even when it is not in
            // availableMaterials.
            ThisBracket.materialName = MaterialComboBox.Text;
            // Index 0 gives Flexible, and any other index, including -1 for no selection, gives
            // Rigid.
            ThisBracket.joint2beam = (Conn2BeamComboBoxImage.SelectedIndex == 0)
                      ? Data.FixType.Flexible : Data.FixType.Rigid;
        }

        public void EnableControls(bool enable)
        {
            // Disabling the group box disables every editor inside it at once.
            TitleGroupBox.Enabled = enable;
        }

        #region Events
        private void OnSelectedIndexChanged_Conn2BeamComboBoxImage(object sender, EventArgs e)
        {
            if (blockEvents) return;
            ComboBox cc = sender as ComboBox;
            // The bracket record is updated first, so anything the next two calls read from it
            // already holds the new fix type.
            ThisBracket.joint2beam = (cc.SelectedIndex == 0) ? 
                                     Data.FixType.Flexible : Data.FixType.Rigid;
            BManager.ManageBitmaps();
            ((RassExtensionInterface)ThisExtension).SetVisibleLayouts();
        }

        private void OnLeave_bbEditBox(object sender, EventArgs e)
        {
            if (blockEvents) return;
            // The width is stored before SetE1 runs, so any recomputation reads the new width. The
            // other edit boxes only reach the record through SetData.
            ThisBracket.width.val = redim.GetDataBase(bbEditBox);
            ((RassExtensionInterface)ThisExtension).SetE1();
        }
        #endregion Events

    }
}
