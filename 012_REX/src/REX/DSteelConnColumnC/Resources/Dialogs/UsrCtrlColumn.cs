/*
 * A Windows Forms panel for a steel column connection that edits the column length and three
 * concrete coefficients, and hosts child controls for dimensions, the column profile and, outside
 * the CONNECTION_NOSD product, a joint name control. The extension constructor registers the edit
 * boxes with the DFM unit manager and sets their minimums. SetLayout and SetDialog load the shared
 * ConnectionData into ud, and SetDialog copies it into the controls through DFM, then sets which
 * concrete inputs are enabled and picks the picture. SetData writes the control values back into
 * that same ud object, so SetLayout or SetDialog must run first.
 */
#region References

using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using REX.Common;
using REX.Common.Engine.Controls;
using REX.Common.Robot.Components;
using SteelColumnConnections;
using Control = System.Windows.Forms.Control;

#endregion

// namespace

namespace REX.DSteelConnColumnC.Resources.Dialogs
{
    /// <summary>
    /// User dialog control class
    /// </summary>
    public class UsrCtrlColumn : REXExtensionControl
    {
        #region Class members

        /// <summary>
        /// Designer container, released in Dispose only when it is not null.
        /// </summary>
        private IContainer components = null;                  // required by designer
        public UsrCtrlDimensions Dimensions;                   // control for the user dimensions column 

        /// <summary>
        /// Definition of components of the dialog
        /// </summary>
        public REXPictureBox pictureBox;                    /// Picture
        public GroupBox ColumnGroupBox;                     /// Main group box 
        public REXIndexLabel lcIndexLabel;                  /// Index letter
        public REXEditBox lcEditBox;                        /// Length
        public Label DepthLabel;                            /// Label

        public Panel panel;                                /// Column center
        public UserControlRobotElemWithLabels m_ControlMainProfile;
        private GroupBox gbConcreteSteelPar;
        private REXIndexLabel nIndexLabel;
        private Label label4;
        private Label label3;
        private Label label2;
        private REXEditBox nEditBox;
        private REXEditBox CementAmountEditBox;
        private REXEditBox ClassEditBox;
        private Panel JointNoNamePanel;
        public UserControlJointNoName m_UsrCtrlRobotJointNoName;
        // all data of the extension are in the following variable:
        ConnectionModel.ConnectionData ud;
        /// <summary>
        /// Unit and format manager taken from the extension in the extension constructor; the
        /// designer constructor leaves it null.
        /// </summary>
        REXDFM dfm;
        #endregion

        #region User controls methods

        #region Public methods

        // ---------------------------------------------------------
        /// <summary>
        /// Constructor for standard dialog
        /// </summary>
        public UsrCtrlColumn(REXExtension Ext) : base(Ext)
        {
            // Unit used to display and convert the column length box.
            REXUnits.EnumUnits lcUnit = REXUnits.EnumUnits.Dimensions_ConnectionDim;
            dfm = ((SteelConnectionExtension)ThisExtension).DFM;
            InitializeComponent();
            Dimensions.SetParameters(ThisExtension);

            // The joint name control is created only when the product is not CONNECTION_NOSD;
            // SetLayout, SetDialog and SetData repeat this check before using it, since otherwise
            // it stays null.
            if (Autodesk.REX.Common.REXInterfaceType.CONNECTION_NOSD != ThisExtension.ThisApplication.Context2.Product.Type)
            {
                m_UsrCtrlRobotJointNoName = new UserControlJointNoName(ThisExtension);
                JointNoNamePanel.Controls.Add(m_UsrCtrlRobotJointNoName);
            }
            // Registering each box lets SetDataBase and GetDataBase convert between base values
            // and displayed units; the length uses the connection dimension unit, while the three
            // concrete boxes use a plain coefficient unit.
            dfm.AddUnitObject(lcEditBox, lcUnit, 1);
            dfm.AddUnitObject(ClassEditBox, REXUnits.EnumUnits.Other_Coefficient, 1);
            dfm.AddUnitObject(CementAmountEditBox, REXUnits.EnumUnits.Other_Coefficient, 1);
            dfm.AddUnitObject(nEditBox, REXUnits.EnumUnits.Other_Coefficient, 1);

            // Each box gets a base minimum of 1e-12, so zero and negative values fall below the
            // allowed range.
            dfm.SetBaseMinValue(lcEditBox, true, 1e-12);
            dfm.SetBaseMinValue(ClassEditBox, true, 1e-12);
            dfm.SetBaseMinValue(CementAmountEditBox, true, 1e-12);
            dfm.SetBaseMinValue(nEditBox, true, 1e-12);

            // The profile control is created for the column component type and added to the panel.
            // It is then resized to 400 by 75, and its section button and material combo are
            // placed at x 120, on rows 0 and 25.
            m_ControlMainProfile = new UserControlRobotElemWithLabels(ThisExtension, RobotOM.IRJointComponentType.I_JCT_COLUMN);
            panel.Controls.Add(m_ControlMainProfile);
            m_ControlMainProfile.usrCtrlProfileLabels.Size = new Size(400, 75);
            m_ControlMainProfile.Size = new Size(400, 75);
            m_ControlMainProfile.usrCtrlProfileLabels.sectionButton.Location = new Point(120, 0);
            m_ControlMainProfile.usrCtrlProfileLabels.materialCombo.Location = new Point(120, 25);
        }
        // ---------------------------------------------------------

