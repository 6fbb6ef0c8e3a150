/*
 * A WinForms tab control edits one connector's bolt and weld parameters, which are held in a
 * shared Data.ConnectorParams object. The host calls SetParameters first to hand over the
 * extension, the connector and the Data. It then calls SetLayout to fill the class and diameter
 * combos and register units with the extension's DFM. SetDialog copies connector values into the
 * controls and SetData copies them back, while SetProperControls enables the bolt group or the
 * weld group for the chosen connection type and code. While noUserAction or updatingCombos is set,
 * the event handlers ignore the change events raised by programmatic updates.
 */
namespace REX.DSteelConnGussComponents
{
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;

    using REX.Common.Engine.Controls;
    using REX.Common;
    using Autodesk.REX.Controls;

    using REX.DSteelConnGuss;
    using Autodesk.REX.Controls.Common;

    /// <summary>
    /// Connector Quantity and Spacing tab UC
    /// </summary>
    public class UsrCtrlConnectors : REXExtensionControl
    {

        /// <summary>
        /// Shared Data whose globalParams supply the bolt class, name and dimension vectors and the
        /// design code.
        /// </summary>
        Data data;
        /// <summary>
        /// The extension's DFM, through which every edit box is given a unit kind and is read or
        /// written as a base value.
        /// </summary>
        REXDFM rexDFM;
        /// <summary>
        /// The connector being edited; the handlers change this object directly as the user edits.
        /// </summary>
        Data.ConnectorParams connector;
        /// <summary>
        /// Set during SetDialog so that the change events raised by filling the controls are
        /// ignored and do not write back into the connector.
        /// </summary>
        bool noUserAction;
        /// <summary>
        /// Set while SetProperControls blanks or restores the combo selections, so the combo
        /// handlers do not overwrite the connector's class or diameter with those values.
        /// </summary>
        bool updatingCombos;

        static UsrCtrlConnectors()
        {
        }


        // *****************************************************************************
        // Contructor
        // *****************************************************************************
        /// <summary>
        /// Main constructor (only main one since this is extension)
        /// Initializes 
        /// </summary>
        public UsrCtrlConnectors()
        {
            InitializeComponent();
        }

        /// <summary>
        /// Setting Ext object as well as connector and data objects for easier handling 
        /// </summary>
        /// <param name="Ext"></param>
        /// <param name="connector"></param>
        /// <param name="data"></param>
        public void SetParameters(REXExtension Ext, Data.ConnectorParams connector, Data data)
        {
            // SetParameters must run before SetLayout, since the later methods read data,
            // connector and rexDFM without null checks.
            this.data = data;
            this.connector = connector;

            this.ThisExtension = Ext;
            this.rexDFM = ThisExtension.DFM;
        }

