/*
 * Edits one stiffener of a steel beam connection, the left or the right one, using the shared
 * selection and girder data plus one stiffener parameter set. SetLayout registers the six
 * dimension boxes with the unit manager and fills the material list. SetDialog pushes stored
 * values into the controls, and SetData reads them back. Each time the control's visibility
 * changes, it rebuilds the two-entry joint-type image combo for the current stiffener type and
 * swaps the dialog picture. Leaving the top or bottom cut box recomputes the stiffener width and
 * calls SetE1 on the extension.
 */
using REX.DSteelConnBeamData;
using REX.Common.Robot.Tools;
using System;
using System.ComponentModel;
using System.Windows.Forms;
using ImageComboControls;
using REX.Common;
using REX.Common.Robot;
using System.Drawing;
using System.Resources;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;

namespace REX.DSteelConnComponents
{
    public class UsrCtrlStiffener : REXExtensionControl, RassExtensionDialInterface
    {
        Data data;
        Data.StiffParams stiff;
        REXDFM dfm;
        PictureBox dialogImage;
        string[] images;
        bool isLeft;
        /// <summary>
        /// Raised while the visibility handler rebuilds the combo, so a nested visibility change
        /// returns early.
        /// </summary>
        bool ignoreChange;
        /// <summary>
        /// Raised only inside SetDialog, so the combo and visibility handlers don't act on values
        /// that are still being loaded.
        /// </summary>
        bool loadDataChange;
        /// <summary>
        /// Guards the combo rebuild: clearing items and assigning SelectedIndex both fire
        /// SelectedIndexChanged, which would otherwise overwrite stiff.joint2beam from a transient
        /// index.
        /// </summary>
        bool isInTransition;
        Data.SelectionParams.StiffType stiffType;
        /// <summary>
        /// Four 55x55 images in fixed order: short bolted, short welded, long bolted, long welded;
        /// the visibility handler copies the matching pair into the combo.
        /// </summary>
        ImageList imageList = new ImageList();
        System.Resources.ResourceManager ResourceManager;

        private IContainer components = null;
        private GroupBox TittleGroupBox;
        private Label ThickLabel;
        private Label LengthLabel;
        private Label Conn2BeamLabel;
        private REX.Common.Engine.Controls.REXIndexLabel tsIndexLabel;
        private ImageComboBox ConnTypeComboBoxImage;
        private REX.Common.Engine.Controls.REXIndexLabel lsIndexLabel;
        private GroupBox CutsGroupBox;
        private REXEditBox h1sEditBox;
        private REXEditBox h2sEditBox;
        private REXEditBox csEditBox;
        private REXEditBox l1sEditBox;
        private REX.Common.Engine.Controls.REXIndexLabel h2sIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel h1sIndexLabel;
        private ComboBox MaterialComboBox;
        private Label MaterialLabel;
        private REXEditBox tsEditBox;
        private REXEditBox lsEditBox;
        private REX.Common.Engine.Controls.REXIndexLabel l1sIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel csIndexLabel;
        private Label CutEdgeLabel;
        private Label CutsLengthLabel;
        private Label CutLowLabel;
        private Label CutUpLabel;
        private Label infoLabel;