        // ---------------------------------------------------------
        /// <summary>
        /// Constructor for designer
        /// </summary>
        public UsrCtrlColumn()
        {
            // Designer-only path: with no extension, there is no DFM, profile control or joint
            // name control, so the data methods cannot be used on this instance.
            InitializeComponent();
        }
        // ---------------------------------------------------------

        // ---------------------------------------------------------  
        /// <summary>
        /// Clean up any resources being used
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        // ---------------------------------------------------------       
        #endregion

        #region Public functional methods

        #region SetLayout
        // ---------------------------------------------------------
        /// <summary>
        /// Adjust the size of the dialog according to the loaded components
        /// </summary>
        public void SetLayout()
        {
            // Layout is applied first, and ud is loaded here so that later calls have data even
            // before SetDialog runs.
            LayoutHelper.Instance.ApplyLayout((SteelConnectionExtension)ThisExtension, this);
            ud = ((SteelConnectionExtension)ThisExtension).GetConnectionData();

            if (Autodesk.REX.Common.REXInterfaceType.CONNECTION_NOSD != ThisExtension.ThisApplication.Context2.Product.Type)
            {
                // SetDialog is passed as the callback delegate when the current section is bound,
                // so the profile control can refresh this whole dialog.
                m_ControlMainProfile.BindSection(ud.Section, new SetDialogDelegate(SetDialog));
                Dimensions.SetLayout();
                m_UsrCtrlRobotJointNoName.SetLayout();
            }
        }
        #endregion

        #region SetDialog
        // ---------------------------------------------------------
        /// <summary>
        /// The method passes the data from data storage to the dialog
        /// </summary>
        public void SetDialog()
        {
            // Data is re-read on every call, so the controls always reflect current storage rather
            // than an earlier copy.
            ud = ((SteelConnectionExtension)ThisExtension).GetConnectionData();

            if (Autodesk.REX.Common.REXInterfaceType.CONNECTION_NOSD != ThisExtension.ThisApplication.Context2.Product.Type)
            {
                // The profile and connection info both come from the extension's joint data.
                m_ControlMainProfile.SetJointProfile(((SteelConnectionExtension)ThisExtension).GetJointData().GetProfile(), ((SteelConnectionExtension)ThisExtension).GetJointData().GetConnectionInfo());
                m_UsrCtrlRobotJointNoName.SetDialog();
            }
            
            // Values are given in base units; DFM converts them to the registered display unit.
            dfm.SetDataBase(lcEditBox, ud.Column.Length);            /// Length
            
            dfm.SetDataBase(ClassEditBox, ud.Concrete.ConcreteClass);        /// Concrete class
            dfm.SetDataBase(CementAmountEditBox, ud.Concrete.CementAmount);        /// Cement amount
            dfm.SetDataBase(nEditBox, ud.Concrete.SteelConcreteRatio);        /// Steel to concrete coefficient
            
            // UpdateEnabledStates and SetProperPicture both depend on ud.Connection.Kind, so they
            // run after ud has been refreshed above.
            Dimensions.SetDialog();
            UpdateEnabledStates();
            SetProperPicture();
        }
        #endregion

