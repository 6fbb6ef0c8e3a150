/*
 * Shows one column's geometry on a WinForms page and writes the user-entered parts back into the
 * extension's data object. InitializeFromSettings registers the boxes with the DFM unit manager
 * and loads the values. Until it has run, RefreshContent only applies the texts and SaveSettings
 * does nothing. LoadValues turns the stored values into what the boxes show, picks the section
 * boxes from the section type, and enables the section and column-height boxes only when
 * SectionEditable is true.
 */
using System;
using System.Windows.Forms;

using REX.Common;
using ColumnReinforcement.Calculation;
using ReinforcedColumn;

namespace ColumnSectionGeometry
{
    /// <summary>
    /// Page L1 in the BIM host: the geometry of the selected column. The section and the column
    /// height come from the model and are only shown; the element name and count, and the depths
    /// of the beam and the slab above the column (which the model does not give), are entered
    /// here. Unit handling goes through the extension's DFM, as on the other pages.
    /// </summary>
    internal class SectionGeometryControl : REXExtensionControl
    {
        private readonly ColumnReinforcementExtension extension;
        private readonly ColumnReinforcementData data;
        /// <summary>
        /// This is set true only at the end of InitializeFromSettings, so boxes that are not yet
        /// registered with the DFM are never loaded from RefreshContent or read by SaveSettings.
        /// </summary>
        private bool isInitialized;

        private GroupBox grpIdentification;
        private Label lblElementName;
        private Autodesk.REX.Controls.REXEditBox editElementName;
        private Label lblElementCount;
        private NumericUpDown numElementCount;
        private GroupBox grpSection;
        private Label lblSectionType;
        private Label lblSectionTypeValue;
        private Label lblSectionB;
        private Autodesk.REX.Controls.REXEditBox editSectionB;
        private Label lblSectionH;
        private Autodesk.REX.Controls.REXEditBox editSectionH;
        private Label lblSectionDiameter;
        private Autodesk.REX.Controls.REXEditBox editSectionDiameter;
        private GroupBox grpHeights;
        private Label lblHeightColumn;
        private Autodesk.REX.Controls.REXEditBox editHeightColumn;
        private Label lblHeightBeam;
        private Autodesk.REX.Controls.REXEditBox editHeightBeam;
        private Label lblHeightSlab;
        private Autodesk.REX.Controls.REXEditBox editHeightSlab;

        public SectionGeometryControl(REXExtension Ext)
            : base(Ext)
        {
            isInitialized = false;
            InitializeComponent();
            // The cast goes through object and throws InvalidCastException if ThisExtension is not
            // a ColumnReinforcementExtension.
            extension = (ColumnReinforcementExtension)(object)ThisExtension;
            data = extension.GetExtensionData();
        }

        /// <summary>Applies the page texts and shows the current geometry.</summary>
        public void RefreshContent()
        {
            ControlHelpers.ControlUtilities.ApplyUserControlLabels(extension, this);
            if (isInitialized) LoadValues();
        }

