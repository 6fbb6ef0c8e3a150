namespace REX.DSteelConnComponents
{
    using System;
    using System.Windows.Forms;
    using ImageComboControls;
    using System.Drawing;
    using System.ComponentModel;
    using Autodesk.REX.Controls;
    using REX.Common;
    using REX.Common.Engine;
    using REX.Common.Engine.Controls;

    using static REX.Common.REXUnits;
    using REX.Common.Robot.Tools;
    using REX.DSteelConnBeamData;
    using Autodesk.REX.Controls.Common;
    using LayoutHelpers;
    using PlateProviders;
    
    public class UsrCtrlPlate : REXExtensionControl, RassExtensionDialInterface
    {
        private System.ComponentModel.IContainer components = null;

        #region Declaration
        
        #region Controls
        private System.Windows.Forms.GroupBox TittleGroupBox;
        private REX.Common.Engine.Controls.REXIndexLabel hpIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel lpIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel tpIndexLabel;
        private Label DistanceLabel;
        private Label BeamHeightLabel;
        private Label BeamLengthLabel;
        private Label BeamThickLabel;
        private CheckBox myCheckBox;
        private ComboBox MaterialComboBox;
        private Label MaterialLabel;
        private Autodesk.REX.Controls.REXEditBox hpEditBox;
        private Autodesk.REX.Controls.REXEditBox distItem;
        private Autodesk.REX.Controls.REXEditBox len1Item;
        private Autodesk.REX.Controls.REXEditBox len2Item;

        #endregion
        
        #region Data
        
        private REXDFM DFM;
        private Data euroData;
        private Data.PlateParams param;

        private ConnectionManager ref_data;
       
        /// <summary>Informace, je-li desky prava nebo leva.</summary>
        private bool isLeft;
        private ImageComboBox Conn2BeamComboBoxImage;
        private System.Windows.Forms.Label Conn2BeamLabel;
        private System.Windows.Forms.CheckBox CentralCheckBox;
        private REX.Common.Engine.Controls.REXIndexLabel dpIndexLabel;



        /// <summary> Ukazatel na resource manager. </summary>
        private System.Resources.ResourceManager ResourceManager;

        #endregion
    
        #endregion

        #region Disposing
        /// <summary> Clean up any resources being used. </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
        
        #region Constructors
        /// <summary>
        /// Constructor.
        /// </summary>
        internal UsrCtrlPlate(REXExtension Ext, ConnectionManager bMgr, ref Data.PlateParams plate_data, ref Data data, bool isLeft, System.Resources.ResourceManager ResourceManager)
            : base(Ext)
        {
            InitializeComponent();
            param = plate_data;
            euroData = data;
            this.isLeft = isLeft;
            this.ResourceManager = ResourceManager;
            DFM = this.ThisExtension.DFM;
            ref_data = bMgr;
        }
        #endregion
        
        #region Initialization
        
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlPlate));
            this.TittleGroupBox = new System.Windows.Forms.GroupBox();
            this.dpIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.Conn2BeamComboBoxImage = new ImageComboBox();
            this.Conn2BeamLabel = new System.Windows.Forms.Label();
            this.CentralCheckBox = new System.Windows.Forms.CheckBox();
            this.distItem = new Autodesk.REX.Controls.REXEditBox();
            this.DistanceLabel = new System.Windows.Forms.Label();
            this.len1Item = new Autodesk.REX.Controls.REXEditBox();
            this.len2Item = new Autodesk.REX.Controls.REXEditBox();
            this.MaterialComboBox = new System.Windows.Forms.ComboBox();
            this.MaterialLabel = new System.Windows.Forms.Label();
            this.BeamThickLabel = new System.Windows.Forms.Label();
            this.BeamLengthLabel = new System.Windows.Forms.Label();
            this.BeamHeightLabel = new System.Windows.Forms.Label();
            this.hpEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.myCheckBox = new System.Windows.Forms.CheckBox();
            this.tpIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.lpIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.hpIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.TittleGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // TittleGroupBox
            // 
            this.TittleGroupBox.Controls.Add(this.dpIndexLabel);
            this.TittleGroupBox.Controls.Add(this.Conn2BeamComboBoxImage);
            this.TittleGroupBox.Controls.Add(this.Conn2BeamLabel);
            this.TittleGroupBox.Controls.Add(this.CentralCheckBox);
            this.TittleGroupBox.Controls.Add(this.distItem);
            this.TittleGroupBox.Controls.Add(this.DistanceLabel);
            this.TittleGroupBox.Controls.Add(this.len1Item);
            this.TittleGroupBox.Controls.Add(this.len2Item);
            this.TittleGroupBox.Controls.Add(this.MaterialComboBox);
            this.TittleGroupBox.Controls.Add(this.MaterialLabel);
            this.TittleGroupBox.Controls.Add(this.BeamThickLabel);
            this.TittleGroupBox.Controls.Add(this.BeamLengthLabel);
            this.TittleGroupBox.Controls.Add(this.BeamHeightLabel);
            this.TittleGroupBox.Controls.Add(this.hpEditBox);
            this.TittleGroupBox.Controls.Add(this.myCheckBox);
            this.TittleGroupBox.Controls.Add(this.tpIndexLabel);
            this.TittleGroupBox.Controls.Add(this.lpIndexLabel);
            this.TittleGroupBox.Controls.Add(this.hpIndexLabel);
            resources.ApplyResources(this.TittleGroupBox, "TittleGroupBox");
            this.TittleGroupBox.Name = "TittleGroupBox";
            this.TittleGroupBox.TabStop = false;
            // 
            // dpIndexLabel
            // 
            resources.ApplyResources(this.dpIndexLabel, "dpIndexLabel");
            this.dpIndexLabel.IndexCoeff = 0.9;
            this.dpIndexLabel.LeftAlign = false;
            this.dpIndexLabel.Name = "dpIndexLabel";
            // 
            // Conn2BeamComboBoxImage
            // 
            this.Conn2BeamComboBoxImage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.Conn2BeamComboBoxImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.Conn2BeamComboBoxImage.FormattingEnabled = true;
            resources.ApplyResources(this.Conn2BeamComboBoxImage, "Conn2BeamComboBoxImage");
            this.Conn2BeamComboBoxImage.Name = "Conn2BeamComboBoxImage";
            this.Conn2BeamComboBoxImage.SelectedIndexChanged += new System.EventHandler(this.Conn2BeamComboBoxImageSelectedIndexChanged);
            // 
            // Conn2BeamLabel
            // 
            resources.ApplyResources(this.Conn2BeamLabel, "Conn2BeamLabel");
            this.Conn2BeamLabel.Name = "Conn2BeamLabel";
            // 
            // CentralCheckBox
            // 
            resources.ApplyResources(this.CentralCheckBox, "CentralCheckBox");
            this.CentralCheckBox.Name = "CentralCheckBox";
            this.CentralCheckBox.UseVisualStyleBackColor = true;
            this.CentralCheckBox.CheckedChanged += new System.EventHandler(this.CentralCheckBoxCheckedChanged);
            // 
            // distItem
            // 
            this.distItem.BackColor = System.Drawing.SystemColors.Window;
            this.distItem.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.distItem.Complex = false;
            this.distItem.ComplexSeparator = ",";
            this.distItem.ComplexSpaceSeparator = false;
            this.distItem.ComplexUnitOnEnd = false;
            this.distItem.CorrectValue = "";
            this.distItem.DataType = Autodesk.REX.Controls.Common.EControlType.VALUE;
            this.distItem.Epsilon = 0D;
            this.distItem.InvalidCharacters = "";
            resources.ApplyResources(this.distItem, "dEditBox");
            this.distItem.MaxTokens = 0;
            this.distItem.MinTokens = 0;
            this.distItem.Name = "dEditBox";
            this.distItem.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.KEEP;
            this.distItem.OriginalTextOnEnter = true;
            this.distItem.RangeMax = 0D;
            this.distItem.RangeMin = 0D;
            this.distItem.RememberCorrect = true;
            this.distItem.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.OCTAL_1_64;
            this.distItem.RoundingIncrement = 1E-08D;
            this.distItem.Separator = ".";
            // 
            // DistanceLabel
            // 
            resources.ApplyResources(this.DistanceLabel, "DistanceLabel");
            this.DistanceLabel.Name = "DistanceLabel";
            // 
            // len1Item
            // 
            this.len1Item.BackColor = System.Drawing.SystemColors.Window;
            this.len1Item.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.len1Item.Complex = false;
            this.len1Item.ComplexSeparator = ",";
            this.len1Item.ComplexSpaceSeparator = false;
            this.len1Item.ComplexUnitOnEnd = false;
            this.len1Item.CorrectValue = "";
            this.len1Item.DataType = Autodesk.REX.Controls.Common.EControlType.VALUE;
            this.len1Item.Epsilon = 0D;
            this.len1Item.InvalidCharacters = "";
            resources.ApplyResources(this.len1Item, "tpEditBox");
            this.len1Item.MaxTokens = 0;
            this.len1Item.MinTokens = 0;
            this.len1Item.Name = "tpEditBox";
            this.len1Item.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.KEEP;
            this.len1Item.OriginalTextOnEnter = true;
            this.len1Item.RangeMax = 0D;
            this.len1Item.RangeMin = 0D;
            this.len1Item.RememberCorrect = true;
            this.len1Item.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.OCTAL_1_64;
            this.len1Item.RoundingIncrement = 1E-08D;
            this.len1Item.Separator = ".";
            // 
            // len2Item
            // 
            this.len2Item.BackColor = System.Drawing.SystemColors.Window;
            this.len2Item.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.len2Item.Complex = false;
            this.len2Item.ComplexSeparator = ",";
            this.len2Item.ComplexSpaceSeparator = false;
            this.len2Item.ComplexUnitOnEnd = false;
            this.len2Item.CorrectValue = "";
            this.len2Item.DataType = Autodesk.REX.Controls.Common.EControlType.VALUE;
            this.len2Item.Epsilon = 0D;
            this.len2Item.InvalidCharacters = "";
            resources.ApplyResources(this.len2Item, "lpEditBox");
            this.len2Item.MaxTokens = 0;
            this.len2Item.MinTokens = 0;
            this.len2Item.Name = "lpEditBox";
            this.len2Item.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.KEEP;
            this.len2Item.OriginalTextOnEnter = true;
            this.len2Item.RangeMax = 0D;
            this.len2Item.RangeMin = 0D;
            this.len2Item.RememberCorrect = true;
            this.len2Item.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.OCTAL_1_64;
            this.len2Item.RoundingIncrement = 1E-08D;
            this.len2Item.Separator = ".";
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
            // BeamThickLabel
            // 
            resources.ApplyResources(this.BeamThickLabel, "ThickLabel");
            this.BeamThickLabel.Name = "ThickLabel";
            // 
            // BeamLengthLabel
            // 
            resources.ApplyResources(this.BeamLengthLabel, "LengthLabel");
            this.BeamLengthLabel.Name = "LengthLabel";
            // 
            // BeamHeightLabel
            // 
            resources.ApplyResources(this.BeamHeightLabel, "HeightLabel");
            this.BeamHeightLabel.Name = "HeightLabel";
            // 
            // hpEditBox
            // 
            this.hpEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.hpEditBox.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.hpEditBox.Complex = false;
            this.hpEditBox.ComplexSeparator = ",";
            this.hpEditBox.ComplexSpaceSeparator = false;
            this.hpEditBox.ComplexUnitOnEnd = false;
            this.hpEditBox.CorrectValue = "";
            this.hpEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.VALUE;
            this.hpEditBox.Epsilon = 0D;
            this.hpEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.hpEditBox, "hpEditBox");
            this.hpEditBox.MaxTokens = 0;
            this.hpEditBox.MinTokens = 0;
            this.hpEditBox.Name = "hpEditBox";
            this.hpEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.KEEP;
            this.hpEditBox.OriginalTextOnEnter = true;
            this.hpEditBox.RangeMax = 0D;
            this.hpEditBox.RangeMin = 0D;
            this.hpEditBox.RememberCorrect = true;
            this.hpEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.OCTAL_1_64;
            this.hpEditBox.RoundingIncrement = 1E-08D;
            this.hpEditBox.Separator = ".";
            this.hpEditBox.Leave += new System.EventHandler(this.hpEditBoxLeave);
            // 
            // myCheckBox
            // 
            resources.ApplyResources(this.myCheckBox, "OneSidedCheckBox");
            this.myCheckBox.Name = "OneSidedCheckBox";
            this.myCheckBox.UseVisualStyleBackColor = true;
            this.myCheckBox.CheckedChanged += new System.EventHandler(this.MyCheckBoxCheckedChanged);
            // 
            // hpIndexLabel
            // 
            this.hpIndexLabel.IndexCoeff = 0.9;
            this.hpIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.hpIndexLabel, "hpIndexLabel");
            this.hpIndexLabel.Name = "hpIndexLabel";
            // 
            // lpIndexLabel
            // 
            this.lpIndexLabel.IndexCoeff = 0.9;
            this.lpIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.lpIndexLabel, "lpIndexLabel");
            this.lpIndexLabel.Name = "lpIndexLabel";
            // 
            // tpIndexLabel
            // 
            this.tpIndexLabel.IndexCoeff = 0.9;
            this.tpIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.tpIndexLabel, "tpIndexLabel");
            this.tpIndexLabel.Name = "tpIndexLabel";
            // 
            // UsrCtrlPlate
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.TittleGroupBox);
            this.Name = "UsrCtrlPlate";
            this.VisibleChanged += new System.EventHandler(this.UsrCtrlPlateVisibleChanged);
            this.TittleGroupBox.ResumeLayout(false);
            this.TittleGroupBox.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
        
        #region Setting
        public void SetProperties(Button button)
        {
            button.Click += OnClick;
        }

        private void OnClick(object sender, EventArgs e)
        {
            DistCenterChanged(param.center);
        }

        public void SetLayout()
        {
            LayoutHelper.ApplyLayout(this.ThisExtension, this);
            this.DFM.AddUnitObject(hpEditBox, EnumUnits.Dimensions_ConnectionDim, 1);
            this.DFM.AddUnitObject(len2Item, EnumUnits.Dimensions_ConnectionDim, 1);
            this.DFM.AddUnitObject(len1Item, EnumUnits.Dimensions_ConnectionDim, 1);
            this.DFM.AddUnitObject(distItem, EnumUnits.Dimensions_ConnectionDim, 1);

            DFM.SetBaseMinValue(hpEditBox, true, 0.000000000001);
            DFM.SetBaseMinValue(len2Item, true, 0.000000000001);
            DFM.SetBaseMinValue(len1Item, true, 0.000000000001);
            DFM.SetBaseMinValue(distItem, true, 0.000000000001);

            MaterialComboBox.Items.Clear();
            MaterialComboBox.Items.AddRange(euroData.Global.availableMaterials);
        }

        bool loading = false;
        public void SetDialog()
        {
            loading = true;

            ref_data.FillComboBox(ref Conn2BeamComboBoxImage, euroData, param);

            DFM.SetDataBase(hpEditBox, param.height.val);
            DFM.SetDataBase(len2Item, param.length);
            DFM.SetDataBase(len1Item, param.thick);
            DFM.SetDataBase(distItem, param.dist);

            myCheckBox.Checked = param.oneSided;
            CentralCheckBox.Checked = param.center;
            MaterialComboBox.SelectedItem = param.materialName;
            
            Conn2BeamComboBoxImage.SelectedIndex = param.joint2beam == Data.FixType.LEFT ? 0 : 1;

            DistCenterChanged(param.center);

            loading = false;
        }

        public void SetData()
        {
            param.height.val = DFM.GetDataBase(hpEditBox);
            param.length = DFM.GetDataBase(len2Item);
            param.thick = DFM.GetDataBase(len1Item);
            param.dist = DFM.GetDataBase(distItem);

            param.oneSided = myCheckBox.Checked;
            param.center = CentralCheckBox.Checked;
            param.joint2beam = Conn2BeamComboBoxImage.SelectedIndex == 0 ? Data.FixType.LEFT : Data.FixType.RIGHT;
            param.materialName = MaterialComboBox.Text;
        }

        public void EnableControls(bool enable)
        {
            if (isLeft)
            {
                TittleGroupBox.Enabled = enable;
            }          
        }
        
        /// <summary>
        /// Nastavi EditBox pro vzdalenost horni nohy na zaklade zaskrtnuti checkboxu.
        /// </summary>
        /// <param name="centered">True, pokud je desky v centrum</param>
        private void DistCenterChanged(bool centered)
        {
            distItem.Enabled = !centered;
            if (centered)
            {
                param.dist = ((isLeft ? euroData.BeamLeft.Dimens.h : euroData.BeamRight.Dimens.h) - param.height.val) / 2;
                DFM.SetDataBase(distItem, param.dist);
            }
        }
        #endregion

        #region EventHandles

        private void MyCheckBoxCheckedChanged(object sender, EventArgs e)
        {
            if (loading)
                return;

            CheckBox box = sender as CheckBox;
            param.oneSided = box.Checked;
            ref_data.SetView();
        }

        private void Conn2BeamComboBoxImageSelectedIndexChanged(object sender, EventArgs e)
        {
            if (loading)
                return;

            ImageComboBox box = sender as ImageComboBox;
            param.joint2beam = box.SelectedIndex == 0 ?
                                Data.FixType.LEFT : Data.FixType.RIGHT;
            ref_data.SetView();
            ((RassExtensionInterface)this.ThisExtension).SetVisibleLayouts();
        }

        private void UsrCtrlPlateVisibleChanged(object sender, EventArgs e)
        {
            if (loading)
                return;

            if (isLeft && euroData.Selection.symmetrical)
                (this.Parent.Parent.Parent as UsrCtrlAngles).CopyRightToLeft();
            ref_data.SetView();
        }

        void CentralCheckBoxCheckedChanged(object sender, EventArgs e)
        {
            if (loading)
                return;

            CheckBox box = sender as CheckBox;
            param.center = box.Checked;
            DistCenterChanged(box.Checked);
        }

        void hpEditBoxLeave(object sender, System.EventArgs e)
        {
            if (loading)
                return;

            param.height.val = DFM.GetDataBase(hpEditBox);

            DistCenterChanged(param.center);
            ((RassExtensionInterface)ThisExtension).SetE1();
        }
        #endregion


    }
}