        #region SetData
        // ---------------------------------------------------------
        /// <summary>
        /// The method updates the extension's data according to the dialog's components content
        /// </summary>
        public void SetData()
        {
            // This local variable hides the field, but it reads the same DFM from the extension as
            // the constructor does.
            REXDFM dfm = ((SteelConnectionExtension)ThisExtension).DFM;

            if (Autodesk.REX.Common.REXInterfaceType.CONNECTION_NOSD != ThisExtension.ThisApplication.Context2.Product.Type)
            {
                m_ControlMainProfile.SetData();
                m_UsrCtrlRobotJointNoName.SetData();
            }

            // GetDataBase returns the box value converted back to base units, so ud keeps base
            // values regardless of the display unit.
            ud.Column.Length = dfm.GetDataBase(lcEditBox);           /// Length

            ud.Concrete.ConcreteClass = dfm.GetDataBase(ClassEditBox);       /// Concrete class
            ud.Concrete.CementAmount = dfm.GetDataBase(CementAmountEditBox);       /// Cement amount
            ud.Concrete.SteelConcreteRatio = dfm.GetDataBase(nEditBox);       /// Steel to concrete coefficient
            
            // Dimensions writes its own fields after this control's values are stored.
            Dimensions.SetData();
        }
        #endregion

        #endregion