        /// <summary>
        /// Both img and combos must hold at least four resource names. RefreshImage indexes img 0
        /// to 3, and the loop below reads combos 0 to 3.
        /// </summary>
        internal UsrCtrlStiffener(REXExtension Ext, PictureBox pict, string[] img, string[] combos,
            Data.StiffParams stiff, Data data, bool isLeft, ResourceManager ResourceManager) : base(Ext)
        {
            InitializeComponent();

            dfm = ThisExtension.DFM;

            this.data = data;
            this.stiff = stiff;
            dialogImage = pict;
            images = img;
            this.isLeft = isLeft;

            // Picks the side's type from the shared selection. SetDialog, RefreshImage and the
            // visibility handler read it again, because the selection can change after
            // construction.
            stiffType = isLeft ? data.Selection.stiffLeft : data.Selection.stiffRight;

            this.ResourceManager = ResourceManager;

            imageList.ColorDepth = ColorDepth.Depth24Bit;
            imageList.ImageSize = new Size(55, 55);

            // The four combo images are copied into Bitmaps, and each copy is mirrored before it is
            // added, since the list hands out copies. The left-side panel is mirrored horizontally so
            // it matches its side of the connection. The combos array needs at least four resource names.
            for (int i = 0; i < 4; i++)
            {
                Bitmap bitmap = new Bitmap((Image)ResourceManager.GetObject(combos[i]));
                bitmap.RotateFlip(isLeft ? RotateFlipType.RotateNoneFlipX : RotateFlipType.RotateNoneFlipNone);
                imageList.Images.Add(bitmap);
            }
        }

        /// <summary>
        /// Nastavuje vzhled dialogu. Nastaveni komponent a jednotek.
        /// </summary>
        public void SetLayout()
        {
            LayoutHelpers.LayoutHelper.ApplyLayout(ThisExtension, this);

            dfm.AddUnitObject(h1sEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim);
            dfm.AddUnitObject(h2sEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim);
            dfm.AddUnitObject(csEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim);
            dfm.AddUnitObject(l1sEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim);
            dfm.AddUnitObject(tsEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim);
            dfm.AddUnitObject(lsEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim);

            // Cut dimensions may be zero. Thickness and length below get a minimum just above
            // zero, so zero itself is rejected.
            dfm.SetBaseMinValue(h1sEditBox, true, 0);
            dfm.SetBaseMinValue(h2sEditBox, true, 0);
            dfm.SetBaseMinValue(csEditBox, true, 0);
            dfm.SetBaseMinValue(l1sEditBox, true, 0);
            dfm.SetBaseMinValue(tsEditBox, true, 0.000000000001);
            dfm.SetBaseMinValue(lsEditBox, true, 0.000000000001);

            // materials
            MaterialComboBox.Items.Clear();
            // Clearing first keeps repeated SetLayout calls from duplicating the materials.
            MaterialComboBox.Items.AddRange(data.Global.availableMaterials);
        }

        /// <summary>
        /// Nastavuje dialog podle ulozenych dat.
        /// </summary>
        public void SetDialog()
        {
            // Every assignment up to the reset below runs with the handlers short-circuited.
            loadDataChange = true;
            dfm.SetDataBase(h1sEditBox, stiff.cutsParams.top);
            dfm.SetDataBase(h2sEditBox, stiff.cutsParams.bottom);
            dfm.SetDataBase(csEditBox, stiff.cutsParams.edge);
            dfm.SetDataBase(l1sEditBox, stiff.cutsParams.length);
            dfm.SetDataBase(tsEditBox, stiff.thick);
            dfm.SetDataBase(lsEditBox, stiff.length);
            MaterialComboBox.SelectedItem = stiff.materialName;

            stiffType = isLeft ? data.Selection.stiffLeft : data.Selection.stiffRight;

            ignoreChange = false;
            isInTransition = false;
            // Enables the cut boxes to match the type just read.
            EnableLongStiffControls();
            loadDataChange = false;
        }

        /// <summary>
        /// Nacte data z dialogu do uloziste.
        /// </summary>
        public void SetData()
        {
            stiff.cutsParams.top = dfm.GetDataBase(h1sEditBox);
            stiff.cutsParams.bottom = dfm.GetDataBase(h2sEditBox);
            stiff.cutsParams.edge = dfm.GetDataBase(csEditBox);
            stiff.cutsParams.length = dfm.GetDataBase(l1sEditBox);
            stiff.thick = dfm.GetDataBase(tsEditBox);
            stiff.length = dfm.GetDataBase(lsEditBox);
            // Index 1 stores welded. Any other index, including -1 with nothing selected, stores
            // shear bolts.
            stiff.joint2beam = ConnTypeComboBoxImage.SelectedIndex == 1 ? Data.FixType.welded : Data.FixType.shearBolts;
            stiff.materialName = MaterialComboBox.Text;
        }