        /// <summary>Registers the boxes with their units and shows the stored geometry.</summary>
        public void InitializeFromSettings()
        {
            // The name box is registered without a unit because it holds text, read and written
            // through GetDataText and SetDataText.
            ThisExtension.DFM.AddUnitObject(editElementName);
            ThisExtension.DFM.AddUnitObject(editSectionB, REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            ThisExtension.DFM.AddUnitObject(editSectionH, REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            // The diameter box uses the section-diameter unit, while B and H use the
            // section-dimension unit.
            ThisExtension.DFM.AddUnitObject(editSectionDiameter, REX.Common.REXUnits.EnumUnits.Dimensions_SectionDiam, 1);
            ThisExtension.DFM.AddUnitObject(editHeightColumn, REX.Common.REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            ThisExtension.DFM.AddUnitObject(editHeightBeam, REX.Common.REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            ThisExtension.DFM.AddUnitObject(editHeightSlab, REX.Common.REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            // LoadValues runs before isInitialized becomes true, so it is called here directly and
            // not through RefreshContent.
            LoadValues();
            isInitialized = true;
        }

        /// <summary>Writes what the page lets the user enter back to the data; nothing before initialization.</summary>
        public void SaveSettings()
        {
            if (!isInitialized) return;
            // The name, the count and the beam and slab depths are written whatever
            // SectionEditable says.
            data.IdentData.Name = ThisExtension.DFM.GetDataText(editElementName);
            data.IdentData.Count = (int)numElementCount.Value;
            data.Geometry.H_beam = ThisExtension.DFM.GetDataBase(editHeightBeam);
            data.Geometry.H_slab = ThisExtension.DFM.GetDataBase(editHeightSlab);
            // With the default false, the section and column height in the data stay as the model
            // set them.
            if (!SectionEditable) return;
            data.Geometry.B = ThisExtension.DFM.GetDataBase(editSectionB);
            data.Geometry.H = ThisExtension.DFM.GetDataBase(editSectionH);
            // The box holds a diameter and the data a radius, so an entry of 400 stores Rad 200.
            // This also runs for rectangular sections, whose diameter box is hidden but still
            // read.
            data.Geometry.Rad = 0.5 * ThisExtension.DFM.GetDataBase(editSectionDiameter);
            data.Geometry.Height = ThisExtension.DFM.GetDataBase(editHeightColumn);
        }

        /// <summary>
        /// Whether the section and the column height are entered on the page (false: they come
        /// from the model and are only shown).
        /// </summary>
        protected virtual bool SectionEditable
        {
            // A subclass can override this to return true; LoadValues then enables the four boxes
            // and SaveSettings writes them.
            get { return false; }
        }

        /// <summary>
        /// Called from InitializeFromSettings and, after that, from every RefreshContent.
        /// </summary>
        private void LoadValues()
        {
            // SectType is stored as a number. A value with no enum member shows as digits in
            // lblSectionTypeValue and counts as not circular.
            REX.Common.Geometry.REXSectionType type = (REX.Common.Geometry.REXSectionType)data.Geometry.SectType;
            bool circular = type == REX.Common.Geometry.REXSectionType.CircularMassive || type == REX.Common.Geometry.REXSectionType.CircularHollow;

            ThisExtension.DFM.SetDataText(editElementName, data.IdentData.Name);
            // The count is clamped to the box's range of 1 to 10000, since NumericUpDown.Value
            // throws outside Minimum..Maximum. A stored 0 shows as 1, and the next SaveSettings
            // writes back 1.
            numElementCount.Value = Math.Max(numElementCount.Minimum, Math.Min(numElementCount.Maximum, data.IdentData.Count));
            lblSectionTypeValue.Text = type.ToString();
            ThisExtension.DFM.SetDataBase(editSectionB, data.Geometry.B);
            ThisExtension.DFM.SetDataBase(editSectionH, data.Geometry.H);
            // The data keeps the radius; the box shows the diameter.
            ThisExtension.DFM.SetDataBase(editSectionDiameter, 2.0 * data.Geometry.Rad);
            ThisExtension.DFM.SetDataBase(editHeightColumn, data.Geometry.Height);
            ThisExtension.DFM.SetDataBase(editHeightBeam, data.Geometry.H_beam);
            ThisExtension.DFM.SetDataBase(editHeightSlab, data.Geometry.H_slab);

            // This overrides the readOnly flags set in InitializeComponent, so the section and
            // column-height boxes follow SectionEditable only.
            editSectionB.Enabled = editSectionH.Enabled = editSectionDiameter.Enabled = editHeightColumn.Enabled = SectionEditable;
            // Each label is hidden together with its box, so no caption is left without a field.
            lblSectionB.Visible = editSectionB.Visible = !circular;
            lblSectionH.Visible = editSectionH.Visible = !circular;
            lblSectionDiameter.Visible = editSectionDiameter.Visible = circular;
        }

        private static Label NewLabel(string name, int x, int y)
        {
            Label label = new Label();
            label.Name = name;
            label.AutoSize = true;
            // The label sits 3 pixels below the row's y, so its text lines up with the box in that
            // row.
            label.Location = new System.Drawing.Point(x, y + 3);
            return label;
        }

        private static Autodesk.REX.Controls.REXEditBox NewEdit(string name, int x, int y, bool readOnly)
        {
            Autodesk.REX.Controls.REXEditBox edit = new Autodesk.REX.Controls.REXEditBox();
            edit.Name = name;
            edit.Location = new System.Drawing.Point(x, y);
            edit.Size = new System.Drawing.Size(100, 20);
            edit.Enabled = !readOnly;
            return edit;
        }

        /// <summary>
        /// The page is built in code, with captions at x 8, inputs at x 180 and rows 26 pixels
        /// apart. It runs in the constructor before the extension and data are fetched.
        /// </summary>
        private void InitializeComponent()
        {
            SuspendLayout();

            grpIdentification = new GroupBox();
            grpIdentification.Name = "grpIdentification";
            grpIdentification.Location = new System.Drawing.Point(6, 6);
            grpIdentification.Size = new System.Drawing.Size(300, 76);
            lblElementName = NewLabel("lblElementName", 8, 20);
            editElementName = NewEdit("editElementName", 180, 20, false);
            lblElementCount = NewLabel("lblElementCount", 8, 46);
            numElementCount = new NumericUpDown();
            numElementCount.Name = "numElementCount";
            numElementCount.Location = new System.Drawing.Point(180, 46);
            numElementCount.Size = new System.Drawing.Size(100, 20);
            numElementCount.Minimum = 1;
            numElementCount.Maximum = 10000;
            grpIdentification.Controls.AddRange(new Control[] { lblElementName, editElementName, lblElementCount, numElementCount });

            grpSection = new GroupBox();
            grpSection.Name = "grpSection";
            grpSection.Location = new System.Drawing.Point(6, 88);
            grpSection.Size = new System.Drawing.Size(300, 128);
            lblSectionType = NewLabel("lblSectionType", 8, 20);
            lblSectionTypeValue = NewLabel("lblSectionTypeValue", 180, 20);
            lblSectionB = NewLabel("lblSectionB", 8, 46);
            editSectionB = NewEdit("editSectionB", 180, 46, true);
            lblSectionH = NewLabel("lblSectionH", 8, 72);
            editSectionH = NewEdit("editSectionH", 180, 72, true);
            lblSectionDiameter = NewLabel("lblSectionDiameter", 8, 98);
            editSectionDiameter = NewEdit("editSectionDiameter", 180, 98, true);
            grpSection.Controls.AddRange(new Control[] { lblSectionType, lblSectionTypeValue, lblSectionB, editSectionB, lblSectionH, editSectionH, lblSectionDiameter, editSectionDiameter });

            grpHeights = new GroupBox();
            grpHeights.Name = "grpHeights";
            grpHeights.Location = new System.Drawing.Point(6, 222);
            grpHeights.Size = new System.Drawing.Size(300, 102);
            lblHeightColumn = NewLabel("lblHeightColumn", 8, 20);
            editHeightColumn = NewEdit("editHeightColumn", 180, 20, true);
            lblHeightBeam = NewLabel("lblHeightBeam", 8, 46);
            editHeightBeam = NewEdit("editHeightBeam", 180, 46, false);
            lblHeightSlab = NewLabel("lblHeightSlab", 8, 72);
            editHeightSlab = NewEdit("editHeightSlab", 180, 72, false);
            grpHeights.Controls.AddRange(new Control[] { lblHeightColumn, editHeightColumn, lblHeightBeam, editHeightBeam, lblHeightSlab, editHeightSlab });

            Controls.AddRange(new Control[] { grpIdentification, grpSection, grpHeights });
            Name = "SectionGeometryControl";
            Size = new System.Drawing.Size(312, 330);
            ResumeLayout(false);
        }
    }
}
