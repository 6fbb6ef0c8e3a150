/*
 * A WinForms user control that shows and edits one bar of a tube truss connection: the section
 * dimensions h, bf, tf, tw and r, plus the bar length. Initialize must run first, because it
 * stores the extension, the shared tube data, the unit manager and the bar that every later method
 * reads. SetLayout registers the edit boxes for unit handling and, outside OnlyModel products,
 * embeds a Robot element control. SetDialog pushes bar values into the boxes, and SetData writes
 * them back into the same bar object. Every use of the Robot element control is guarded by the
 * same product-type check that decides whether it is created.
 */
using System;
using System.Windows.Forms;
using REX.Common;
using RobotOM;
namespace REX.DSteelConnTubeTruss.Resources.Dialogs
{
   public class UsrCtrlBar : REXExtensionControl
    {
     
        private System.ComponentModel.IContainer components;
        private Autodesk.REX.Controls.REXEditBox rEditBox;
        private Autodesk.REX.Controls.REXEditBox twEditBox;
        private Autodesk.REX.Controls.REXEditBox tfEditBox;
        private Autodesk.REX.Controls.REXEditBox bfEditBox;
        private Autodesk.REX.Controls.REXEditBox hEditBox;
        private REX.Common.Engine.Controls.REXIndexLabel hIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel bfIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel tfIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel twIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel rIndexLabel;
        private System.Windows.Forms.Panel BarPanel;
        /// <summary>
        /// Created only in SetLayout, and only when the product type is not OnlyModel; it stays
        /// null otherwise.
        /// </summary>
        public Common.Robot.Components.UserControlRobotElem m_CtrlRobotElem;
        private Autodesk.REX.Controls.REXEditBox LEditBox;
        private REX.Common.Engine.Controls.REXIndexLabel LIndexLabel;
        /// <summary>
        /// Shared tube data; this control reads only global.isFromStructure from it, to lock inputs
        /// taken from an existing structure.
        /// </summary>
        protected Data m_Data;
        /// <summary>
        /// The bar edited in place: SetDialog reads its section dimensions and Length, and SetData
        /// overwrites them.
        /// </summary>
        protected Data.BarParams m_Bar;
        /// <summary>
        /// Profile and joint info cached by the two-argument SetDialog, so the parameterless
        /// overload can reload them into the Robot control.
        /// </summary>
        protected RobotOM.RJointProfile m_Profile;
        protected RobotOM.RJointConnectionInfo m_JointInfo;
        protected REX.Common.REXDFM m_dfm;
        /// <summary>
        /// Sub-index of the bar: 0 selects the girder component type and hides the length row, and
        /// any other value selects purlin.
        /// </summary>
        protected short m_Index;
        /// <summary>
        /// Invoked at the end of every SetDialog refresh so the owning dialog can react to the new
        /// values.
        /// </summary>
        protected REX.Common.Robot.Components.SetDialogDelegate m_DlgDelegate;