        /// <summary>
        /// Only the left panel's group box is toggled; the right panel stays editable. The
        /// visibility handler passes !symmetrical, so a symmetrical connection locks the left side.
        /// </summary>
        public void EnableControls(bool enable)
        {
            EnableLongStiffControls();
            if (isLeft)
            {
                TittleGroupBox.Enabled = enable;
            }
        }

        /// <summary>
        /// Enables cut controls based on selected stiffener type
        /// </summary>
        public void EnableLongStiffControls()
        {
            // Only the long stiffener type uses the top cut, bottom cut and cut length boxes. The
            // edge cut box is left as it is.
            bool activate = isLeft ? (data.Selection.stiffLeft == Data.SelectionParams.StiffType.long_s) :
                (data.Selection.stiffRight == Data.SelectionParams.StiffType.long_s);

            // A disabled box shows its disabled background colour; an enabled one keeps its normal
            // look.
            var actionOnDisable = activate ? EOnDisable.Unchanged : EOnDisable.BackColor;

            h1sEditBox.Enabled = activate;
            h1sEditBox.OnDisableAction = actionOnDisable;
            h2sEditBox.Enabled = activate;
            h2sEditBox.OnDisableAction = actionOnDisable;
            l1sEditBox.Enabled = activate;
            l1sEditBox.OnDisableAction = actionOnDisable;
        }

        #region Zobrazeni/Skryti skupin

        private void ConnTypeComboBImage_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (isInTransition) return;
            if (loadDataChange) return;
            ComboBox cb = sender as ComboBox;
            // Item 0 means shear bolts; any other index means welded. The picture and the
            // extension's visible layouts are then refreshed to match.
            stiff.joint2beam = (cb.SelectedIndex == 0) ? Data.FixType.shearBolts : Data.FixType.welded;

            RefreshImage();
            ((RassExtensionInterface)ThisExtension).SetVisibleLayouts();
        }
     
