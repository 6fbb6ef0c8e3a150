/*
 * Provides a Windows Forms panel for editing the PN90 parameter set of a steel connection. The
 * panel holds a three-item category list, two coefficient boxes, eight bending and six tension
 * coefficient boxes, an automatic-calculation switch and a multiple-load switch. SetDialog_Common
 * copies ThisData.PN90Params into the controls through DFM, and SetData_Common copies them back.
 * The event handlers write their flag or category into ThisData at once and enable or disable the
 * dependent controls. InitializeControl_Common registers every numeric box with DFM and limits the
 * omega boxes to the range 0 to 1.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Drawing;

using ExtensionAccessor;
using REXExtension = REX.Common.REXExtension;
using EnumUnits = REX.Common.REXUnits.EnumUnits;

namespace ConnectionParamsUi
{
    /// <summary>
    /// Overrides the _Common hooks of ExtensionControlBase; every hook reads or writes the shared
    /// ThisData.PN90Params object.
    /// </summary>
    internal class PN90ParamsControl : ExtensionControls.ExtensionControlBase
    {
        /// <summary>
        /// Replaced by a new manager each time SetDialog_Common runs; nothing shown here reads it.
        /// </summary>
        private UnitBindings.UnitBindingManager connectionDialog;

        /// <summary>
        /// Disposed in Dispose only when it is not null.
        /// </summary>
        private IContainer components;
        /// <summary>
        /// Holds the automatic-calculation check box and both omega group boxes.
        /// </summary>
        private GroupBox LoadDistribiuteGroupBox;
        private GroupBox TensionGroupBox;
        /// <summary>
        /// Holds the four wt and four wr bending boxes and their eight index labels;
        /// AutomaticCalcCheckBox_CheckedChanged walks its Controls.
        /// </summary>
        private GroupBox BendingGroupBox;
        private Autodesk.REX.Controls.REXEditBox wt4BendingTextBox;
        private Autodesk.REX.Controls.REXEditBox wt3BendingTextBox;
        private Autodesk.REX.Controls.REXEditBox wt2BendingTextBox;
        private Autodesk.REX.Controls.REXEditBox wt1BendingTextBox;
        private Label ConnCategoryLabel;
        private Label FricFactorLabel;
        private Autodesk.REX.Controls.REXEditBox wr1BendingTextBox;
        /// <summary>
        /// Its three resource-defined items map by position to categories D, E and F; only the
        /// third item enables the alfa and mi inputs.
        /// </summary>
        private ComboBox ConnCategoryComboBox;
        /// <summary>
        /// The six tension boxes, wt1 to wt3 and wr1 to wr3, sit in TensionGroupBox and have no
        /// fourth member.
        /// </summary>
        private Autodesk.REX.Controls.REXEditBox wr3TensionTextBox;
        private Autodesk.REX.Controls.REXEditBox wr2TensionTextBox;
        private Autodesk.REX.Controls.REXEditBox wr1TensionTextBox;
        private Autodesk.REX.Controls.REXEditBox wt3TensionTextBox;
        private Autodesk.REX.Controls.REXEditBox wt2TensionTextBox;
        private Autodesk.REX.Controls.REXEditBox wt1TensionTextBox;
        private Autodesk.REX.Controls.REXEditBox wr4BendingTextBox;
        private Autodesk.REX.Controls.REXEditBox wr3BendingTextBox;
        private Autodesk.REX.Controls.REXEditBox wr2BendingTextBox;
        /// <summary>
        /// Read into coeff_friction. Unlike the omega boxes, it gets no minimum or maximum.
        /// </summary>
        private Autodesk.REX.Controls.REXEditBox miTextBox;
        private Label ConditionalFactorLabel;
        private CheckBox AutomaticCalcCheckBox;
        /// <summary>
        /// Read into coeff_alfa. It is the only box built with the Angle data type and the "."
        /// separator.
        /// </summary>
        private Autodesk.REX.Controls.REXEditBox alfasTextBox;
        private REX.Common.Engine.Controls.REXIndexLabel omegat2BendingIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel omegat1BendingIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel mikroIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel alphasIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel omegat4BendingIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel omegat3BendingIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel omegar4BendingIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel omegar3BendingIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel omegar2BendingIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel omegar1BendingIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel omegat3TensionIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel omegat2TensionIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel omegat1TensionIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel omegar3TensionIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel omegar2TensionIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel omegar1TensionIndexLabel;
        private CheckBox MultiLoadCheckBox;
        private Autodesk.REX.Controls.REXPictureBox pictureBox;

        /// <summary>Constructor.</summary>
        public PN90ParamsControl(REXExtension Ext)
            : base(Ext)
        {
            // Must run first: it fills every control field, and each override below dereferences
            // those fields.
            InitializeComponent();

            InitializeControl();
        }

        /// <summary>
        /// When the box is checked, enable becomes false, so all 14 edit boxes and 14 index labels
        /// in the two omega groups are disabled; unchecking enables them again. Other child
        /// controls in the groups are left untouched.
        /// </summary>
        private void AutomaticCalcCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            bool enable = !(sender as CheckBox).Checked;
            // Writes the flag into the shared data immediately, without waiting for
            // SetData_Common.
            ThisData.PN90Params.omegaAutoTxt = (sender as CheckBox).Checked;
            foreach (Control control in BendingGroupBox.Controls)
            {
                // OnDisableAction is set before Enabled changes, so a box that is being disabled
                // already carries DisableText, and a box being enabled carries ClearText.
                if (control is Autodesk.REX.Controls.REXEditBox)
                {
                    (control as Autodesk.REX.Controls.REXEditBox).OnDisableAction = enable
                        ? Autodesk.REX.Controls.Common.EOnDisable.ClearText
                        : Autodesk.REX.Controls.Common.EOnDisable.DisableText;
                    (control as Autodesk.REX.Controls.REXEditBox).Enabled = enable;
                }

                if (control is REX.Common.Engine.Controls.REXIndexLabel)
                {
                    (control as REX.Common.Engine.Controls.REXIndexLabel).Enabled = enable;
                }
            }

            foreach (Control control in TensionGroupBox.Controls)
            {
                if (control is Autodesk.REX.Controls.REXEditBox)
                {
                    (control as Autodesk.REX.Controls.REXEditBox).OnDisableAction = enable
                        ? Autodesk.REX.Controls.Common.EOnDisable.ClearText
                        : Autodesk.REX.Controls.Common.EOnDisable.DisableText;
                    (control as Autodesk.REX.Controls.REXEditBox).Enabled = enable;
                }

                if (control is REX.Common.Engine.Controls.REXIndexLabel)
                {
                    (control as REX.Common.Engine.Controls.REXIndexLabel).Enabled = enable;
                }
            }
        }

        /// <summary>
        /// Stores the flag at once; SetData_Common later writes the same value again from the check
        /// box.
        /// </summary>
        private void MultiLoadCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            ThisData.PN90Params.variableLoads =
                (sender as CheckBox).Checked;
        }

        private void ConnCategoryComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Stores the item's display text. SetData_Common later replaces it with the letter D,
            // E or F.
            ThisData.PN90Params.category =
                (sender as ComboBox).Text;
            int index = (sender as ComboBox).SelectedIndex;
            // Only index 2 (the third item) enables the alfa and friction inputs. Index 0, 1 or -1
            // (no selection) disables them and their labels.
            ConditionalFactorLabel.Enabled = index > 1;
            alphasIndexLabel.Enabled = index > 1;
            alfasTextBox.OnDisableAction = (index > 1 ?
               Autodesk.REX.Controls.Common.EOnDisable.ClearText :
               Autodesk.REX.Controls.Common.EOnDisable.DisableText);
            alfasTextBox.Enabled = (index > 1);
            FricFactorLabel.Enabled = index > 1;
            mikroIndexLabel.Enabled = index > 1;
            miTextBox.OnDisableAction = (index > 1 ?
               Autodesk.REX.Controls.Common.EOnDisable.ClearText :
               Autodesk.REX.Controls.Common.EOnDisable.DisableText);
            miTextBox.Enabled = (index > 1);
        }

        protected override void InitializeControl_Common()
        {
            // All 16 boxes share this unit kind and the same final argument.
            EnumUnits unit = EnumUnits.rotation3d;

            DFM.AddUnitObject(alfasTextBox, unit, 1);
            DFM.AddUnitObject(miTextBox, unit, 1);

            DFM.AddUnitObject(wt1BendingTextBox, unit, 1);
            DFM.AddUnitObject(wt2BendingTextBox, unit, 1);
            DFM.AddUnitObject(wt3BendingTextBox, unit, 1);
            DFM.AddUnitObject(wt4BendingTextBox, unit, 1);
            DFM.AddUnitObject(wr1BendingTextBox, unit, 1);
            DFM.AddUnitObject(wr2BendingTextBox, unit, 1);
            DFM.AddUnitObject(wr3BendingTextBox, unit, 1);
            DFM.AddUnitObject(wr4BendingTextBox, unit, 1);

            DFM.AddUnitObject(wt1TensionTextBox, unit, 1);
            DFM.AddUnitObject(wt2TensionTextBox, unit, 1);
            DFM.AddUnitObject(wt3TensionTextBox, unit, 1);
            DFM.AddUnitObject(wr1TensionTextBox, unit, 1);
            DFM.AddUnitObject(wr2TensionTextBox, unit, 1);
            DFM.AddUnitObject(wr3TensionTextBox, unit, 1);

            // Sets a minimum of 0 for the 14 omega boxes only; alfa and mi stay unbounded here.
            DFM.SetBaseMinValue(wt1BendingTextBox, true, 0.00);
            DFM.SetBaseMinValue(wt2BendingTextBox, true, 0.00);
            DFM.SetBaseMinValue(wt3BendingTextBox, true, 0.00);
            DFM.SetBaseMinValue(wt4BendingTextBox, true, 0.00);
            DFM.SetBaseMinValue(wr1BendingTextBox, true, 0.00);
            DFM.SetBaseMinValue(wr2BendingTextBox, true, 0.00);
            DFM.SetBaseMinValue(wr3BendingTextBox, true, 0.00);
            DFM.SetBaseMinValue(wr4BendingTextBox, true, 0.00);
            DFM.SetBaseMinValue(wt1TensionTextBox, true, 0.00);
            DFM.SetBaseMinValue(wt2TensionTextBox, true, 0.00);
            DFM.SetBaseMinValue(wt3TensionTextBox, true, 0.00);
            DFM.SetBaseMinValue(wr1TensionTextBox, true, 0.00);
            DFM.SetBaseMinValue(wr2TensionTextBox, true, 0.00);
            DFM.SetBaseMinValue(wr3TensionTextBox, true, 0.00);

            // The maximum sits a hair above 1, so a value of exactly 1 stays in range even if
            // conversion leaves it marginally over.
            DFM.SetBaseMaxValue(wt1BendingTextBox, true, 1.000000000001);
            DFM.SetBaseMaxValue(wt2BendingTextBox, true, 1.000000000001);
            DFM.SetBaseMaxValue(wt3BendingTextBox, true, 1.000000000001);
            DFM.SetBaseMaxValue(wt4BendingTextBox, true, 1.000000000001);
            DFM.SetBaseMaxValue(wr1BendingTextBox, true, 1.000000000001);
            DFM.SetBaseMaxValue(wr2BendingTextBox, true, 1.000000000001);
            DFM.SetBaseMaxValue(wr3BendingTextBox, true, 1.000000000001);
            DFM.SetBaseMaxValue(wr4BendingTextBox, true, 1.000000000001);
            DFM.SetBaseMaxValue(wt1TensionTextBox, true, 1.000000000001);
            DFM.SetBaseMaxValue(wt2TensionTextBox, true, 1.000000000001);
            DFM.SetBaseMaxValue(wt3TensionTextBox, true, 1.000000000001);
            DFM.SetBaseMaxValue(wr1TensionTextBox, true, 1.000000000001);
            DFM.SetBaseMaxValue(wr2TensionTextBox, true, 1.000000000001);
            DFM.SetBaseMaxValue(wr3TensionTextBox, true, 1.000000000001);
        }

        /// <summary>
        /// Answers every query with null, whatever the query string or arguments.
        /// </summary>
        protected override object Query_Common(string query,
            params object[] args)
        {
            return null;
        }

        /// <summary>
        /// Copies base-unit values into the data. Bending wt/wr map to omegaTM/omegaRM 1 to 4, and
        /// tension wt/wr map to omegaTN/omegaRN 1 to 3.
        /// </summary>
        protected override void SetData_Common()
        {
            ThisData.PN90Params.coeff_alfa = DFM.GetDataBase(alfasTextBox);
            ThisData.PN90Params.coeff_friction = DFM.GetDataBase(miTextBox);

            ThisData.PN90Params.coeff_omegaTM1 = DFM.GetDataBase(wt1BendingTextBox);
            ThisData.PN90Params.coeff_omegaTM2 = DFM.GetDataBase(wt2BendingTextBox);
            ThisData.PN90Params.coeff_omegaTM3 = DFM.GetDataBase(wt3BendingTextBox);
            ThisData.PN90Params.coeff_omegaTM4 = DFM.GetDataBase(wt4BendingTextBox);

            ThisData.PN90Params.coeff_omegaRM1 = DFM.GetDataBase(wr1BendingTextBox);
            ThisData.PN90Params.coeff_omegaRM2 = DFM.GetDataBase(wr2BendingTextBox);
            ThisData.PN90Params.coeff_omegaRM3 = DFM.GetDataBase(wr3BendingTextBox);
            ThisData.PN90Params.coeff_omegaRM4 = DFM.GetDataBase(wr4BendingTextBox);

            ThisData.PN90Params.coeff_omegaTN1 = DFM.GetDataBase(wt1TensionTextBox);
            ThisData.PN90Params.coeff_omegaTN2 = DFM.GetDataBase(wt2TensionTextBox);
            ThisData.PN90Params.coeff_omegaTN3 = DFM.GetDataBase(wt3TensionTextBox);

            ThisData.PN90Params.coeff_omegaRN1 = DFM.GetDataBase(wr1TensionTextBox);
            ThisData.PN90Params.coeff_omegaRN2 = DFM.GetDataBase(wr2TensionTextBox);
            ThisData.PN90Params.coeff_omegaRN3 = DFM.GetDataBase(wr3TensionTextBox);

            // With no selection (-1), category is not rewritten and keeps whatever the combo
            // handler stored last.
            switch (ConnCategoryComboBox.SelectedIndex)
            {
                case 0:
                    ThisData.PN90Params.category = "D"; break; // D
                case 1:
                    ThisData.PN90Params.category = "E"; break; // E
                case 2:
                    ThisData.PN90Params.category = "F"; break; // F
            }
            // Re-reads both flags from the check boxes, so the stored values match the controls
            // even if a handler did not fire.
            ThisData.PN90Params.omegaAutoTxt = AutomaticCalcCheckBox.Checked;
            ThisData.PN90Params.variableLoads = MultiLoadCheckBox.Checked;
        }

        protected override void SetDialog_Common()
        {
            // Builds a fresh manager on every call; the previous instance is simply dropped.
            connectionDialog =
                new UnitBindings.UnitBindingManager((SteelConnectionExtension)ThisExtension,
                    4, Autodesk.REX.Common.REXInterfaceType.Region);

            DFM.SetDataBase(alfasTextBox, ThisData.PN90Params.coeff_alfa);
            DFM.SetDataBase(miTextBox, ThisData.PN90Params.coeff_friction);

            DFM.SetDataBase(wt1BendingTextBox, ThisData.PN90Params.coeff_omegaTM1);
            DFM.SetDataBase(wt2BendingTextBox, ThisData.PN90Params.coeff_omegaTM2);
            DFM.SetDataBase(wt3BendingTextBox, ThisData.PN90Params.coeff_omegaTM3);
            DFM.SetDataBase(wt4BendingTextBox, ThisData.PN90Params.coeff_omegaTM4);

            DFM.SetDataBase(wr1BendingTextBox, ThisData.PN90Params.coeff_omegaRM1);
            DFM.SetDataBase(wr2BendingTextBox, ThisData.PN90Params.coeff_omegaRM2);
            DFM.SetDataBase(wr3BendingTextBox, ThisData.PN90Params.coeff_omegaRM3);
            DFM.SetDataBase(wr4BendingTextBox, ThisData.PN90Params.coeff_omegaRM4);

            DFM.SetDataBase(wt1TensionTextBox, ThisData.PN90Params.coeff_omegaTN1);
            DFM.SetDataBase(wt2TensionTextBox, ThisData.PN90Params.coeff_omegaTN2);
            DFM.SetDataBase(wt3TensionTextBox, ThisData.PN90Params.coeff_omegaTN3);

            DFM.SetDataBase(wr1TensionTextBox, ThisData.PN90Params.coeff_omegaRN1);
            DFM.SetDataBase(wr2TensionTextBox, ThisData.PN90Params.coeff_omegaRN2);
            DFM.SetDataBase(wr3TensionTextBox, ThisData.PN90Params.coeff_omegaRN3);

            // An unrecognized category leaves the current selection unchanged. A recognized one
            // that changes SelectedIndex raises SelectedIndexChanged, and that handler overwrites
            // category with the item text and updates the alfa and mi enable state.
            switch (ThisData.PN90Params.category)
            {
                case "D": ConnCategoryComboBox.SelectedIndex = 0; break; // D
                case "E": ConnCategoryComboBox.SelectedIndex = 1; break; // E
                case "F": ConnCategoryComboBox.SelectedIndex = 2; break; // F
            }

            // Setting Checked raises CheckedChanged only if the value actually changes. When the
            // stored flag equals the current state, the omega boxes keep their existing enabled
            // state.
            AutomaticCalcCheckBox.Checked = ThisData.PN90Params.omegaAutoTxt;
            MultiLoadCheckBox.Checked = ThisData.PN90Params.variableLoads;
        }

        /// <summary>
        /// Delegates all caption text for this control to LayoutSupport.ControlStateUpdater, using
        /// the owning extension.
        /// </summary>
        protected override void SetLayout_Common() { LayoutSupport.ControlStateUpdater.SetUserControlTexts((SteelConnectionExtension)ThisExtension, this); }
        /// <summary>
        /// Disposes the components container only on explicit disposal, then lets the base class
        /// release the remaining controls.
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
        /// Creates the controls, applies their layout and text from the resource file, and wires
        /// the three event handlers. All omega boxes and mi start with ClearText as the disable
        /// action and a 0.01 rounding increment; the category items come from the resource strings.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(PN90ParamsControl));
            this.LoadDistribiuteGroupBox = new System.Windows.Forms.GroupBox();
            this.AutomaticCalcCheckBox = new System.Windows.Forms.CheckBox();
            this.TensionGroupBox = new System.Windows.Forms.GroupBox();
            this.omegar3TensionIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.omegar2TensionIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.omegar1TensionIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.omegat3TensionIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.omegat2TensionIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.omegat1TensionIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.wr3TensionTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.wr2TensionTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.wr1TensionTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.wt3TensionTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.wt2TensionTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.wt1TensionTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.BendingGroupBox = new System.Windows.Forms.GroupBox();
            this.omegar4BendingIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.omegar3BendingIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.omegar2BendingIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.omegar1BendingIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.omegat4BendingIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.omegat3BendingIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.omegat2BendingIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.omegat1BendingIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.wr4BendingTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.wr3BendingTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.wr2BendingTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.wr1BendingTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.wt4BendingTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.wt3BendingTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.wt2BendingTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.wt1BendingTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.ConnCategoryLabel = new System.Windows.Forms.Label();
            this.FricFactorLabel = new System.Windows.Forms.Label();
            this.ConnCategoryComboBox = new System.Windows.Forms.ComboBox();
            this.miTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.ConditionalFactorLabel = new System.Windows.Forms.Label();
            this.alfasTextBox = new Autodesk.REX.Controls.REXEditBox();
            this.mikroIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.alphasIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.MultiLoadCheckBox = new System.Windows.Forms.CheckBox();
            this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
            this.LoadDistribiuteGroupBox.SuspendLayout();
            this.TensionGroupBox.SuspendLayout();
            this.BendingGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.SuspendLayout();
            // 
            // LoadDistribiuteGroupBox
            // 
            this.LoadDistribiuteGroupBox.Controls.Add(this.AutomaticCalcCheckBox);
            this.LoadDistribiuteGroupBox.Controls.Add(this.TensionGroupBox);
            this.LoadDistribiuteGroupBox.Controls.Add(this.BendingGroupBox);
            this.LoadDistribiuteGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.LoadDistribiuteGroupBox, "LoadDistribiuteGroupBox");
            this.LoadDistribiuteGroupBox.Name = "LoadDistribiuteGroupBox";
            this.LoadDistribiuteGroupBox.TabStop = false;
            // 
            // AutomaticCalcCheckBox
            // 
            resources.ApplyResources(this.AutomaticCalcCheckBox, "AutomaticCalcCheckBox");
            this.AutomaticCalcCheckBox.Name = "AutomaticCalcCheckBox";
            this.AutomaticCalcCheckBox.UseVisualStyleBackColor = true;
            this.AutomaticCalcCheckBox.CheckedChanged += new System.EventHandler(this.AutomaticCalcCheckBox_CheckedChanged);
            // 
            // TensionGroupBox
            // 
            this.TensionGroupBox.Controls.Add(this.omegar3TensionIndexLabel);
            this.TensionGroupBox.Controls.Add(this.omegar2TensionIndexLabel);
            this.TensionGroupBox.Controls.Add(this.omegar1TensionIndexLabel);
            this.TensionGroupBox.Controls.Add(this.omegat3TensionIndexLabel);
            this.TensionGroupBox.Controls.Add(this.omegat2TensionIndexLabel);
            this.TensionGroupBox.Controls.Add(this.omegat1TensionIndexLabel);
            this.TensionGroupBox.Controls.Add(this.wr3TensionTextBox);
            this.TensionGroupBox.Controls.Add(this.wr2TensionTextBox);
            this.TensionGroupBox.Controls.Add(this.wr1TensionTextBox);
            this.TensionGroupBox.Controls.Add(this.wt3TensionTextBox);
            this.TensionGroupBox.Controls.Add(this.wt2TensionTextBox);
            this.TensionGroupBox.Controls.Add(this.wt1TensionTextBox);
            this.TensionGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.TensionGroupBox, "TensionGroupBox");
            this.TensionGroupBox.Name = "TensionGroupBox";
            this.TensionGroupBox.TabStop = false;
            // 
            // omegar3TensionIndexLabel
            // 
            resources.ApplyResources(this.omegar3TensionIndexLabel, "omegar3TensionIndexLabel");
            this.omegar3TensionIndexLabel.IndexCoeff = 0.9;
            this.omegar3TensionIndexLabel.LeftAlign = false;
            this.omegar3TensionIndexLabel.Name = "omegar3TensionIndexLabel";
            // 
            // omegar2TensionIndexLabel
            // 
            resources.ApplyResources(this.omegar2TensionIndexLabel, "omegar2TensionIndexLabel");
            this.omegar2TensionIndexLabel.IndexCoeff = 0.9;
            this.omegar2TensionIndexLabel.LeftAlign = false;
            this.omegar2TensionIndexLabel.Name = "omegar2TensionIndexLabel";
            // 
            // omegar1TensionIndexLabel
            // 
            resources.ApplyResources(this.omegar1TensionIndexLabel, "omegar1TensionIndexLabel");
            this.omegar1TensionIndexLabel.IndexCoeff = 0.9;
            this.omegar1TensionIndexLabel.LeftAlign = false;
            this.omegar1TensionIndexLabel.Name = "omegar1TensionIndexLabel";
            // 
            // omegat3TensionIndexLabel
            // 
            resources.ApplyResources(this.omegat3TensionIndexLabel, "omegat3TensionIndexLabel");
            this.omegat3TensionIndexLabel.IndexCoeff = 0.9;
            this.omegat3TensionIndexLabel.LeftAlign = false;
            this.omegat3TensionIndexLabel.Name = "omegat3TensionIndexLabel";
            // 
            // omegat2TensionIndexLabel
            // 
            resources.ApplyResources(this.omegat2TensionIndexLabel, "omegat2TensionIndexLabel");
            this.omegat2TensionIndexLabel.IndexCoeff = 0.9;
            this.omegat2TensionIndexLabel.LeftAlign = false;
            this.omegat2TensionIndexLabel.Name = "omegat2TensionIndexLabel";
            // 
            // omegat1TensionIndexLabel
            // 
            resources.ApplyResources(this.omegat1TensionIndexLabel, "omegat1TensionIndexLabel");
            this.omegat1TensionIndexLabel.IndexCoeff = 0.9;
            this.omegat1TensionIndexLabel.LeftAlign = false;
            this.omegat1TensionIndexLabel.Name = "omegat1TensionIndexLabel";
            // 
            // wr3TensionTextBox
            // 
            this.wr3TensionTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.wr3TensionTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.wr3TensionTextBox.Complex = false;
            this.wr3TensionTextBox.ComplexSeparator = "\u00A0";
            this.wr3TensionTextBox.ComplexSpaceSeparator = false;
            this.wr3TensionTextBox.ComplexUnitOnEnd = false;
            this.wr3TensionTextBox.CorrectValue = "";
            this.wr3TensionTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.wr3TensionTextBox.Epsilon = 0D;
            this.wr3TensionTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.wr3TensionTextBox, "wr3TensionTextBox");
            this.wr3TensionTextBox.MaxTokens = 0;
            this.wr3TensionTextBox.MinTokens = 0;
            this.wr3TensionTextBox.Name = "wr3TensionTextBox";
            this.wr3TensionTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.wr3TensionTextBox.OriginalTextOnEnter = true;
            this.wr3TensionTextBox.RangeMax = 0D;
            this.wr3TensionTextBox.RangeMin = 0D;
            this.wr3TensionTextBox.RememberCorrect = true;
            this.wr3TensionTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.wr3TensionTextBox.RoundingIncrement = 0.01D;
            this.wr3TensionTextBox.Separator = ",";
            // 
            // wr2TensionTextBox
            // 
            this.wr2TensionTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.wr2TensionTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.wr2TensionTextBox.Complex = false;
            this.wr2TensionTextBox.ComplexSeparator = "\u00A0";
            this.wr2TensionTextBox.ComplexSpaceSeparator = false;
            this.wr2TensionTextBox.ComplexUnitOnEnd = false;
            this.wr2TensionTextBox.CorrectValue = "";
            this.wr2TensionTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.wr2TensionTextBox.Epsilon = 0D;
            this.wr2TensionTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.wr2TensionTextBox, "wr2TensionTextBox");
            this.wr2TensionTextBox.MaxTokens = 0;
            this.wr2TensionTextBox.MinTokens = 0;
            this.wr2TensionTextBox.Name = "wr2TensionTextBox";
            this.wr2TensionTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.wr2TensionTextBox.OriginalTextOnEnter = true;
            this.wr2TensionTextBox.RangeMax = 0D;
            this.wr2TensionTextBox.RangeMin = 0D;
            this.wr2TensionTextBox.RememberCorrect = true;
            this.wr2TensionTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.wr2TensionTextBox.RoundingIncrement = 0.01D;
            this.wr2TensionTextBox.Separator = ",";
            // 
            // wr1TensionTextBox
            // 
            this.wr1TensionTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.wr1TensionTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.wr1TensionTextBox.Complex = false;
            this.wr1TensionTextBox.ComplexSeparator = "\u00A0";
            this.wr1TensionTextBox.ComplexSpaceSeparator = false;
            this.wr1TensionTextBox.ComplexUnitOnEnd = false;
            this.wr1TensionTextBox.CorrectValue = "";
            this.wr1TensionTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.wr1TensionTextBox.Epsilon = 0D;
            this.wr1TensionTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.wr1TensionTextBox, "wr1TensionTextBox");
            this.wr1TensionTextBox.MaxTokens = 0;
            this.wr1TensionTextBox.MinTokens = 0;
            this.wr1TensionTextBox.Name = "wr1TensionTextBox";
            this.wr1TensionTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.wr1TensionTextBox.OriginalTextOnEnter = true;
            this.wr1TensionTextBox.RangeMax = 0D;
            this.wr1TensionTextBox.RangeMin = 0D;
            this.wr1TensionTextBox.RememberCorrect = true;
            this.wr1TensionTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.wr1TensionTextBox.RoundingIncrement = 0.01D;
            this.wr1TensionTextBox.Separator = ",";
            // 
            // wt3TensionTextBox
            // 
            this.wt3TensionTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.wt3TensionTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.wt3TensionTextBox.Complex = false;
            this.wt3TensionTextBox.ComplexSeparator = "\u00A0";
            this.wt3TensionTextBox.ComplexSpaceSeparator = false;
            this.wt3TensionTextBox.ComplexUnitOnEnd = false;
            this.wt3TensionTextBox.CorrectValue = "";
            this.wt3TensionTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.wt3TensionTextBox.Epsilon = 0D;
            this.wt3TensionTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.wt3TensionTextBox, "wt3TensionTextBox");
            this.wt3TensionTextBox.MaxTokens = 0;
            this.wt3TensionTextBox.MinTokens = 0;
            this.wt3TensionTextBox.Name = "wt3TensionTextBox";
            this.wt3TensionTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.wt3TensionTextBox.OriginalTextOnEnter = true;
            this.wt3TensionTextBox.RangeMax = 0D;
            this.wt3TensionTextBox.RangeMin = 0D;
            this.wt3TensionTextBox.RememberCorrect = true;
            this.wt3TensionTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.wt3TensionTextBox.RoundingIncrement = 0.01D;
            this.wt3TensionTextBox.Separator = ",";
            // 
            // wt2TensionTextBox
            // 
            this.wt2TensionTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.wt2TensionTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.wt2TensionTextBox.Complex = false;
            this.wt2TensionTextBox.ComplexSeparator = "\u00A0";
            this.wt2TensionTextBox.ComplexSpaceSeparator = false;
            this.wt2TensionTextBox.ComplexUnitOnEnd = false;
            this.wt2TensionTextBox.CorrectValue = "";
            this.wt2TensionTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.wt2TensionTextBox.Epsilon = 0D;
            this.wt2TensionTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.wt2TensionTextBox, "wt2TensionTextBox");
            this.wt2TensionTextBox.MaxTokens = 0;
            this.wt2TensionTextBox.MinTokens = 0;
            this.wt2TensionTextBox.Name = "wt2TensionTextBox";
            this.wt2TensionTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.wt2TensionTextBox.OriginalTextOnEnter = true;
            this.wt2TensionTextBox.RangeMax = 0D;
            this.wt2TensionTextBox.RangeMin = 0D;
            this.wt2TensionTextBox.RememberCorrect = true;
            this.wt2TensionTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.wt2TensionTextBox.RoundingIncrement = 0.01D;
            this.wt2TensionTextBox.Separator = ",";
            // 
            // wt1TensionTextBox
            // 
            this.wt1TensionTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.wt1TensionTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.wt1TensionTextBox.Complex = false;
            this.wt1TensionTextBox.ComplexSeparator = "\u00A0";
            this.wt1TensionTextBox.ComplexSpaceSeparator = false;
            this.wt1TensionTextBox.ComplexUnitOnEnd = false;
            this.wt1TensionTextBox.CorrectValue = "";
            this.wt1TensionTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.wt1TensionTextBox.Epsilon = 0D;
            this.wt1TensionTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.wt1TensionTextBox, "wt1TensionTextBox");
            this.wt1TensionTextBox.MaxTokens = 0;
            this.wt1TensionTextBox.MinTokens = 0;
            this.wt1TensionTextBox.Name = "wt1TensionTextBox";
            this.wt1TensionTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.wt1TensionTextBox.OriginalTextOnEnter = true;
            this.wt1TensionTextBox.RangeMax = 0D;
            this.wt1TensionTextBox.RangeMin = 0D;
            this.wt1TensionTextBox.RememberCorrect = true;
            this.wt1TensionTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.wt1TensionTextBox.RoundingIncrement = 0.01D;
            this.wt1TensionTextBox.Separator = ",";
            // 
            // BendingGroupBox
            // 
            this.BendingGroupBox.Controls.Add(this.omegar4BendingIndexLabel);
            this.BendingGroupBox.Controls.Add(this.omegar3BendingIndexLabel);
            this.BendingGroupBox.Controls.Add(this.omegar2BendingIndexLabel);
            this.BendingGroupBox.Controls.Add(this.omegar1BendingIndexLabel);
            this.BendingGroupBox.Controls.Add(this.omegat4BendingIndexLabel);
            this.BendingGroupBox.Controls.Add(this.omegat3BendingIndexLabel);
            this.BendingGroupBox.Controls.Add(this.omegat2BendingIndexLabel);
            this.BendingGroupBox.Controls.Add(this.omegat1BendingIndexLabel);
            this.BendingGroupBox.Controls.Add(this.wr4BendingTextBox);
            this.BendingGroupBox.Controls.Add(this.wr3BendingTextBox);
            this.BendingGroupBox.Controls.Add(this.wr2BendingTextBox);
            this.BendingGroupBox.Controls.Add(this.wr1BendingTextBox);
            this.BendingGroupBox.Controls.Add(this.wt4BendingTextBox);
            this.BendingGroupBox.Controls.Add(this.wt3BendingTextBox);
            this.BendingGroupBox.Controls.Add(this.wt2BendingTextBox);
            this.BendingGroupBox.Controls.Add(this.wt1BendingTextBox);
            this.BendingGroupBox.ForeColor = System.Drawing.SystemColors.ControlText;
            resources.ApplyResources(this.BendingGroupBox, "BendingGroupBox");
            this.BendingGroupBox.Name = "BendingGroupBox";
            this.BendingGroupBox.TabStop = false;
            // 
            // omegar4BendingIndexLabel
            // 
            resources.ApplyResources(this.omegar4BendingIndexLabel, "omegar4BendingIndexLabel");
            this.omegar4BendingIndexLabel.IndexCoeff = 0.9;
            this.omegar4BendingIndexLabel.LeftAlign = false;
            this.omegar4BendingIndexLabel.Name = "omegar4BendingIndexLabel";
            // 
            // omegar3BendingIndexLabel
            // 
            resources.ApplyResources(this.omegar3BendingIndexLabel, "omegar3BendingIndexLabel");
            this.omegar3BendingIndexLabel.IndexCoeff = 0.9;
            this.omegar3BendingIndexLabel.LeftAlign = false;
            this.omegar3BendingIndexLabel.Name = "omegar3BendingIndexLabel";
            // 
            // omegar2BendingIndexLabel
            // 
            resources.ApplyResources(this.omegar2BendingIndexLabel, "omegar2BendingIndexLabel");
            this.omegar2BendingIndexLabel.IndexCoeff = 0.9;
            this.omegar2BendingIndexLabel.LeftAlign = false;
            this.omegar2BendingIndexLabel.Name = "omegar2BendingIndexLabel";
            // 
            // omegar1BendingIndexLabel
            // 
            resources.ApplyResources(this.omegar1BendingIndexLabel, "omegar1BendingIndexLabel");
            this.omegar1BendingIndexLabel.IndexCoeff = 0.9;
            this.omegar1BendingIndexLabel.LeftAlign = false;
            this.omegar1BendingIndexLabel.Name = "omegar1BendingIndexLabel";
            // 
            // omegat4BendingIndexLabel
            // 
            resources.ApplyResources(this.omegat4BendingIndexLabel, "omegat4BendingIndexLabel");
            this.omegat4BendingIndexLabel.IndexCoeff = 0.9;
            this.omegat4BendingIndexLabel.LeftAlign = false;
            this.omegat4BendingIndexLabel.Name = "omegat4BendingIndexLabel";
            // 
            // omegat3BendingIndexLabel
            // 
            resources.ApplyResources(this.omegat3BendingIndexLabel, "omegat3BendingIndexLabel");
            this.omegat3BendingIndexLabel.IndexCoeff = 0.9;
            this.omegat3BendingIndexLabel.LeftAlign = false;
            this.omegat3BendingIndexLabel.Name = "omegat3BendingIndexLabel";
            // 
            // omegat2BendingIndexLabel
            // 
            resources.ApplyResources(this.omegat2BendingIndexLabel, "omegat2BendingIndexLabel");
            this.omegat2BendingIndexLabel.IndexCoeff = 0.9;
            this.omegat2BendingIndexLabel.LeftAlign = false;
            this.omegat2BendingIndexLabel.Name = "omegat2BendingIndexLabel";
            // 
            // omegat1BendingIndexLabel
            // 
            resources.ApplyResources(this.omegat1BendingIndexLabel, "omegat1BendingIndexLabel");
            this.omegat1BendingIndexLabel.IndexCoeff = 0.9;
            this.omegat1BendingIndexLabel.LeftAlign = false;
            this.omegat1BendingIndexLabel.Name = "omegat1BendingIndexLabel";
            // 
            // wr4BendingTextBox
            // 
            this.wr4BendingTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.wr4BendingTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.wr4BendingTextBox.Complex = false;
            this.wr4BendingTextBox.ComplexSeparator = "\u00A0";
            this.wr4BendingTextBox.ComplexSpaceSeparator = false;
            this.wr4BendingTextBox.ComplexUnitOnEnd = false;
            this.wr4BendingTextBox.CorrectValue = "";
            this.wr4BendingTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.wr4BendingTextBox.Epsilon = 0D;
            this.wr4BendingTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.wr4BendingTextBox, "wr4BendingTextBox");
            this.wr4BendingTextBox.MaxTokens = 0;
            this.wr4BendingTextBox.MinTokens = 0;
            this.wr4BendingTextBox.Name = "wr4BendingTextBox";
            this.wr4BendingTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.wr4BendingTextBox.OriginalTextOnEnter = true;
            this.wr4BendingTextBox.RangeMax = 0D;
            this.wr4BendingTextBox.RangeMin = 0D;
            this.wr4BendingTextBox.RememberCorrect = true;
            this.wr4BendingTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.wr4BendingTextBox.RoundingIncrement = 0.01D;
            this.wr4BendingTextBox.Separator = ",";
            // 
            // wr3BendingTextBox
            // 
            this.wr3BendingTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.wr3BendingTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.wr3BendingTextBox.Complex = false;
            this.wr3BendingTextBox.ComplexSeparator = "\u00A0";
            this.wr3BendingTextBox.ComplexSpaceSeparator = false;
            this.wr3BendingTextBox.ComplexUnitOnEnd = false;
            this.wr3BendingTextBox.CorrectValue = "";
            this.wr3BendingTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.wr3BendingTextBox.Epsilon = 0D;
            this.wr3BendingTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.wr3BendingTextBox, "wr3BendingTextBox");
            this.wr3BendingTextBox.MaxTokens = 0;
            this.wr3BendingTextBox.MinTokens = 0;
            this.wr3BendingTextBox.Name = "wr3BendingTextBox";
            this.wr3BendingTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.wr3BendingTextBox.OriginalTextOnEnter = true;
            this.wr3BendingTextBox.RangeMax = 0D;
            this.wr3BendingTextBox.RangeMin = 0D;
            this.wr3BendingTextBox.RememberCorrect = true;
            this.wr3BendingTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.wr3BendingTextBox.RoundingIncrement = 0.01D;
            this.wr3BendingTextBox.Separator = ",";
            // 
            // wr2BendingTextBox
            // 
            this.wr2BendingTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.wr2BendingTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.wr2BendingTextBox.Complex = false;
            this.wr2BendingTextBox.ComplexSeparator = "\u00A0";
            this.wr2BendingTextBox.ComplexSpaceSeparator = false;
            this.wr2BendingTextBox.ComplexUnitOnEnd = false;
            this.wr2BendingTextBox.CorrectValue = "";
            this.wr2BendingTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.wr2BendingTextBox.Epsilon = 0D;
            this.wr2BendingTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.wr2BendingTextBox, "wr2BendingTextBox");
            this.wr2BendingTextBox.MaxTokens = 0;
            this.wr2BendingTextBox.MinTokens = 0;
            this.wr2BendingTextBox.Name = "wr2BendingTextBox";
            this.wr2BendingTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.wr2BendingTextBox.OriginalTextOnEnter = true;
            this.wr2BendingTextBox.RangeMax = 0D;
            this.wr2BendingTextBox.RangeMin = 0D;
            this.wr2BendingTextBox.RememberCorrect = true;
            this.wr2BendingTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.wr2BendingTextBox.RoundingIncrement = 0.01D;
            this.wr2BendingTextBox.Separator = ",";
            // 
            // wr1BendingTextBox
            // 
            this.wr1BendingTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.wr1BendingTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.wr1BendingTextBox.Complex = false;
            this.wr1BendingTextBox.ComplexSeparator = "\u00A0";
            this.wr1BendingTextBox.ComplexSpaceSeparator = false;
            this.wr1BendingTextBox.ComplexUnitOnEnd = false;
            this.wr1BendingTextBox.CorrectValue = "";
            this.wr1BendingTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.wr1BendingTextBox.Epsilon = 0D;
            this.wr1BendingTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.wr1BendingTextBox, "wr1BendingTextBox");
            this.wr1BendingTextBox.MaxTokens = 0;
            this.wr1BendingTextBox.MinTokens = 0;
            this.wr1BendingTextBox.Name = "wr1BendingTextBox";
            this.wr1BendingTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.wr1BendingTextBox.OriginalTextOnEnter = true;
            this.wr1BendingTextBox.RangeMax = 0D;
            this.wr1BendingTextBox.RangeMin = 0D;
            this.wr1BendingTextBox.RememberCorrect = true;
            this.wr1BendingTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.wr1BendingTextBox.RoundingIncrement = 0.01D;
            this.wr1BendingTextBox.Separator = ",";
            // 
            // wt4BendingTextBox
            // 
            this.wt4BendingTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.wt4BendingTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.wt4BendingTextBox.Complex = false;
            this.wt4BendingTextBox.ComplexSeparator = "\u00A0";
            this.wt4BendingTextBox.ComplexSpaceSeparator = false;
            this.wt4BendingTextBox.ComplexUnitOnEnd = false;
            this.wt4BendingTextBox.CorrectValue = "";
            this.wt4BendingTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.wt4BendingTextBox.Epsilon = 0D;
            this.wt4BendingTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.wt4BendingTextBox, "wt4BendingTextBox");
            this.wt4BendingTextBox.MaxTokens = 0;
            this.wt4BendingTextBox.MinTokens = 0;
            this.wt4BendingTextBox.Name = "wt4BendingTextBox";
            this.wt4BendingTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.wt4BendingTextBox.OriginalTextOnEnter = true;
            this.wt4BendingTextBox.RangeMax = 0D;
            this.wt4BendingTextBox.RangeMin = 0D;
            this.wt4BendingTextBox.RememberCorrect = true;
            this.wt4BendingTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.wt4BendingTextBox.RoundingIncrement = 0.01D;
            this.wt4BendingTextBox.Separator = ",";
            // 
            // wt3BendingTextBox
            // 
            this.wt3BendingTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.wt3BendingTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.wt3BendingTextBox.Complex = false;
            this.wt3BendingTextBox.ComplexSeparator = "\u00A0";
            this.wt3BendingTextBox.ComplexSpaceSeparator = false;
            this.wt3BendingTextBox.ComplexUnitOnEnd = false;
            this.wt3BendingTextBox.CorrectValue = "";
            this.wt3BendingTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.wt3BendingTextBox.Epsilon = 0D;
            this.wt3BendingTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.wt3BendingTextBox, "wt3BendingTextBox");
            this.wt3BendingTextBox.MaxTokens = 0;
            this.wt3BendingTextBox.MinTokens = 0;
            this.wt3BendingTextBox.Name = "wt3BendingTextBox";
            this.wt3BendingTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.wt3BendingTextBox.OriginalTextOnEnter = true;
            this.wt3BendingTextBox.RangeMax = 0D;
            this.wt3BendingTextBox.RangeMin = 0D;
            this.wt3BendingTextBox.RememberCorrect = true;
            this.wt3BendingTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.wt3BendingTextBox.RoundingIncrement = 0.01D;
            this.wt3BendingTextBox.Separator = ",";
            // 
            // wt2BendingTextBox
            // 
            this.wt2BendingTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.wt2BendingTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.wt2BendingTextBox.Complex = false;
            this.wt2BendingTextBox.ComplexSeparator = "\u00A0";
            this.wt2BendingTextBox.ComplexSpaceSeparator = false;
            this.wt2BendingTextBox.ComplexUnitOnEnd = false;
            this.wt2BendingTextBox.CorrectValue = "";
            this.wt2BendingTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.wt2BendingTextBox.Epsilon = 0D;
            this.wt2BendingTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.wt2BendingTextBox, "wt2BendingTextBox");
            this.wt2BendingTextBox.MaxTokens = 0;
            this.wt2BendingTextBox.MinTokens = 0;
            this.wt2BendingTextBox.Name = "wt2BendingTextBox";
            this.wt2BendingTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.wt2BendingTextBox.OriginalTextOnEnter = true;
            this.wt2BendingTextBox.RangeMax = 0D;
            this.wt2BendingTextBox.RangeMin = 0D;
            this.wt2BendingTextBox.RememberCorrect = true;
            this.wt2BendingTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.wt2BendingTextBox.RoundingIncrement = 0.01D;
            this.wt2BendingTextBox.Separator = ",";
            // 
            // wt1BendingTextBox
            // 
            this.wt1BendingTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.wt1BendingTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.wt1BendingTextBox.Complex = false;
            this.wt1BendingTextBox.ComplexSeparator = "\u00A0";
            this.wt1BendingTextBox.ComplexSpaceSeparator = false;
            this.wt1BendingTextBox.ComplexUnitOnEnd = false;
            this.wt1BendingTextBox.CorrectValue = "";
            this.wt1BendingTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.wt1BendingTextBox.Epsilon = 0D;
            this.wt1BendingTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.wt1BendingTextBox, "wt1BendingTextBox");
            this.wt1BendingTextBox.MaxTokens = 0;
            this.wt1BendingTextBox.MinTokens = 0;
            this.wt1BendingTextBox.Name = "wt1BendingTextBox";
            this.wt1BendingTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.wt1BendingTextBox.OriginalTextOnEnter = true;
            this.wt1BendingTextBox.RangeMax = 0D;
            this.wt1BendingTextBox.RangeMin = 0D;
            this.wt1BendingTextBox.RememberCorrect = true;
            this.wt1BendingTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.wt1BendingTextBox.RoundingIncrement = 0.01D;
            this.wt1BendingTextBox.Separator = ",";
            // 
            // ConnCategoryLabel
            // 
            resources.ApplyResources(this.ConnCategoryLabel, "ConnCategoryLabel");
            this.ConnCategoryLabel.Name = "ConnCategoryLabel";
            // 
            // FricFactorLabel
            // 
            resources.ApplyResources(this.FricFactorLabel, "FricFactorLabel");
            this.FricFactorLabel.Name = "FricFactorLabel";
            // 
            // ConnCategoryComboBox
            // 
            this.ConnCategoryComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ConnCategoryComboBox.FormattingEnabled = true;
            this.ConnCategoryComboBox.Items.AddRange(new object[] {
            resources.GetString("ConnCategoryComboBox.Items"),
            resources.GetString("ConnCategoryComboBox.Items1"),
            resources.GetString("ConnCategoryComboBox.Items2")});
            resources.ApplyResources(this.ConnCategoryComboBox, "ConnCategoryComboBox");
            this.ConnCategoryComboBox.Name = "ConnCategoryComboBox";
            this.ConnCategoryComboBox.SelectedIndexChanged += new System.EventHandler(this.ConnCategoryComboBox_SelectedIndexChanged);
            // 
            // miTextBox
            // 
            this.miTextBox.BackColor = System.Drawing.Color.LightCoral;
            this.miTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.miTextBox.Complex = false;
            this.miTextBox.ComplexSeparator = "\u00A0";
            this.miTextBox.ComplexSpaceSeparator = false;
            this.miTextBox.ComplexUnitOnEnd = false;
            this.miTextBox.CorrectValue = "";
            this.miTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Decimal;
            this.miTextBox.Epsilon = 0D;
            this.miTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.miTextBox, "miTextBox");
            this.miTextBox.MaxTokens = 0;
            this.miTextBox.MinTokens = 0;
            this.miTextBox.Name = "miTextBox";
            this.miTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.miTextBox.OriginalTextOnEnter = true;
            this.miTextBox.RangeMax = 0D;
            this.miTextBox.RangeMin = 0D;
            this.miTextBox.RememberCorrect = true;
            this.miTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.miTextBox.RoundingIncrement = 0.01D;
            this.miTextBox.Separator = ",";
            // 
            // ConditionalFactorLabel
            // 
            resources.ApplyResources(this.ConditionalFactorLabel, "ConditionalFactorLabel");
            this.ConditionalFactorLabel.Name = "ConditionalFactorLabel";
            // 
            // alfasTextBox
            // 
            this.alfasTextBox.BackColor = System.Drawing.SystemColors.Window;
            this.alfasTextBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.alfasTextBox.Complex = false;
            this.alfasTextBox.ComplexSeparator = "\u00A0";
            this.alfasTextBox.ComplexSpaceSeparator = false;
            this.alfasTextBox.ComplexUnitOnEnd = false;
            this.alfasTextBox.CorrectValue = "";
            this.alfasTextBox.DataType = Autodesk.REX.Controls.Common.EControlType.Angle;
            this.alfasTextBox.Epsilon = 0D;
            this.alfasTextBox.InvalidCharacters = "";
            resources.ApplyResources(this.alfasTextBox, "alfasTextBox");
            this.alfasTextBox.MaxTokens = 0;
            this.alfasTextBox.MinTokens = 0;
            this.alfasTextBox.Name = "alfasTextBox";
            this.alfasTextBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.ClearText;
            this.alfasTextBox.OriginalTextOnEnter = true;
            this.alfasTextBox.RangeMax = 0D;
            this.alfasTextBox.RangeMin = 0D;
            this.alfasTextBox.RememberCorrect = true;
            this.alfasTextBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Rational;
            this.alfasTextBox.RoundingIncrement = 9.9999999999999993E-09D;
            this.alfasTextBox.Separator = ".";
            // 
            // mikroIndexLabel
            // 
            resources.ApplyResources(this.mikroIndexLabel, "mikroIndexLabel");
            this.mikroIndexLabel.IndexCoeff = 0.9;
            this.mikroIndexLabel.LeftAlign = false;
            this.mikroIndexLabel.Name = "mikroIndexLabel";
            // 
            // alphasIndexLabel
            // 
            resources.ApplyResources(this.alphasIndexLabel, "alphasIndexLabel");
            this.alphasIndexLabel.IndexCoeff = 0.9;
            this.alphasIndexLabel.LeftAlign = false;
            this.alphasIndexLabel.Name = "alphasIndexLabel";
            // 
            // MultiLoadCheckBox
            // 
            resources.ApplyResources(this.MultiLoadCheckBox, "MultiLoadCheckBox");
            this.MultiLoadCheckBox.Name = "MultiLoadCheckBox";
            this.MultiLoadCheckBox.UseVisualStyleBackColor = true;
            this.MultiLoadCheckBox.CheckedChanged += new System.EventHandler(this.MultiLoadCheckBox_CheckedChanged);
            // 
            // pictureBox
            // 
            this.pictureBox.BackColor = System.Drawing.Color.White;
            this.pictureBox.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBox.Image = global::REX.DSteelConnB2CEP.Properties.Resources.ParamsPn90Omega();
            resources.ApplyResources(this.pictureBox, "pictureBox");
            this.pictureBox.Name = "pictureBox";
            this.pictureBox.TabStop = false;
            // 
            // UserControlCodeParamsPN90
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pictureBox);
            this.Controls.Add(this.MultiLoadCheckBox);
            this.Controls.Add(this.alphasIndexLabel);
            this.Controls.Add(this.mikroIndexLabel);
            this.Controls.Add(this.alfasTextBox);
            this.Controls.Add(this.ConditionalFactorLabel);
            this.Controls.Add(this.miTextBox);
            this.Controls.Add(this.ConnCategoryComboBox);
            this.Controls.Add(this.FricFactorLabel);
            this.Controls.Add(this.ConnCategoryLabel);
            this.Controls.Add(this.LoadDistribiuteGroupBox);
            this.Name = "UserControlCodeParamsPN90";
            this.LoadDistribiuteGroupBox.ResumeLayout(false);
            this.LoadDistribiuteGroupBox.PerformLayout();
            this.TensionGroupBox.ResumeLayout(false);
            this.TensionGroupBox.PerformLayout();
            this.BendingGroupBox.ResumeLayout(false);
            this.BendingGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

    }
}