        #region Private methods
        #region InitializeComponent
        // ---------------------------------------------------------
        /// <summary>
        /// Initial setting of controls
        /// </summary>
        void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(UsrCtrlColumn));
            this.Dimensions = new REX.DSteelConnColumnC.Resources.Dialogs.UsrCtrlDimensions();
            this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
            this.ColumnGroupBox = new System.Windows.Forms.GroupBox();
            this.panel = new System.Windows.Forms.Panel();
            this.lcIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.lcEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.DepthLabel = new System.Windows.Forms.Label();
            this.gbConcreteSteelPar = new System.Windows.Forms.GroupBox();
            this.nIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.nEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.CementAmountEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.ClassEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.JointNoNamePanel = new System.Windows.Forms.Panel();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.ColumnGroupBox.SuspendLayout();
            this.gbConcreteSteelPar.SuspendLayout();
            this.SuspendLayout();
            // 
            // Dimensions
            // 
            resources.ApplyResources(this.Dimensions, "Dimensions");
            this.Dimensions.Name = "Dimensions";
            this.Dimensions.ThisExtension = null;
            // 
            // pictureBox
            // 
            this.pictureBox.BackColor = System.Drawing.Color.White;
            this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBox.Image = global::REX.DSteelConnColumnC.Properties.Resources.ColumnFootRectBitmap();
            resources.ApplyResources(this.pictureBox, "pictureBox");
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.TabStop = false;
            // 
            // ColumnGroupBox
            // 
            this.ColumnGroupBox.Controls.Add(this.panel);
            this.ColumnGroupBox.Controls.Add(this.Dimensions);
            this.ColumnGroupBox.Controls.Add(this.lcIndexLabel);
            this.ColumnGroupBox.Controls.Add(this.lcEditBox);
            this.ColumnGroupBox.Controls.Add(this.DepthLabel);
            this.ColumnGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.ColumnGroupBox, "ColumnGroupBox");
            this.ColumnGroupBox.Name = "ColumnGroupBox";
            this.ColumnGroupBox.TabStop = false;
            // 
            // panel
            // 
            resources.ApplyResources(this.panel, "panel");
            this.panel.Name = "panel";
            this.panel.TabStop = true;
            // 
            // lcIndexLabel
            // 
            this.lcIndexLabel.IndexCoeff = 0.9D;
            this.lcIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.lcIndexLabel, "lcIndexLabel");
            this.lcIndexLabel.Name = "lcIndexLabel";
            // 
            // lcEditBox
            // 
            this.lcEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.lcEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.lcEditBox.Complex = false;
            this.lcEditBox.ComplexSpaceSeparator = false;
            this.lcEditBox.ComplexUnitOnEnd = false;
            this.lcEditBox.CorrectValue = "";
            this.lcEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Double_c;
            this.lcEditBox.Epsilon = 0D;
            this.lcEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.lcEditBox, "lcEditBox");
            this.lcEditBox.MaxTokens = 0;
            this.lcEditBox.MinTokens = 0;
            this.lcEditBox.Name = "lcEditBox";
            this.lcEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Text_Empty;
            this.lcEditBox.OriginalTextOnEnter = true;
            this.lcEditBox.RangeMax = 0D;
            this.lcEditBox.RangeMin = 0D;
            this.lcEditBox.RememberCorrect = true;
            this.lcEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Fract_0;
            this.lcEditBox.RoundingIncrement = 1E-08D;
            this.lcEditBox.Separator = ".";
            // 
            // DepthLabel
            // 
            resources.ApplyResources(this.DepthLabel, "DepthLabel");
            this.DepthLabel.Name = "DepthLabel";
            // 
            // gbConcreteSteelPar
            // 
            this.gbConcreteSteelPar.Controls.Add(this.nIndexLabel);
            this.gbConcreteSteelPar.Controls.Add(this.label4);
            this.gbConcreteSteelPar.Controls.Add(this.label3);
            this.gbConcreteSteelPar.Controls.Add(this.label2);
            this.gbConcreteSteelPar.Controls.Add(this.nEditBox);
            this.gbConcreteSteelPar.Controls.Add(this.CementAmountEditBox);
            this.gbConcreteSteelPar.Controls.Add(this.ClassEditBox);
            this.gbConcreteSteelPar.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.gbConcreteSteelPar, "ConcreteParametersGroupBox");
            this.gbConcreteSteelPar.Name = "ConcreteParametersGroupBox";
            this.gbConcreteSteelPar.TabStop = false;
            // 
            // nIndexLabel
            // 
            this.nIndexLabel.IndexCoeff = 0.9D;
            this.nIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.nIndexLabel, "nIndexLabel");
            this.nIndexLabel.Name = "nIndexLabel";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "SteelConcreteCoeffLabel");
            this.label4.Name = "SteelConcreteCoeffLabel";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "CementAmountLabel");
            this.label3.Name = "CementAmountLabel";
            // 
            // label2
            // 
            resources.ApplyResources(this.label2, "ClassLabel");
            this.label2.Name = "ClassLabel";
            // 
            // nEditBox
            // 
            this.nEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.nEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.nEditBox.Complex = false;
            this.nEditBox.ComplexSpaceSeparator = false;
            this.nEditBox.ComplexUnitOnEnd = false;
            this.nEditBox.CorrectValue = "";
            this.nEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Double_c;
            this.nEditBox.Epsilon = 0D;
            this.nEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.nEditBox, "nEditBox");
            this.nEditBox.MaxTokens = 0;
            this.nEditBox.MinTokens = 0;
            this.nEditBox.Name = "nEditBox";
            this.nEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Text_Empty;
            this.nEditBox.OriginalTextOnEnter = true;
            this.nEditBox.RangeMax = 0D;
            this.nEditBox.RangeMin = 0D;
            this.nEditBox.RememberCorrect = true;
            this.nEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Fract_0;
            this.nEditBox.RoundingIncrement = 1E-08D;
            this.nEditBox.Separator = ".";
            // 
            // CementAmountEditBox
            // 
            this.CementAmountEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.CementAmountEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.CementAmountEditBox.Complex = false;
            this.CementAmountEditBox.ComplexSpaceSeparator = false;
            this.CementAmountEditBox.ComplexUnitOnEnd = false;
            this.CementAmountEditBox.CorrectValue = "";
            this.CementAmountEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Double_c;
            this.CementAmountEditBox.Epsilon = 0D;
            this.CementAmountEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.CementAmountEditBox, "CementAmountEditBox");
            this.CementAmountEditBox.MaxTokens = 0;
            this.CementAmountEditBox.MinTokens = 0;
            this.CementAmountEditBox.Name = "CementAmountEditBox";
            this.CementAmountEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Text_Empty;
            this.CementAmountEditBox.OriginalTextOnEnter = true;
            this.CementAmountEditBox.RangeMax = 0D;
            this.CementAmountEditBox.RangeMin = 0D;
            this.CementAmountEditBox.RememberCorrect = true;
            this.CementAmountEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Fract_0;
            this.CementAmountEditBox.RoundingIncrement = 1E-08D;
            this.CementAmountEditBox.Separator = ".";
            // 
            // ClassEditBox
            // 
            this.ClassEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.ClassEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.ClassEditBox.Complex = false;
            this.ClassEditBox.ComplexSpaceSeparator = false;
            this.ClassEditBox.ComplexUnitOnEnd = false;
            this.ClassEditBox.CorrectValue = "";
            this.ClassEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.Double_c;
            this.ClassEditBox.Epsilon = 0D;
            this.ClassEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.ClassEditBox, "ClassEditBox");
            this.ClassEditBox.MaxTokens = 0;
            this.ClassEditBox.MinTokens = 0;
            this.ClassEditBox.Name = "ClassEditBox";
            this.ClassEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Text_Empty;
            this.ClassEditBox.OriginalTextOnEnter = true;
            this.ClassEditBox.RangeMax = 0D;
            this.ClassEditBox.RangeMin = 0D;
            this.ClassEditBox.RememberCorrect = true;
            this.ClassEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Fract_0;
            this.ClassEditBox.RoundingIncrement = 1E-08D;
            this.ClassEditBox.Separator = ".";
            // 
            // JointNoNamePanel
            // 
            resources.ApplyResources(this.JointNoNamePanel, "JointNoNamePanel");
            this.JointNoNamePanel.Name = "JointNoNamePanel";
            // 
            // UsrCtrlColumn
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.JointNoNamePanel);
            this.Controls.Add(this.gbConcreteSteelPar);
            this.Controls.Add(this.ColumnGroupBox);
            this.Controls.Add(this.pictureBox);
            this.Name = "UsrCtrlColumn";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.ColumnGroupBox.ResumeLayout(false);
            this.ColumnGroupBox.PerformLayout();
            this.gbConcreteSteelPar.ResumeLayout(false);
            this.gbConcreteSteelPar.PerformLayout();
            this.ResumeLayout(false);

        }
        #endregion

        #region Public SetProperPicture
        /// <summary>
        /// Shows the picture matching the connection kind and foot type
        /// </summary>       
        public void SetProperPicture()
        {
            // Example: kind BasePlate with foot type Stepped shows the stepped bitmap, and Welded
            // shows the sloped bitmap. Any other kind or foot type leaves the current image
            // unchanged.
            if (ud.Connection.Kind == ConnectionModel.ConnectionData.ConnectionKind.ColumnOnly)
                pictureBox.Image = global::REX.DSteelConnColumnC.Properties.Resources.ColumnBitmap();
            else if (ud.Connection.Kind == ConnectionModel.ConnectionData.ConnectionKind.BasePlate)
            {
                switch (ud.Foot.Type)
                {
                    case ConnectionModel.ConnectionData.FootTypes.FootType.None: pictureBox.Image = global::REX.DSteelConnColumnC.Properties.Resources.ColumnFootRectBitmap(); break;
                    case ConnectionModel.ConnectionData.FootTypes.FootType.Stepped: pictureBox.Image = global::REX.DSteelConnColumnC.Properties.Resources.ColumnFootSteppedBitmap(); break;
                    case ConnectionModel.ConnectionData.FootTypes.FootType.Welded: pictureBox.Image = global::REX.DSteelConnColumnC.Properties.Resources.ColumnFootSlopedBitmap(); break;
                    default: break;
                }
            }
        }
        #endregion

        #region UpdateEnabledStates
        // ---------------------------------------------------------
        /// <summary>
        /// Method for controlling the status of controls
        /// </summary>
        internal void UpdateEnabledStates()
        {
            // Concrete inputs apply only to a base plate bearing on a concrete foundation; any other
            // connection kind, including a bare column, disables them.
            bool bEnableOther = (ud.Connection.Kind == ConnectionModel.ConnectionData.ConnectionKind.BasePlate) ? true : false;

            // A disabled box gets Text_Default as its disable action, and enabling it again
            // restores Text_Empty, the value set in InitializeComponent; the same pattern is used
            // for all three boxes.
            ClassEditBox.Enabled = bEnableOther;
            if (bEnableOther == false)
                ClassEditBox.OnDisableAction = EOnDisable.Text_Default;
            else
                ClassEditBox.OnDisableAction = EOnDisable.Text_Empty;

            CementAmountEditBox.Enabled = bEnableOther;
            if (bEnableOther == false)
                CementAmountEditBox.OnDisableAction = EOnDisable.Text_Default;
            else
                CementAmountEditBox.OnDisableAction = EOnDisable.Text_Empty;

            nEditBox.Enabled = bEnableOther;
            if (bEnableOther == false)
                nEditBox.OnDisableAction = EOnDisable.Text_Default;
            else
                nEditBox.OnDisableAction = EOnDisable.Text_Empty;

            // The captions and the index label follow their boxes, so the whole concrete group
            // appears enabled or disabled together.
            label2.Enabled = bEnableOther;
            label3.Enabled = bEnableOther;
            label4.Enabled = bEnableOther;
            nIndexLabel.Enabled = bEnableOther;
        }
        // ---------------------------------------------------------
        #endregion
        #endregion
        #endregion
    }
}