        /// <summary>
        /// Setting defaults - should be filled with init data
        /// </summary>
        public void SetLayout()
        {
            // empty combo box
            classCombo.Items.Clear();
            diameterCombo.Items.Clear();

            // Combo positions double as indices into the vectors: a class index selects from
            // boltsClassVector and a diameter index from boltsDimensionsVector, so the name vector
            // must list diameters in the same order as the dimension vector.
            classCombo.Items.AddRange(data.globalParams.boltsClassVector);
            diameterCombo.Items.AddRange(data.globalParams.boltsDimensionNamesVector);

            // DFM initialization - mainly units are defined

            // bolts
            rexDFM.AddUnitObject(nbEditBox, REXUnits.EnumUnits.Other_Number, 1);
            rexDFM.AddUnitObject(e1EditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            rexDFM.AddUnitObject(aEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            rexDFM.AddUnitObject(bEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            rexDFM.AddUnitObject(SpacingEditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            rexDFM.AddUnitObject(e2EditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            rexDFM.AddUnitObject(l1EditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);
            rexDFM.AddUnitObject(l2EditBox, REXUnits.EnumUnits.Dimensions_ConnectionDim, 1);

            // The bolt count is held between 1 and 1000.
            rexDFM.SetBaseMinValue(nbEditBox, true, 1);
            rexDFM.SetBaseMaxValue(nbEditBox, true, 1000);
        }

        /// <summary>
        /// Setting control values from data and properties
        /// </summary>
        public void SetDialog()
        {
            noUserAction = true; // prevents reading bad data  
            
            // bolts
            if (connector.cls != null)
                classCombo.SelectedItem = connector.cls;
            // When no class ends up selected, the first class is chosen.
            if (classCombo.Items.Count > 0 && classCombo.SelectedIndex < 0)
                classCombo.SelectedIndex = 0;

            // A stored diam_idx beyond the list is skipped; for example, diam_idx 7 with five
            // names falls back to index 0 if nothing was selected.
            if (diameterCombo.Items.Count > connector.diam_idx)
                diameterCombo.SelectedIndex = connector.diam_idx;
            if (diameterCombo.Items.Count > 0 && diameterCombo.SelectedIndex < 0)
                diameterCombo.SelectedIndex = 0;

            rexDFM.SetDataBase(nbEditBox, (double)connector.nb);
            rexDFM.SetDataBase(e1EditBox, connector.e1);
            rexDFM.SetDataBase(aEditBox, connector.DimensionA);
            rexDFM.SetDataBase(bEditBox, connector.DimensionB);
            // Setting Checked here raises CheckedChanged, but the handler returns because
            // noUserAction is still true.
            checkboxHasBWeld.Checked = connector.b_weld_exist;
            rexDFM.SetComplexDataBase(SpacingEditBox, connector.spacing);

            UpdateBWeldEditBox(connector.b_weld_exist);

            // welds
            rexDFM.SetDataBase(e2EditBox, connector.e2);
            rexDFM.SetDataBase(l1EditBox, connector.l1);
            rexDFM.SetDataBase(l2EditBox, connector.l2);

            // EC2 case
            bool isEC2 = data.globalParams.code == Data.JointCodeNumber.EURO2004 
                || data.globalParams.code == Data.JointCodeNumber.EURO2004_POL 
                || data.globalParams.code == Data.JointCodeNumber.EURO2004_FRA
                || data.globalParams.code == Data.JointCodeNumber.PN03200;

            // The l1 and l2 boxes, their labels and the second-side weld checkbox are shown only
            // for the four codes listed above.
            l1EditBox.Visible = 
            l2EditBox.Visible = 
            l1Label.Visible = 
            l2Label.Visible = 
            checkboxHasBWeld.Visible = isEC2;

            // Clearing the flag last lets later user edits reach the handlers.
            noUserAction = false;
        }

        /// <summary>
        /// Reads control values to data and properties
        /// </summary>
        public void SetData()
        {
            //bolts
            if (diameterCombo.SelectedIndex > -1)
                connector.diam_idx = diameterCombo.SelectedIndex;
            // When no diameter is selected, diam_idx keeps its stored value and the diameter is
            // still looked up from it. The class is not read here because
            // ClassCombo_SelectedIndexChanged stores it when the user changes it.
            if (connector.diam_idx >= 0)
                connector.diameter = data.globalParams.boltsDimensionsVector[connector.diam_idx];

            // The count is truncated to an int, so 3.7 becomes 3.
            connector.nb = (int)rexDFM.GetDataBase(nbEditBox);
            connector.e1 = rexDFM.GetDataBase(e1EditBox);
            connector.DimensionA = rexDFM.GetDataBase(aEditBox);
            connector.DimensionB = rexDFM.GetDataBase(bEditBox);
            connector.e2 = rexDFM.GetDataBase(e2EditBox);
            connector.l1 = rexDFM.GetDataBase(l1EditBox);
            connector.l2 = rexDFM.GetDataBase(l2EditBox);
            // The spacing list is taken as entered; only the Leave handlers bring its length to nb
            // - 1.
            connector.spacing = rexDFM.GetComplexDataBase(SpacingEditBox);
            connector.b_weld_exist = checkboxHasBWeld.Checked;
        }

        /// <summary>
        /// Sets effectiveness and other properties for controls when changing connection type
        /// </summary>
        /// <param name="conExist"></param>
        /// <param name="isBolt"></param>
        /// <param name="isContinuous"></param>
        public void SetProperControls(bool conExist, bool isBolt, bool isContinuous)
        {
            // EC2 ONLY!
            bool b_all_welds_exist;
            // For these four codes the second-side weld is optional; for every other code both
            // welds are taken to exist.
            if (data.globalParams.code == Data.JointCodeNumber.EURO2004 || data.globalParams.code == Data.JointCodeNumber.EURO2004_POL
                || data.globalParams.code == Data.JointCodeNumber.EURO2004_FRA || data.globalParams.code == Data.JointCodeNumber.PN03200)
                b_all_welds_exist = false;
            else
                b_all_welds_exist = true;

            bool isBoltAndExist = false;
            bool isWeldAndExist = false;

            // With no connector, both groups end up disabled; otherwise exactly one of them is
            // enabled, chosen by isBolt.
            if (conExist)
            {
                isBoltAndExist = isBolt;
                isWeldAndExist = !isBolt;
            }

            boltsGroupBox.Enabled = isBoltAndExist;
            // The bolt group's edit boxes are the count, spacing, e1 and e2 boxes. Each one clears
            // its text when disabled and keeps its look when enabled.
            foreach (Control control in boltsGroupBox.Controls)
            {
                if ( control is REXEditBox)
                {
                    (control as REXEditBox).OnDisableAction = ( isBoltAndExist == true ? EOnDisable.LeaveBackColorUnchanged : EOnDisable.ClearTheText );
                    (control as REXEditBox).Enabled = isBoltAndExist;
                }
            }

            updatingCombos = true; // prevents reading bad data from controls

            // With bolts off, the combos are blanked; with bolts on, the stored class and diameter
            // are restored, and a diam_idx past the list leaves the diameter empty.
            if (connector.cls != null)
                classCombo.SelectedItem = (isBoltAndExist == true ? connector.cls : null);
            diameterCombo.SelectedIndex = (isBoltAndExist == true ? (diameterCombo.Items.Count > connector.diam_idx ? connector.diam_idx : -1) : -1);

            updatingCombos = false;

            weldsGroupBox.Enabled = isWeldAndExist;
            // The weld group holds the a, b, l1 and l2 boxes and the second-side checkbox; the
            // loop touches only the edit boxes, while the checkbox follows the group's Enabled
            // state.
            foreach (Control control in weldsGroupBox.Controls)
            {
                if ( control is REXEditBox)
                {
                    (control as REXEditBox).OnDisableAction = ( isWeldAndExist == true ? EOnDisable.LeaveBackColorUnchanged : EOnDisable.ClearTheText );
                    (control as REXEditBox).Enabled = isWeldAndExist;
                }
            }

            // enable / second side control for non-EC2 codes
            if (isWeldAndExist )
            {
                // Checking the box raises CheckedChanged when it was unchecked, and outside
                // SetDialog the handler then also sets connector.b_weld_exist to true.
                if (b_all_welds_exist)
                {
                    checkboxHasBWeld.Checked = true;
                    bEditBox.Enabled = true;
                }
                else
                {
                    // For the four codes, a continuous connection disables the checkbox and the b
                    // box; otherwise the b box follows the stored flag.
                    checkboxHasBWeld.Enabled = !isContinuous;
                    bEditBox.Enabled = !isContinuous && connector.b_weld_exist;
                    bEditBox.OnDisableAction = (!isContinuous && connector.b_weld_exist ? EOnDisable.LeaveBackColorUnchanged : EOnDisable.ClearTheText);
                }
            }

            if (isBoltAndExist) 
            {
                // For bolts, e1 is disabled and cleared for a continuous connection.
                e1EditBox.Enabled = !isContinuous;
                e1EditBox.OnDisableAction = (!isContinuous ? EOnDisable.LeaveBackColorUnchanged : EOnDisable.ClearTheText);
           }
        }


        #region user input processing

        /// <summary>
        /// Enables the 'b' edit box according to the weld exist flag. Also used to init the dialog.
        /// </summary>
        /// <param name="bWeldExists"></param>
        void UpdateBWeldEditBox(bool bWeldExists)
        {
            if (noUserAction)
            {
                return;
            }

            // A disabled b box clears its text, matching how the group loops treat disabled boxes.
            bEditBox.Enabled = bWeldExists;
            bEditBox.OnDisableAction = (bWeldExists == true ? EOnDisable.LeaveBackColorUnchanged : EOnDisable.ClearTheText);
        }

        /// <summary>
        /// Event handler for weld exist checkbox.
        /// </summary>
        /// <param name="sender">CheckBox with a flag in Checked property</param>
        /// <param name="e"></param>
        void checkboxHasBWeld_CheckedChanged(object sender, EventArgs e)
        {
            if (noUserAction)
            {                
                return;
            }

            CheckBox ch = sender as CheckBox;
            // The flag is stored in the connector at once rather than waiting for SetData, and it
            // then drives the b box.
            connector.b_weld_exist = ch.Checked;

            UpdateBWeldEditBox(connector.b_weld_exist);
        }

        void ClassCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (noUserAction)
            {                
                return;
            }

            // Combo changes made by SetProperControls are ignored, so blanking the combo does not
            // replace the stored class.
            if (updatingCombos) return;

            if (classCombo.SelectedItem != null)
            {
                // The index is used on boltsClassVector, which SetLayout loaded into the combo in
                // the same order.
                connector.class_idx = classCombo.SelectedIndex;
                connector.cls = data.globalParams.boltsClassVector[connector.class_idx];
            }
        }

        void DiameterCombo_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (noUserAction)
            {                
                return;
            }

            if (updatingCombos) return;

            // A cleared selection leaves diam_idx unchanged.
            if (diameterCombo.SelectedIndex > -1) connector.diam_idx = diameterCombo.SelectedIndex;
        }

        /// <summary>
        /// Changes spacing length entries to conform to number of bolts
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void connectorNumberEditBox_Leave(object sender, EventArgs e)
        {
            // Only the edit box is rewritten here; connector.spacing changes in
            // connectorSpacingEditBox_Leave or SetData.
            List<double> spacings = new List<double>();
            int nb = (int)rexDFM.GetDataBase(nbEditBox);
            // New spacings repeat the last stored spacing, or 0.06 (60 mm) when none is stored. For
            // example, stored [50, 70] with nb = 5 gives [50, 70, 70, 70]. With nb = 1 the list
            // comes out empty.
            double lastSpacing = (connector.spacing.Count > 0) ? connector.spacing[connector.spacing.Count - 1] : 0.06;
            for (int i = 0; i < nb - 1; i++)
                spacings.Add(i < connector.spacing.Count ? connector.spacing[i] : lastSpacing);

            rexDFM.SetComplexDataBase(SpacingEditBox, spacings);
        }

        /// <summary>
        /// Changes individual lengths between bolts to conform to number of bolts
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        void connectorSpacingEditBox_Leave(object sender, EventArgs e)
        {
            List<double> entrySpacings = new List<double>();
            entrySpacings = rexDFM.GetComplexDataBase(SpacingEditBox);

            int nb = (int)rexDFM.GetDataBase(nbEditBox);
            // The last stored spacing is read before the list is cleared, since the padding needs
            // it. For example, nb = 4, entries [40] and stored [50, 70] give [40, 70, 70]; with nb
            // = 2 and entries [40, 50, 60], only [40] is kept.
            double lastSpacing = (connector.spacing.Count > 0) ? connector.spacing[connector.spacing.Count - 1] : 0.06;
            connector.spacing.Clear();
            for (int i = 0; i < nb - 1; i++)
                connector.spacing.Add(i < entrySpacings.Count ? entrySpacings[i] : lastSpacing);

            // The count handler then rewrites the box from the rebuilt list, so the shown entries
            // match it.
            connectorNumberEditBox_Leave(nbEditBox, e);
        }

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// Holds designer components; it is disposed together with the control.
        /// </summary>
        private IContainer components = null;

        /// <summary>
        /// Enabled by SetProperControls only for an existing bolt connection.
        /// </summary>
        public GroupBox boltsGroupBox;
        private ComboBox classCombo;
        private ComboBox diameterCombo;
        private REXEditBox SpacingEditBox;
        private REXEditBox nbEditBox;
        private REXEditBox e2EditBox;
        private REXEditBox e1EditBox;
        public GroupBox weldsGroupBox;
        private CheckBox checkboxHasBWeld;
        private REXEditBox bEditBox;
        private REXEditBox aEditBox;
        private REXEditBox l2EditBox;
        private REXEditBox l1EditBox;
        private REXIndexLabel rexIndexLabel8;
        private REXIndexLabel rexIndexLabel7;
        private REXIndexLabel rexIndexLabel2;
        private REXIndexLabel rexIndexLabel1;
        private REXIndexLabel rexIndexLabel6;
        private REXIndexLabel rexIndexLabel5;
        private REXIndexLabel l2Label;
        private REXIndexLabel l1Label;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the two group boxes and their controls, applies layout and text from resources,
        /// and wires the handlers: Leave on the count and spacing boxes, SelectedIndexChanged on
        /// both combos and CheckedChanged on the checkbox. Only the spacing box is set up as
        /// complex, so it takes several values.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(UsrCtrlConnectors));
            this.boltsGroupBox = new GroupBox();
            this.rexIndexLabel8 = new REXIndexLabel();
            this.rexIndexLabel7 = new REXIndexLabel();
            this.rexIndexLabel2 = new REXIndexLabel();
            this.rexIndexLabel1 = new REXIndexLabel();
            this.e2EditBox = new REXEditBox();
            this.e1EditBox = new REXEditBox();
            this.SpacingEditBox = new REXEditBox();
            this.nbEditBox = new REXEditBox();
            this.classCombo = new ComboBox();
            this.diameterCombo = new ComboBox();
            this.weldsGroupBox = new GroupBox();
            this.rexIndexLabel6 = new REXIndexLabel();
            this.rexIndexLabel5 = new REXIndexLabel();
            this.l2Label = new REXIndexLabel();
            this.l1Label = new REXIndexLabel();
            this.checkboxHasBWeld = new CheckBox();
            this.bEditBox = new REXEditBox();
            this.aEditBox = new REXEditBox();
            this.l2EditBox = new REXEditBox();
            this.l1EditBox = new REXEditBox();
            this.boltsGroupBox.SuspendLayout();
            this.weldsGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // boltsGroupBox
            // 
            this.boltsGroupBox.Controls.Add(this.rexIndexLabel8);
            this.boltsGroupBox.Controls.Add(this.rexIndexLabel7);
            this.boltsGroupBox.Controls.Add(this.rexIndexLabel2);
            this.boltsGroupBox.Controls.Add(this.rexIndexLabel1);
            this.boltsGroupBox.Controls.Add(this.e2EditBox);
            this.boltsGroupBox.Controls.Add(this.e1EditBox);
            this.boltsGroupBox.Controls.Add(this.SpacingEditBox);
            this.boltsGroupBox.Controls.Add(this.nbEditBox);
            this.boltsGroupBox.Controls.Add(this.classCombo);
            this.boltsGroupBox.Controls.Add(this.diameterCombo);
            resources.ApplyResources(this.boltsGroupBox, "boltsGroupBox");
            this.boltsGroupBox.Name = "boltsGroupBox";
            this.boltsGroupBox.TabStop = false;
            // 
            // rexIndexLabel8
            // 
            this.rexIndexLabel8.IndexCoeff = 0.9;
            this.rexIndexLabel8.LeftAlign = false;
            resources.ApplyResources(this.rexIndexLabel8, "rexIndexLabel8");
            this.rexIndexLabel8.Name = "rexIndexLabel8";
            // 
            // rexIndexLabel7
            // 
            this.rexIndexLabel7.IndexCoeff = 0.9;
            this.rexIndexLabel7.LeftAlign = false;
            resources.ApplyResources(this.rexIndexLabel7, "rexIndexLabel7");
            this.rexIndexLabel7.Name = "rexIndexLabel7";
            // 
            // rexIndexLabel2
            // 
            this.rexIndexLabel2.IndexCoeff = 0.9;
            this.rexIndexLabel2.LeftAlign = false;
            resources.ApplyResources(this.rexIndexLabel2, "rexIndexLabel2");
            this.rexIndexLabel2.Name = "rexIndexLabel2";
            // 
            // rexIndexLabel1
            // 
            this.rexIndexLabel1.IndexCoeff = 0.9;
            this.rexIndexLabel1.LeftAlign = false;
            resources.ApplyResources(this.rexIndexLabel1, "rexIndexLabel1");
            this.rexIndexLabel1.Name = "rexIndexLabel1";
            // 
            // e2EditBox
            // 
            this.e2EditBox.BackColor = SystemColors.Window;
            this.e2EditBox.ColorBackgroundDisabled = Color.LightGray;
            this.e2EditBox.ColorBackgroundStandard = SystemColors.Control;
            this.e2EditBox.Complex = false;
            this.e2EditBox.ComplexSpaceSeparator = false;
            this.e2EditBox.ComplexUnitOnEnd = false;
            this.e2EditBox.CorrectValue = "";
            this.e2EditBox.DataType = EControlType.Double;
            this.e2EditBox.Epsilon = 0D;
            this.e2EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.e2EditBox, "e2EditBox");
            this.e2EditBox.MaxTokens = 0;
            this.e2EditBox.MinTokens = 0;
            this.e2EditBox.Name = "e2EditBox";
            this.e2EditBox.OnDisableAction = EOnDisable.LeaveBackColorUnchanged;
            this.e2EditBox.OriginalTextOnEnter = true;
            this.e2EditBox.RangeMax = 0D;
            this.e2EditBox.RangeMin = 0D;
            this.e2EditBox.RememberCorrect = true;
            this.e2EditBox.RoundingFractional = EFractialRound.None;
            this.e2EditBox.RoundingIncrement = 1E-08D;
            this.e2EditBox.Separator = ".";
            // 
            // e1EditBox
            // 
            this.e1EditBox.BackColor = SystemColors.Window;
            this.e1EditBox.ColorBackgroundDisabled = Color.LightGray;
            this.e1EditBox.ColorBackgroundStandard = SystemColors.Control;
            this.e1EditBox.Complex = false;
            this.e1EditBox.ComplexSpaceSeparator = false;
            this.e1EditBox.ComplexUnitOnEnd = false;
            this.e1EditBox.CorrectValue = "";
            this.e1EditBox.DataType = EControlType.Double;
            this.e1EditBox.Epsilon = 0D;
            this.e1EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.e1EditBox, "e1EditBox");
            this.e1EditBox.MaxTokens = 0;
            this.e1EditBox.MinTokens = 0;
            this.e1EditBox.Name = "e1EditBox";
            this.e1EditBox.OnDisableAction = EOnDisable.LeaveBackColorUnchanged;
            this.e1EditBox.OriginalTextOnEnter = true;
            this.e1EditBox.RangeMax = 0D;
            this.e1EditBox.RangeMin = 0D;
            this.e1EditBox.RememberCorrect = true;
            this.e1EditBox.RoundingFractional = EFractialRound.None;
            this.e1EditBox.RoundingIncrement = 1E-08D;
            this.e1EditBox.Separator = ".";
            // 
            // SpacingEditBox
            // 
            this.SpacingEditBox.BackColor = SystemColors.Window;
            this.SpacingEditBox.ColorBackgroundDisabled = Color.LightGray;
            this.SpacingEditBox.ColorBackgroundStandard = SystemColors.Control;
            this.SpacingEditBox.Complex = true;
            this.SpacingEditBox.ComplexSpaceSeparator = true;
            this.SpacingEditBox.ComplexUnitOnEnd = true;
            this.SpacingEditBox.CorrectValue = "";
            this.SpacingEditBox.DataType = EControlType.Double;
            this.SpacingEditBox.Epsilon = 0D;
            this.SpacingEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.SpacingEditBox, "SpacingEditBox");
            this.SpacingEditBox.MaxTokens = 0;
            this.SpacingEditBox.MinTokens = 0;
            this.SpacingEditBox.Name = "SpacingEditBox";
            this.SpacingEditBox.OnDisableAction = EOnDisable.LeaveBackColorUnchanged;
            this.SpacingEditBox.OriginalTextOnEnter = true;
            this.SpacingEditBox.RangeMax = 0D;
            this.SpacingEditBox.RangeMin = 0D;
            this.SpacingEditBox.RememberCorrect = true;
            this.SpacingEditBox.RoundingFractional = EFractialRound.None;
            this.SpacingEditBox.RoundingIncrement = 1E-08D;
            this.SpacingEditBox.Separator = ".";
            this.SpacingEditBox.Leave += new EventHandler(this.connectorSpacingEditBox_Leave);
            // 
            // nbEditBox
            // 
            this.nbEditBox.BackColor = SystemColors.Window;
            this.nbEditBox.ColorBackgroundDisabled = Color.LightGray;
            this.nbEditBox.ColorBackgroundStandard = SystemColors.Control;
            this.nbEditBox.Complex = false;
            this.nbEditBox.ComplexSpaceSeparator = false;
            this.nbEditBox.ComplexUnitOnEnd = false;
            this.nbEditBox.CorrectValue = "";
            this.nbEditBox.DataType = EControlType.Double;
            this.nbEditBox.Epsilon = 0D;
            this.nbEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.nbEditBox, "nbEditBox");
            this.nbEditBox.MaxTokens = 0;
            this.nbEditBox.MinTokens = 0;
            this.nbEditBox.Name = "nbEditBox";
            this.nbEditBox.OnDisableAction = EOnDisable.LeaveBackColorUnchanged;
            this.nbEditBox.OriginalTextOnEnter = true;
            this.nbEditBox.RangeMax = 0D;
            this.nbEditBox.RangeMin = 0D;
            this.nbEditBox.RememberCorrect = true;
            this.nbEditBox.RoundingFractional = EFractialRound.None;
            this.nbEditBox.RoundingIncrement = 1E-08D;
            this.nbEditBox.Separator = ".";
            this.nbEditBox.Leave += new EventHandler(this.connectorNumberEditBox_Leave);
            // 
            // classCombo
            // 
            this.classCombo.FormattingEnabled = true;
            resources.ApplyResources(this.classCombo, "classCombo");
            this.classCombo.Name = "classCombo";
            this.classCombo.SelectedIndexChanged += new EventHandler(this.ClassCombo_SelectedIndexChanged);
            // 
            // diameterCombo
            // 
            this.diameterCombo.FormattingEnabled = true;
            resources.ApplyResources(this.diameterCombo, "diameterCombo");
            this.diameterCombo.Name = "diameterCombo";
            this.diameterCombo.SelectedIndexChanged += new EventHandler(this.DiameterCombo_SelectedIndexChanged);
            // 
            // weldsGroupBox
            // 
            this.weldsGroupBox.Controls.Add(this.rexIndexLabel6);
            this.weldsGroupBox.Controls.Add(this.rexIndexLabel5);
            this.weldsGroupBox.Controls.Add(this.l2Label);
            this.weldsGroupBox.Controls.Add(this.l1Label);
            this.weldsGroupBox.Controls.Add(this.checkboxHasBWeld);
            this.weldsGroupBox.Controls.Add(this.bEditBox);
            this.weldsGroupBox.Controls.Add(this.aEditBox);
            this.weldsGroupBox.Controls.Add(this.l2EditBox);
            this.weldsGroupBox.Controls.Add(this.l1EditBox);
            resources.ApplyResources(this.weldsGroupBox, "weldsGroupBox");
            this.weldsGroupBox.Name = "weldsGroupBox";
            this.weldsGroupBox.TabStop = false;
            // 
            // rexIndexLabel6
            // 
            this.rexIndexLabel6.IndexCoeff = 0.9;
            this.rexIndexLabel6.LeftAlign = false;
            resources.ApplyResources(this.rexIndexLabel6, "rexIndexLabel6");
            this.rexIndexLabel6.Name = "rexIndexLabel6";
            // 
            // rexIndexLabel5
            // 
            this.rexIndexLabel5.IndexCoeff = 0.9;
            this.rexIndexLabel5.LeftAlign = false;
            resources.ApplyResources(this.rexIndexLabel5, "rexIndexLabel5");
            this.rexIndexLabel5.Name = "rexIndexLabel5";
            // 
            // l2Label
            // 
            this.l2Label.IndexCoeff = 0.9;
            this.l2Label.LeftAlign = false;
            resources.ApplyResources(this.l2Label, "l2Label");
            this.l2Label.Name = "l2Label";
            // 
            // l1Label
            // 
            this.l1Label.IndexCoeff = 0.9;
            this.l1Label.LeftAlign = false;
            resources.ApplyResources(this.l1Label, "l1Label");
            this.l1Label.Name = "l1Label";
            // 
            // checkboxHasBWeld
            // 
            resources.ApplyResources(this.checkboxHasBWeld, "hasBWeldCheckBox");
            this.checkboxHasBWeld.Name = "hasBWeldCheckBox";
            this.checkboxHasBWeld.UseVisualStyleBackColor = true;
            this.checkboxHasBWeld.CheckedChanged += new EventHandler(this.checkboxHasBWeld_CheckedChanged);
            // 
            // bEditBox
            // 
            this.bEditBox.BackColor = SystemColors.Window;
            this.bEditBox.ColorBackgroundDisabled = Color.LightGray;
            this.bEditBox.ColorBackgroundStandard = SystemColors.Control;
            this.bEditBox.Complex = false;
            this.bEditBox.ComplexSpaceSeparator = false;
            this.bEditBox.ComplexUnitOnEnd = false;
            this.bEditBox.CorrectValue = "";
            this.bEditBox.DataType = EControlType.Double;
            this.bEditBox.Epsilon = 0D;
            this.bEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.bEditBox, "bEditBox");
            this.bEditBox.MaxTokens = 0;
            this.bEditBox.MinTokens = 0;
            this.bEditBox.Name = "bEditBox";
            this.bEditBox.OnDisableAction = EOnDisable.LeaveBackColorUnchanged;
            this.bEditBox.OriginalTextOnEnter = true;
            this.bEditBox.RangeMax = 0D;
            this.bEditBox.RangeMin = 0D;
            this.bEditBox.RememberCorrect = true;
            this.bEditBox.RoundingFractional = EFractialRound.None;
            this.bEditBox.RoundingIncrement = 1E-08D;
            this.bEditBox.Separator = ".";
            // 
            // aEditBox
            // 
            this.aEditBox.BackColor = SystemColors.Window;
            this.aEditBox.ColorBackgroundDisabled = Color.LightGray;
            this.aEditBox.ColorBackgroundStandard = SystemColors.Control;
            this.aEditBox.Complex = false;
            this.aEditBox.ComplexSpaceSeparator = false;
            this.aEditBox.ComplexUnitOnEnd = false;
            this.aEditBox.CorrectValue = "";
            this.aEditBox.DataType = EControlType.Double;
            this.aEditBox.Epsilon = 0D;
            this.aEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.aEditBox, "aEditBox");
            this.aEditBox.MaxTokens = 0;
            this.aEditBox.MinTokens = 0;
            this.aEditBox.Name = "aEditBox";
            this.aEditBox.OnDisableAction = EOnDisable.LeaveBackColorUnchanged;
            this.aEditBox.OriginalTextOnEnter = true;
            this.aEditBox.RangeMax = 0D;
            this.aEditBox.RangeMin = 0D;
            this.aEditBox.RememberCorrect = true;
            this.aEditBox.RoundingFractional = EFractialRound.None;
            this.aEditBox.RoundingIncrement = 1E-08D;
            this.aEditBox.Separator = ".";
            // 
            // l2EditBox
            // 
            this.l2EditBox.BackColor = SystemColors.Window;
            this.l2EditBox.ColorBackgroundDisabled = Color.LightGray;
            this.l2EditBox.ColorBackgroundStandard = SystemColors.Control;
            this.l2EditBox.Complex = false;
            this.l2EditBox.ComplexSpaceSeparator = false;
            this.l2EditBox.ComplexUnitOnEnd = false;
            this.l2EditBox.CorrectValue = "";
            this.l2EditBox.DataType = EControlType.Double;
            this.l2EditBox.Epsilon = 0D;
            this.l2EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.l2EditBox, "l2EditBox");
            this.l2EditBox.MaxTokens = 0;
            this.l2EditBox.MinTokens = 0;
            this.l2EditBox.Name = "l2EditBox";
            this.l2EditBox.OnDisableAction = EOnDisable.LeaveBackColorUnchanged;
            this.l2EditBox.OriginalTextOnEnter = true;
            this.l2EditBox.RangeMax = 0D;
            this.l2EditBox.RangeMin = 0D;
            this.l2EditBox.RememberCorrect = true;
            this.l2EditBox.RoundingFractional = EFractialRound.None;
            this.l2EditBox.RoundingIncrement = 1E-08D;
            this.l2EditBox.Separator = ".";
            // 
            // l1EditBox
            // 
            this.l1EditBox.BackColor = SystemColors.Window;
            this.l1EditBox.ColorBackgroundDisabled = Color.LightGray;
            this.l1EditBox.ColorBackgroundStandard = SystemColors.Control;
            this.l1EditBox.Complex = false;
            this.l1EditBox.ComplexSpaceSeparator = false;
            this.l1EditBox.ComplexUnitOnEnd = false;
            this.l1EditBox.CorrectValue = "";
            this.l1EditBox.DataType = EControlType.Double;
            this.l1EditBox.Epsilon = 0D;
            this.l1EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.l1EditBox, "l1EditBox");
            this.l1EditBox.MaxTokens = 0;
            this.l1EditBox.MinTokens = 0;
            this.l1EditBox.Name = "l1EditBox";
            this.l1EditBox.OnDisableAction = EOnDisable.LeaveBackColorUnchanged;
            this.l1EditBox.OriginalTextOnEnter = true;
            this.l1EditBox.RangeMax = 0D;
            this.l1EditBox.RangeMin = 0D;
            this.l1EditBox.RememberCorrect = true;
            this.l1EditBox.RoundingFractional = EFractialRound.None;
            this.l1EditBox.RoundingIncrement = 1E-08D;
            this.l1EditBox.Separator = ".";
            // 
            // UsrCtrlConnectors
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = SystemColors.Control;
            this.Controls.Add(this.weldsGroupBox);
            this.Controls.Add(this.boltsGroupBox);
            this.Name = "UsrCtrlConnectors";
            this.boltsGroupBox.ResumeLayout(false);
            this.boltsGroupBox.PerformLayout();
            this.weldsGroupBox.ResumeLayout(false);
            this.weldsGroupBox.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