        /// <summary>
        /// Zakladni udalost, ktera po vyvolani nastavi vzhled a vlozi nebo schova skupiny
        /// </summary>
        private void TittleGroupBox_VisibleChanged(object sender, EventArgs e)
        {
            if (ignoreChange) return;
            if (loadDataChange) return;
            // In symmetrical mode the left side is filled from the right. This cast needs the
            // control to sit exactly three parents below a UsrCtrlAngles.
            EnableControls(!data.Selection.symmetrical);
            if (isLeft && data.Selection.symmetrical) ((UsrCtrlAngles)Parent.Parent.Parent).CopyRightToLeft();

            RefreshImage();


            // Both guards are raised before the items are cleared, because clearing can fire
            // SelectedIndexChanged.
            isInTransition = true;
            ignoreChange = true;
            stiffType = isLeft ? data.Selection.stiffLeft : data.Selection.stiffRight;
            bool isType1 = (stiffType == (Data.SelectionParams.StiffType.short_s));
      
            ConnTypeComboBoxImage.Items.Clear();
            // The combo's own image list is emptied and refilled from the mirrored local list. The
            // pair is taken at 0 and 1 for the short type, and at 2 and 3 otherwise.
            ConnTypeComboBoxImage.GetImageList().Images.Clear(); //vynuluje imagelist
            ConnTypeComboBoxImage.GetImageList().ImageSize = new Size(55, 55);
            ConnTypeComboBoxImage.GetImageList().Images.Add(imageList.Images[(isType1) ? 0 : 2]);
            ConnTypeComboBoxImage.GetImageList().Images.Add(imageList.Images[(isType1) ? 1 : 3]);
            ConnTypeComboBoxImage.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(0));
            ConnTypeComboBoxImage.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(1));
 			
			// An underlying joint2beam value of 0 selects the first item; any other value selects
			// the second. isInTransition is still raised, so this assignment doesn't write back
			// into stiff.
			ConnTypeComboBoxImage.SelectedIndex = (int)(stiff.joint2beam) == 0 ? 0 : 1; 
            isInTransition = false;
            ignoreChange = false;
        }

        /// <summary>
        /// Chooses one of four dialog pictures. Short with bolts uses img[0], short welded img[1],
        /// long bolted img[2], long welded img[3]. Any type other than short counts as long, and a
        /// joint type that matches neither value leaves the picture unchanged.
        /// </summary>
        private void RefreshImage()
        {
            stiffType = isLeft ? data.Selection.stiffLeft : data.Selection.stiffRight;
            bool isType1 = (stiffType == (Data.SelectionParams.StiffType.short_s));
            if (isType1 && (stiff.joint2beam == Data.FixType.shearBolts))
            {
                dialogImage.BackgroundImage = (Image)ResourceManager.GetObject(images[0]);
            }
            if (isType1 && (stiff.joint2beam == Data.FixType.welded))
            {
                dialogImage.BackgroundImage = (Image)ResourceManager.GetObject(images[1]);
            }
            if (!isType1 && (stiff.joint2beam == Data.FixType.shearBolts))
            {
                dialogImage.BackgroundImage = (Image)ResourceManager.GetObject(images[2]);
            }
            if (!isType1 && (stiff.joint2beam == Data.FixType.welded))
            {
                dialogImage.BackgroundImage = (Image)ResourceManager.GetObject(images[3]);
            }
        }

        #endregion
        #region Udalosti ostatnich polozek

        private void h1sTextB_Leave(object sender, EventArgs e)
        {
            stiff.cutsParams.top = dfm.GetDataBase(h1sEditBox);
            // Width is the girder's clear web height minus both cuts. Example: h 300, tf 10, top
            // 20, bottom 15 gives 300 - 20 - 20 - 15 = 245. SetE1 then lets the extension update
            // whatever depends on it.
            stiff.width.val = data.Girder.Dimens.h - 2.0 * data.Girder.Dimens.tf - stiff.cutsParams.top - stiff.cutsParams.bottom;
            ((RassExtensionInterface)ThisExtension).SetE1();
        }

        private void h2sTextB_Leave(object sender, EventArgs e)
        {
            stiff.cutsParams.bottom = dfm.GetDataBase(h2sEditBox);
            // Same formula as the top-cut handler, so the width stays current whichever cut box is
            // left last.
            stiff.width.val = data.Girder.Dimens.h - 2.0 * data.Girder.Dimens.tf - stiff.cutsParams.top - stiff.cutsParams.bottom;
            ((RassExtensionInterface)ThisExtension).SetE1();
        }
        #endregion

        /// <summary>
        /// Disposes only the designer's component container before the base cleanup.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the control tree. Only the top and bottom cut boxes get Leave handlers. The
        /// combo's SelectedIndexChanged and the whole control's VisibleChanged are hooked to the
        /// handlers above.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlStiffener));
            this.TittleGroupBox = new System.Windows.Forms.GroupBox();
            this.infoLabel = new System.Windows.Forms.Label();
            this.CutsGroupBox = new System.Windows.Forms.GroupBox();
            this.l1sIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.csIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.CutEdgeLabel = new System.Windows.Forms.Label();
            this.csEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.l1sEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.CutsLengthLabel = new System.Windows.Forms.Label();
            this.CutLowLabel = new System.Windows.Forms.Label();
            this.CutUpLabel = new System.Windows.Forms.Label();
            this.h2sEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.h2sIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.h1sEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.h1sIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.MaterialComboBox = new System.Windows.Forms.ComboBox();
            this.MaterialLabel = new System.Windows.Forms.Label();
            this.tsEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.lsEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.ThickLabel = new System.Windows.Forms.Label();
            this.LengthLabel = new System.Windows.Forms.Label();
            this.Conn2BeamLabel = new System.Windows.Forms.Label();
            this.tsIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.ConnTypeComboBoxImage = new ImageComboBox();
            this.lsIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.TittleGroupBox.SuspendLayout();
            this.CutsGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // TittleGroupBox
            // 
            this.TittleGroupBox.Controls.Add(this.infoLabel);
            this.TittleGroupBox.Controls.Add(this.CutsGroupBox);
            this.TittleGroupBox.Controls.Add(this.MaterialComboBox);
            this.TittleGroupBox.Controls.Add(this.MaterialLabel);
            this.TittleGroupBox.Controls.Add(this.tsEditBox);
            this.TittleGroupBox.Controls.Add(this.lsEditBox);
            this.TittleGroupBox.Controls.Add(this.ThickLabel);
            this.TittleGroupBox.Controls.Add(this.LengthLabel);
            this.TittleGroupBox.Controls.Add(this.Conn2BeamLabel);
            this.TittleGroupBox.Controls.Add(this.tsIndexLabel);
            this.TittleGroupBox.Controls.Add(this.ConnTypeComboBoxImage);
            this.TittleGroupBox.Controls.Add(this.lsIndexLabel);
            resources.ApplyResources(this.TittleGroupBox, "TittleGroupBox");
            this.TittleGroupBox.Name = "TittleGroupBox";
            this.TittleGroupBox.TabStop = false;
            // 
            // infoLabel
            // 
            resources.ApplyResources(this.infoLabel, "infoLabel");
            this.infoLabel.Name = "infoLabel";
            // 
            // CutsGroupBox
            // 
            this.CutsGroupBox.Controls.Add(this.l1sIndexLabel);
            this.CutsGroupBox.Controls.Add(this.csIndexLabel);
            this.CutsGroupBox.Controls.Add(this.CutEdgeLabel);
            this.CutsGroupBox.Controls.Add(this.csEditBox);
            this.CutsGroupBox.Controls.Add(this.l1sEditBox);
            this.CutsGroupBox.Controls.Add(this.CutsLengthLabel);
            this.CutsGroupBox.Controls.Add(this.CutLowLabel);
            this.CutsGroupBox.Controls.Add(this.CutUpLabel);
            this.CutsGroupBox.Controls.Add(this.h2sEditBox);
            this.CutsGroupBox.Controls.Add(this.h2sIndexLabel);
            this.CutsGroupBox.Controls.Add(this.h1sEditBox);
            this.CutsGroupBox.Controls.Add(this.h1sIndexLabel);
            resources.ApplyResources(this.CutsGroupBox, "CutsGroupBox");
            this.CutsGroupBox.Name = "CutsGroupBox";
            this.CutsGroupBox.TabStop = false;
            // 
            // l1sIndexLabel
            // 
            this.l1sIndexLabel.IndexCoeff = 0.9;
            this.l1sIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.l1sIndexLabel, "l1sIndexLabel");
            this.l1sIndexLabel.Name = "l1sIndexLabel";
            // 
            // csIndexLabel
            // 
            this.csIndexLabel.IndexCoeff = 0.9;
            this.csIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.csIndexLabel, "csIndexLabel");
            this.csIndexLabel.Name = "csIndexLabel";
            // 
            // CutEdgeLabel
            // 
            resources.ApplyResources(this.CutEdgeLabel, "CutEdgeLabel");
            this.CutEdgeLabel.Name = "CutEdgeLabel";
            // 
            // csEditBox
            // 
            ((System.Windows.Forms.Control)this.csEditBox).BackColor = System.Drawing.SystemColors.Window;
            this.csEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.csEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.csEditBox.Complex = false;
            this.csEditBox.ComplexSeparator = ",";
            this.csEditBox.ComplexSpaceSeparator = false;
            this.csEditBox.ComplexUnitOnEnd = false;
            this.csEditBox.CorrectValue = "";
            this.csEditBox.DataType = EControlType.Double;
            this.csEditBox.Epsilon = 0D;
            this.csEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.csEditBox, "csEditBox");
            this.csEditBox.MaxTokens = 0;
            this.csEditBox.MinTokens = 0;
            ((System.Windows.Forms.Control)this.csEditBox).Name = "csEditBox";
            this.csEditBox.OnDisableAction = EOnDisable.Unchanged;
            this.csEditBox.OriginalTextOnEnter = true;
            this.csEditBox.RangeMax = 0D;
            this.csEditBox.RangeMin = 0D;
            this.csEditBox.RememberCorrect = true;
            this.csEditBox.RoundingFractional = EFractialRound.None;
            this.csEditBox.RoundingIncrement = 1E-08D;
            this.csEditBox.Separator = ".";
            // 
            // l1sEditBox
            // 
            ((System.Windows.Forms.Control)this.l1sEditBox).BackColor = System.Drawing.SystemColors.Window;
            this.l1sEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.l1sEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.l1sEditBox.Complex = false;
            this.l1sEditBox.ComplexSeparator = ",";
            this.l1sEditBox.ComplexSpaceSeparator = false;
            this.l1sEditBox.ComplexUnitOnEnd = false;
            this.l1sEditBox.CorrectValue = "";
            this.l1sEditBox.DataType = EControlType.Double;
            this.l1sEditBox.Epsilon = 0D;
            this.l1sEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.l1sEditBox, "l1sEditBox");
            this.l1sEditBox.MaxTokens = 0;
            this.l1sEditBox.MinTokens = 0;
            ((System.Windows.Forms.Control)this.l1sEditBox).Name = "l1sEditBox";
            this.l1sEditBox.OnDisableAction = EOnDisable.Unchanged;
            this.l1sEditBox.OriginalTextOnEnter = true;
            this.l1sEditBox.RangeMax = 0D;
            this.l1sEditBox.RangeMin = 0D;
            this.l1sEditBox.RememberCorrect = true;
            this.l1sEditBox.RoundingFractional = EFractialRound.None;
            this.l1sEditBox.RoundingIncrement = 1E-08D;
            this.l1sEditBox.Separator = ".";
            // 
            // CutsLengthLabel
            // 
            resources.ApplyResources(this.CutsLengthLabel, "CutsLengthLabel");
            this.CutsLengthLabel.Name = "CutsLengthLabel";
            // 
            // CutLowLabel
            // 
            resources.ApplyResources(this.CutLowLabel, "CutLowLabel");
            this.CutLowLabel.Name = "CutLowLabel";
            // 
            // CutUpLabel
            // 
            resources.ApplyResources(this.CutUpLabel, "CutUpLabel");
            this.CutUpLabel.Name = "CutUpLabel";
            // 
            // h2sEditBox
            // 
            ((System.Windows.Forms.Control)this.h2sEditBox).BackColor = System.Drawing.SystemColors.Window;
            this.h2sEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.h2sEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.h2sEditBox.Complex = false;
            this.h2sEditBox.ComplexSeparator = ",";
            this.h2sEditBox.ComplexSpaceSeparator = false;
            this.h2sEditBox.ComplexUnitOnEnd = false;
            this.h2sEditBox.CorrectValue = "";
            this.h2sEditBox.DataType = EControlType.Double;
            this.h2sEditBox.Epsilon = 0D;
            this.h2sEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.h2sEditBox, "h2sEditBox");
            this.h2sEditBox.MaxTokens = 0;
            this.h2sEditBox.MinTokens = 0;
            ((System.Windows.Forms.Control)this.h2sEditBox).Name = "h2sEditBox";
            this.h2sEditBox.OnDisableAction = EOnDisable.Unchanged;
            this.h2sEditBox.OriginalTextOnEnter = true;
            this.h2sEditBox.RangeMax = 0D;
            this.h2sEditBox.RangeMin = 0D;
            this.h2sEditBox.RememberCorrect = true;
            this.h2sEditBox.RoundingFractional = EFractialRound.None;
            this.h2sEditBox.RoundingIncrement = 1E-08D;
            this.h2sEditBox.Separator = ".";
            ((System.Windows.Forms.Control)this.h2sEditBox).Leave += new System.EventHandler(this.h2sTextB_Leave);
            // 
            // h2sIndexLabel
            // 
            this.h2sIndexLabel.IndexCoeff = 0.9;
            this.h2sIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.h2sIndexLabel, "h2sIndexLabel");
            this.h2sIndexLabel.Name = "h2sIndexLabel";
            // 
            // h1sEditBox
            // 
            ((System.Windows.Forms.Control)this.h1sEditBox).BackColor = System.Drawing.SystemColors.Window;
            this.h1sEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.h1sEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.h1sEditBox.Complex = false;
            this.h1sEditBox.ComplexSeparator = ",";
            this.h1sEditBox.ComplexSpaceSeparator = false;
            this.h1sEditBox.ComplexUnitOnEnd = false;
            this.h1sEditBox.CorrectValue = "";
            this.h1sEditBox.DataType = EControlType.Double;
            this.h1sEditBox.Epsilon = 0D;
            this.h1sEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.h1sEditBox, "h1sEditBox");
            this.h1sEditBox.MaxTokens = 0;
            this.h1sEditBox.MinTokens = 0;
            ((System.Windows.Forms.Control)this.h1sEditBox).Name = "h1sEditBox";
            this.h1sEditBox.OnDisableAction = EOnDisable.Unchanged;
            this.h1sEditBox.OriginalTextOnEnter = true;
            this.h1sEditBox.RangeMax = 0D;
            this.h1sEditBox.RangeMin = 0D;
            this.h1sEditBox.RememberCorrect = true;
            this.h1sEditBox.RoundingFractional = EFractialRound.None;
            this.h1sEditBox.RoundingIncrement = 1E-08D;
            this.h1sEditBox.Separator = ".";
            ((System.Windows.Forms.Control)this.h1sEditBox).Leave += new System.EventHandler(this.h1sTextB_Leave);
            // 
            // h1sIndexLabel
            // 
            this.h1sIndexLabel.IndexCoeff = 0.9;
            this.h1sIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.h1sIndexLabel, "h1sIndexLabel");
            this.h1sIndexLabel.Name = "h1sIndexLabel";
            // 
            // MaterialComboBox
            // 
            this.MaterialComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.MaterialComboBox, "MaterialComboBox");
            this.MaterialComboBox.Name = "MaterialComboBox";
            // 
            // MaterialLabel
            // 
            resources.ApplyResources(this.MaterialLabel, "MaterialLabel");
            this.MaterialLabel.Name = "MaterialLabel";
            // 
            // tsEditBox
            // 
            ((System.Windows.Forms.Control)this.tsEditBox).BackColor = System.Drawing.SystemColors.Window;
            this.tsEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.tsEditBox.Complex = false;
            this.tsEditBox.ComplexSeparator = ",";
            this.tsEditBox.ComplexSpaceSeparator = false;
            this.tsEditBox.ComplexUnitOnEnd = false;
            this.tsEditBox.CorrectValue = "";
            this.tsEditBox.DataType = EControlType.Double;
            this.tsEditBox.Epsilon = 0D;
            this.tsEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.tsEditBox, "tsEditBox");
            this.tsEditBox.MaxTokens = 0;
            this.tsEditBox.MinTokens = 0;
            ((System.Windows.Forms.Control)this.tsEditBox).Name = "tsEditBox";
            this.tsEditBox.OnDisableAction = EOnDisable.Unchanged;
            this.tsEditBox.OriginalTextOnEnter = true;
            this.tsEditBox.RangeMax = 0D;
            this.tsEditBox.RangeMin = 0D;
            this.tsEditBox.RememberCorrect = true;
            this.tsEditBox.RoundingFractional = EFractialRound.None;
            this.tsEditBox.RoundingIncrement = 1E-08D;
            this.tsEditBox.Separator = ".";
            // 
            // lsEditBox
            // 
            ((System.Windows.Forms.Control)this.lsEditBox).BackColor = System.Drawing.SystemColors.Window;
            this.lsEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.lsEditBox.Complex = false;
            this.lsEditBox.ComplexSeparator = ",";
            this.lsEditBox.ComplexSpaceSeparator = false;
            this.lsEditBox.ComplexUnitOnEnd = false;
            this.lsEditBox.CorrectValue = "";
            this.lsEditBox.DataType = EControlType.Double;
            this.lsEditBox.Epsilon = 0D;
            this.lsEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.lsEditBox, "lsEditBox");
            this.lsEditBox.MaxTokens = 0;
            this.lsEditBox.MinTokens = 0;
            ((System.Windows.Forms.Control)this.lsEditBox).Name = "lsEditBox";
            this.lsEditBox.OnDisableAction = EOnDisable.Unchanged;
            this.lsEditBox.OriginalTextOnEnter = true;
            this.lsEditBox.RangeMax = 0D;
            this.lsEditBox.RangeMin = 0D;
            this.lsEditBox.RememberCorrect = true;
            this.lsEditBox.RoundingFractional = EFractialRound.None;
            this.lsEditBox.RoundingIncrement = 1E-08D;
            this.lsEditBox.Separator = ".";
            // 
            // ThickLabel
            // 
            resources.ApplyResources(this.ThickLabel, "ThickLabel");
            this.ThickLabel.Name = "ThickLabel";
            // 
            // LengthLabel
            // 
            resources.ApplyResources(this.LengthLabel, "LengthLabel");
            this.LengthLabel.Name = "LengthLabel";
            // 
            // Conn2BeamLabel
            // 
            resources.ApplyResources(this.Conn2BeamLabel, "Conn2BeamLabel");
            this.Conn2BeamLabel.Name = "Conn2BeamLabel";
            // 
            // tsIndexLabel
            // 
            this.tsIndexLabel.IndexCoeff = 0.9;
            this.tsIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.tsIndexLabel, "tsIndexLabel");
            this.tsIndexLabel.Name = "tsIndexLabel";
            // 
            // ConnTypeComboBoxImage
            // 
            this.ConnTypeComboBoxImage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.ConnTypeComboBoxImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ConnTypeComboBoxImage.FormattingEnabled = true;
            resources.ApplyResources(this.ConnTypeComboBoxImage, "Conn2BeamComboBoxImage");
            this.ConnTypeComboBoxImage.Name = "Conn2BeamComboBoxImage";
            this.ConnTypeComboBoxImage.SelectedIndexChanged += new System.EventHandler(this.ConnTypeComboBImage_SelectedIndexChanged);
            // 
            // lsIndexLabel
            // 
            this.lsIndexLabel.IndexCoeff = 0.9;
            this.lsIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.lsIndexLabel, "lsIndexLabel");
            this.lsIndexLabel.Name = "lsIndexLabel";
            // 
            // UsrCtrlStiffener
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.TittleGroupBox);
            this.Name = "UsrCtrlStiffener";
            this.VisibleChanged += new System.EventHandler(this.TittleGroupBox_VisibleChanged);
            this.TittleGroupBox.ResumeLayout(false);
            this.TittleGroupBox.PerformLayout();
            this.CutsGroupBox.ResumeLayout(false);
            this.CutsGroupBox.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