        public UsrCtrlBar()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(UsrCtrlBar));
            this.rEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.twEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.tfEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.bfEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.hEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.hIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.bfIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.tfIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.twIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.BarPanel = new System.Windows.Forms.Panel();
            this.LEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.LIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.SuspendLayout();
            // 
            // rEditBox
            // 
            this.rEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.rEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.rEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.rEditBox.Complex = false;
            this.rEditBox.ComplexSeparator = ",";
            this.rEditBox.ComplexSpaceSeparator = false;
            this.rEditBox.ComplexUnitOnEnd = false;
            this.rEditBox.CorrectValue = "";
            this.rEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.OnlyDouble;
            resources.ApplyResources(this.rEditBox, "rEditBox");
            this.rEditBox.Epsilon = 0;
            this.rEditBox.InvalidCharacters = "";
            this.rEditBox.MaxTokens = 0;
            this.rEditBox.MinTokens = 0;
            this.rEditBox.Name = "rEditBox";
            this.rEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SHOWCOLORBACKGROUND;
            this.rEditBox.OriginalTextOnEnter = true;
            this.rEditBox.RangeMax = 0;
            this.rEditBox.RangeMin = 0;
            this.rEditBox.RememberCorrect = true;
            this.rEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLFRACTIONAL;
            this.rEditBox.RoundingIncrement = 1E-08;
            this.rEditBox.Separator = ".";
            // 
            // twEditBox
            // 
            this.twEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.twEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.twEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.twEditBox.Complex = false;
            this.twEditBox.ComplexSeparator = ",";
            this.twEditBox.ComplexSpaceSeparator = false;
            this.twEditBox.ComplexUnitOnEnd = false;
            this.twEditBox.CorrectValue = "";
            this.twEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.OnlyDouble;
            resources.ApplyResources(this.twEditBox, "twEditBox");
            this.twEditBox.Epsilon = 0;
            this.twEditBox.InvalidCharacters = "";
            this.twEditBox.MaxTokens = 0;
            this.twEditBox.MinTokens = 0;
            this.twEditBox.Name = "twEditBox";
            this.twEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SHOWCOLORBACKGROUND;
            this.twEditBox.OriginalTextOnEnter = true;
            this.twEditBox.RangeMax = 0;
            this.twEditBox.RangeMin = 0;
            this.twEditBox.RememberCorrect = true;
            this.twEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLFRACTIONAL;
            this.twEditBox.RoundingIncrement = 1E-08;
            this.twEditBox.Separator = ".";
            // 
            // tfEditBox
            // 
            this.tfEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.tfEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.tfEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.tfEditBox.Complex = false;
            this.tfEditBox.ComplexSeparator = ",";
            this.tfEditBox.ComplexSpaceSeparator = false;
            this.tfEditBox.ComplexUnitOnEnd = false;
            this.tfEditBox.CorrectValue = "";
            this.tfEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.OnlyDouble;
            resources.ApplyResources(this.tfEditBox, "tfEditBox");
            this.tfEditBox.Epsilon = 0;
            this.tfEditBox.InvalidCharacters = "";
            this.tfEditBox.MaxTokens = 0;
            this.tfEditBox.MinTokens = 0;
            this.tfEditBox.Name = "tfEditBox";
            this.tfEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SHOWCOLORBACKGROUND;
            this.tfEditBox.OriginalTextOnEnter = true;
            this.tfEditBox.RangeMax = 0;
            this.tfEditBox.RangeMin = 0;
            this.tfEditBox.RememberCorrect = true;
            this.tfEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLFRACTIONAL;
            this.tfEditBox.RoundingIncrement = 1E-08;
            this.tfEditBox.Separator = ".";
            // 
            // bfEditBox
            // 
            this.bfEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.bfEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.bfEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.bfEditBox.Complex = false;
            this.bfEditBox.ComplexSeparator = ",";
            this.bfEditBox.ComplexSpaceSeparator = false;
            this.bfEditBox.ComplexUnitOnEnd = false;
            this.bfEditBox.CorrectValue = "";
            this.bfEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.OnlyDouble;
            resources.ApplyResources(this.bfEditBox, "bfEditBox");
            this.bfEditBox.Epsilon = 0;
            this.bfEditBox.InvalidCharacters = "";
            this.bfEditBox.MaxTokens = 0;
            this.bfEditBox.MinTokens = 0;
            this.bfEditBox.Name = "bfEditBox";
            this.bfEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SHOWCOLORBACKGROUND;
            this.bfEditBox.OriginalTextOnEnter = true;
            this.bfEditBox.RangeMax = 0;
            this.bfEditBox.RangeMin = 0;
            this.bfEditBox.RememberCorrect = true;
            this.bfEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLFRACTIONAL;
            this.bfEditBox.RoundingIncrement = 1E-08;
            this.bfEditBox.Separator = ".";
            // 
            // hEditBox
            // 
            this.hEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.hEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.hEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.hEditBox.Complex = false;
            this.hEditBox.ComplexSeparator = ",";
            this.hEditBox.ComplexSpaceSeparator = false;
            this.hEditBox.ComplexUnitOnEnd = false;
            this.hEditBox.CorrectValue = "";
            this.hEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.OnlyDouble;
            resources.ApplyResources(this.hEditBox, "hEditBox");
            this.hEditBox.Epsilon = 0;
            this.hEditBox.InvalidCharacters = "";
            this.hEditBox.MaxTokens = 0;
            this.hEditBox.MinTokens = 0;
            this.hEditBox.Name = "hEditBox";
            this.hEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SHOWCOLORBACKGROUND;
            this.hEditBox.OriginalTextOnEnter = true;
            this.hEditBox.RangeMax = 0;
            this.hEditBox.RangeMin = 0;
            this.hEditBox.RememberCorrect = true;
            this.hEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLFRACTIONAL;
            this.hEditBox.RoundingIncrement = 1E-08;
            this.hEditBox.Separator = ".";
            // 
            // hIndexLabel
            // 
            this.hIndexLabel.IndexCoeff = 0.9;
            this.hIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.hIndexLabel, "hIndexLabel");
            this.hIndexLabel.Name = "hIndexLabel";
            // 
            // bfIndexLabel
            // 
            this.bfIndexLabel.IndexCoeff = 0.9;
            this.bfIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.bfIndexLabel, "bfIndexLabel");
            this.bfIndexLabel.Name = "bfIndexLabel";
            // 
            // tfIndexLabel
            // 
            this.tfIndexLabel.IndexCoeff = 0.9;
            this.tfIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.tfIndexLabel, "tfIndexLabel");
            this.tfIndexLabel.Name = "tfIndexLabel";
            // 
            // twIndexLabel
            // 
            this.twIndexLabel.IndexCoeff = 0.9;
            this.twIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.twIndexLabel, "twIndexLabel");
            this.twIndexLabel.Name = "twIndexLabel";
            // 
            // rIndexLabel
            // 
            this.rIndexLabel.IndexCoeff = 0.9;
            this.rIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.rIndexLabel, "rIndexLabel");
            this.rIndexLabel.Name = "rIndexLabel";
            // 
            // BarPanel
            // 
            resources.ApplyResources(this.BarPanel, "BarPanel");
            this.BarPanel.Name = "BarPanel";
            // 
            // LEditBox
            // 
            this.LEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.LEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.LEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.LEditBox.Complex = false;
            this.LEditBox.ComplexSeparator = ",";
            this.LEditBox.ComplexSpaceSeparator = false;
            this.LEditBox.ComplexUnitOnEnd = false;
            this.LEditBox.CorrectValue = "";
            this.LEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.OnlyDouble;
            this.LEditBox.Epsilon = 0;
            this.LEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.LEditBox, "LEditBox");
            this.LEditBox.MaxTokens = 0;
            this.LEditBox.MinTokens = 0;
            this.LEditBox.Name = "LEditBox";
            this.LEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SHOWCOLORBACKGROUND;
            this.LEditBox.OriginalTextOnEnter = true;
            this.LEditBox.RangeMax = 0;
            this.LEditBox.RangeMin = 0;
            this.LEditBox.RememberCorrect = true;
            this.LEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.ALLFRACTIONAL;
            this.LEditBox.RoundingIncrement = 1E-08;
            this.LEditBox.Separator = ".";
            // 
            // LIndexLabel
            // 
            resources.ApplyResources(this.LIndexLabel, "LIndexLabel");
            this.LIndexLabel.IndexCoeff = 0.9;
            this.LIndexLabel.LeftAlign = false;
            this.LIndexLabel.Name = "LIndexLabel";
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.LIndexLabel);
            this.Controls.Add(this.LEditBox);
            this.Controls.Add(this.BarPanel);
            this.Controls.Add(this.rIndexLabel);
            this.Controls.Add(this.twIndexLabel);
            this.Controls.Add(this.tfIndexLabel);
            this.Controls.Add(this.bfIndexLabel);
            this.Controls.Add(this.hIndexLabel);
            this.Controls.Add(this.rEditBox);
            this.Controls.Add(this.twEditBox);
            this.Controls.Add(this.tfEditBox);
            this.Controls.Add(this.bfEditBox);
            this.Controls.Add(this.hEditBox);
            this.Name = "UsrCtrlBar";
            this.ResumeLayout(false);
            this.PerformLayout();

        }

     
        #endregion

        /// <summary>
        /// Casts Ext to TubeTrussExtension twice, so any other extension type throws
        /// InvalidCastException. No control is touched here, which lets the owner call it before
        /// SetLayout.
        /// </summary>
        public void Initialize(short subIndex, REXExtension Ext, Data.BarParams bar, REX.Common.Robot.Components.SetDialogDelegate dlgDelegate)
        {
            this.ThisExtension = Ext;
            this.m_Data = ((SteelConnExtension.TubeTrussExtension)Ext).GetTubeData();
            this.m_dfm = ((SteelConnExtension.TubeTrussExtension)this.ThisExtension).DFM;
            this.m_Index = subIndex;
            this.m_Bar = bar;
            this.m_DlgDelegate = dlgDelegate;
        }

        /// <summary>
        /// Registers all six edit boxes under the connection-dimension unit type with m_dfm, so
        /// SetDialog and SetData convert between displayed units and stored base values.
        /// </summary>
        public virtual void SetLayout()
        {
            DialogLayoutHelper.Instance.ApplyLayout(this.ThisExtension, this);
            REX.Common.REXUnits.EnumUnits itemType = REX.Common.REXUnits.EnumUnits.Dimensions_ConnectionDim;

            this.m_dfm.AddUnitObject(this.hEditBox, itemType, 1);
            this.m_dfm.AddUnitObject(this.bfEditBox, itemType, 1);
            this.m_dfm.AddUnitObject(this.tfEditBox, itemType, 1);
            this.m_dfm.AddUnitObject(this.twEditBox, itemType, 1);
            this.m_dfm.AddUnitObject(this.rEditBox, itemType, 1);
            this.m_dfm.AddUnitObject(this.LEditBox, itemType, 1);

            if (!(Autodesk.REX.Common.REXInterfaceType.OnlyModel == this.ThisExtension.ThisApplication.Context2.Product.Type))
            {
                // Index 0 gives a girder component and any other index gives a purlin.
                m_CtrlRobotElem = new Common.Robot.Components.UserControlRobotElem(this.ThisExtension, (this.m_Index == 0?RobotOM.IRJointComponentType.I_JCT_GIRDER :RobotOM.IRJointComponentType.I_JCT_PURLIN));
                this.BarPanel.Controls.Add(this.m_CtrlRobotElem);
            }

            if (!(Autodesk.REX.Common.REXInterfaceType.OnlyModel == this.ThisExtension.ThisApplication.Context2.Product.Type))
            {
                // The callback is built from the SetDialog overload that matches the delegate,
                // which is parameterless because m_DlgDelegate is invoked with no arguments. A
                // section change therefore re-displays m_Bar with the cached profile.
                this.m_CtrlRobotElem.SetSection(this.m_Bar.section, new REX.Common.Robot.Components.SetDialogDelegate(this.SetDialog));
            }

            // Label text embeds the index; for example, m_Index 2 gives "t{f2} =".
            this.hIndexLabel.Text = "h{" + this.m_Index.ToString() + "} =";
            this.tfIndexLabel.Text = "t{f" + this.m_Index.ToString() + "} =";
            this.bfIndexLabel.Text = "b{f" + this.m_Index.ToString() + "} =";
            this.twIndexLabel.Text = "t{w" + this.m_Index.ToString() + "} =";
            this.rIndexLabel.Text = "r{" + this.m_Index.ToString() + "} =";
            this.LIndexLabel.Text = "L{" + this.m_Index.ToString() + "} =";

            // For index 0 the length row is hidden, but SetData still reads LEditBox into
            // m_Bar.Length.
            if (m_Index == 0)
            {
                LIndexLabel.Visible = false;
                LEditBox.Visible = false;
            }
        }

        /// <summary>
        /// Caches both objects before refreshing, so later parameterless refreshes reuse this
        /// profile.
        /// </summary>
        public virtual void SetDialog(RJointConnectionInfo jointInfo, RJointProfile profile)
        {
            this.m_JointInfo = jointInfo;
            this.m_Profile = profile;
            this.SetDialog();
        }

        public void SetDialog()
        {
            if (!(Autodesk.REX.Common.REXInterfaceType.OnlyModel == this.ThisExtension.ThisApplication.Context2.Product.Type))
            {
                // The Robot control is made read-only when the data comes from an existing
                // structure.
                this.m_CtrlRobotElem.LoadProfile(this.m_Profile, this.m_JointInfo);
                this.m_CtrlRobotElem.Enabled = !this.m_Data.global.isFromStructure;
            }
  
            // Values go in as base units; m_dfm formats them in the unit registered in SetLayout.
            this.m_dfm.SetDataBase(this.hEditBox, this.m_Bar.section.Dimens.h);
            this.m_dfm.SetDataBase(this.bfEditBox, this.m_Bar.section.Dimens.bf);
            this.m_dfm.SetDataBase(this.tfEditBox, this.m_Bar.section.Dimens.tf);
            this.m_dfm.SetDataBase(this.twEditBox, this.m_Bar.section.Dimens.tw);
            this.m_dfm.SetDataBase(this.rEditBox, this.m_Bar.section.Dimens.r);
            this.m_dfm.SetDataBase(this.LEditBox, this.m_Bar.Length);

            // Called last, so the owner sees boxes that already hold the new values.
            this.m_DlgDelegate();
        }

        public virtual void SetData()
        {
           
            if (!(Autodesk.REX.Common.REXInterfaceType.OnlyModel == this.ThisExtension.ThisApplication.Context2.Product.Type))
            {
                // The Robot control commits its own data before the dimensions are read back.
                this.m_CtrlRobotElem.SetData();
            }
         
            // Each read returns a base-unit value and overwrites the matching field of the shared
            // bar, so this is the only point where edits reach the data.
            this.m_Bar.section.Dimens.h = this.m_dfm.GetDataBase(this.hEditBox);
            this.m_Bar.section.Dimens.bf = this.m_dfm.GetDataBase(this.bfEditBox);
            this.m_Bar.section.Dimens.tf = this.m_dfm.GetDataBase(this.tfEditBox);
            this.m_Bar.section.Dimens.tw = this.m_dfm.GetDataBase(this.twEditBox);
            this.m_Bar.section.Dimens.r = this.m_dfm.GetDataBase(this.rEditBox);
            this.m_Bar.Length = this.m_dfm.GetDataBase(this.LEditBox);
        }

        /// <summary>
        /// Labels, the panel and the Robot control follow Value directly. For the edit boxes only
        /// OnDisableAction is switched: disabled boxes show a coloured background while enabled and
        /// are hidden once disabled.
        /// </summary>
        public virtual void SetEnabled(bool Value)
        {
            this.hIndexLabel.Enabled = Value;
            this.bfIndexLabel.Enabled = Value;
            this.tfIndexLabel.Enabled = Value;
            this.twIndexLabel.Enabled = Value;
            this.rIndexLabel.Enabled = Value;
            this.LIndexLabel.Enabled = Value;
            this.BarPanel.Enabled = Value;
            if (!(Autodesk.REX.Common.REXInterfaceType.OnlyModel == this.ThisExtension.ThisApplication.Context2.Product.Type))
                this.m_CtrlRobotElem.Enable(Value);
            if (Value)
            {
                this.hEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SHOWCOLORBACKGROUND;
                this.bfEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SHOWCOLORBACKGROUND;
                this.tfEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SHOWCOLORBACKGROUND;
                this.twEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SHOWCOLORBACKGROUND;
                this.rEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SHOWCOLORBACKGROUND;
                this.LEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.SHOWCOLORBACKGROUND;
                // Length stays locked when the data comes from an existing structure, even while
                // the rest of the control is enabled.
                LEditBox.Enabled = !m_Data.global.isFromStructure;
            }
            else
            {
                this.hEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.HIDECONTROL;
                this.bfEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.HIDECONTROL;
                this.tfEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.HIDECONTROL;
                this.twEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.HIDECONTROL;
                this.rEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.HIDECONTROL;
                this.LEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.HIDECONTROL;
                LEditBox.Enabled = false;
            }

        }

        /// <summary>
        /// Toggles only the embedded Robot control; in OnlyModel products nothing changes.
        /// </summary>
        public void ShowInfoControlSection(bool isShow)
        {

            if (!(Autodesk.REX.Common.REXInterfaceType.OnlyModel == this.ThisExtension.ThisApplication.Context2.Product.Type))
                this.m_CtrlRobotElem.Enable(isShow);
      
        }


        /// <summary>
        /// Returns true only when the section's shape code equals one of the two listed values.
        /// </summary>
        public bool isTubeProfile()
        {
            return m_Bar.section.shapeType == 36 ||
                m_Bar.section.shapeType == 93;
        }

    }

}
