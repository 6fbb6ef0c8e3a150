/*
 * Edits the section geometry of a reinforced column: a section type picked from an image combo,
 * section dimensions, column, beam and slab heights, and an element name and count.
 * LoadSectionData fills the combo, reads the section type from the shared data object, enables the
 * fields that type uses, registers the edit boxes with ThisExtension.DFM and writes the stored
 * values into them, then sets dependent maxima. While isInitialized is false, the combo and DFM
 * event handlers return at once. Confirmed edits arrive through DFM.ControlUnitObjectOk and update
 * limits, and for heights also the data and the bars control. SaveSectionData copies every edit
 * value back into the data.
 */
#pragma warning disable 1591

namespace RsaSectionGeometry
{
    /// <summary>
    /// The extension and data references are fetched once in the constructor and shared by every
    /// method below.
    /// </summary>
    internal class SectionGeometryControl : REX.Common.REXExtensionControl
    {

        #region  MyMothods 

        /// <summary>
        /// Passes the extension and this control to ControlUtilities.ApplyUserControlLabels, which
        /// applies labels to this control's children.
        /// </summary>
        public void BindExtension()
        {
            ControlHelpers.ControlUtilities.ApplyUserControlLabels(extension,this);
        }

        /// <summary>
        /// Order matters. The combo must hold items before SelectedIndex is set.
        /// UpdateSectionLimits only touches enabled boxes and reads their current values, so it
        /// must follow both UpdateControlsForSectionType and SetupUnitObjects. The method can be
        /// called again, because the combo and image list are cleared before refilling.
        /// </summary>
        public void LoadSectionData()
        {
            // Cleared first so that setting SelectedIndex below does not run the combo handler.
            // That handler would write SectType back and reset the bar arrangement during a plain
            // load.
            isInitialized = false;
            FillSectionTypeCombo();
            sectionType = GetSectionTypeFromData();
            SelectSectionTypeInCombo();
            UpdateControlsForSectionType();
            SetupUnitObjects();
            // An empty name matches no edit box, so every enabled dependent maximum is
            // recalculated.
            UpdateSectionLimits("");
            UpdateBeamSlabLimits();
            isInitialized = true;
        }

        /// <summary>
        /// Margin in base units that keeps a dependent dimension strictly below its limit. For
        /// example, H = 0.5 gives h1 a maximum of 0.499. It is also the threshold above which a
        /// beam height counts as present in UpdateBeamSlabLimits.
        /// </summary>
        private double epsilon = 1.0E-3;

        /// <summary>
        /// True when the recursive search from this control's own Controls finds no enabled,
        /// evaluated edit box.
        /// </summary>
        public bool HasNoEnabledEdit()
        {
            return FindEnabledEdit(null) == null;
        }

        public Autodesk.REX.Controls.REXEditBox FindFirstEnabledEdit()
        {
            return FindEnabledEdit(null);
        }

        /// <summary>
        /// Depth-first search in collection order that returns the first enabled edit box whose
        /// state is not NotEvaluated, or null. A null argument starts at this control's Controls.
        /// The recursion is needed because the edit boxes sit inside the group boxes built in
        /// InitializeComponent.
        /// </summary>
        protected Autodesk.REX.Controls.REXEditBox FindEnabledEdit(System.Windows.Forms.Control.ControlCollection controls)
        {
            if(controls == null)
            {
                controls = Controls;
            }
            foreach(System.Windows.Forms.Control control in controls)
            {      
                if(control != null)
                {
                    Autodesk.REX.Controls.REXEditBox editBox;
                    editBox = control as Autodesk.REX.Controls.REXEditBox;
                    if(editBox != null && editBox.Enabled)
                    {
                        // An enabled box that has not been evaluated is skipped. The search then
                        // moves to the next sibling and does not look inside that box.
                        if(editBox.ControlState == Autodesk.REX.Controls.Common.EControlState.NotEvaluated)
                        {
                            continue;
                        }
                        else
                        {
                            return editBox;
                        }
                    }
                    else
                    {
                        // Covers both non-edit controls and disabled edit boxes. Only these are
                        // searched for nested children, and the first non-null hit ends the whole
                        // search.
                        if(control.Controls.Count > 0)
                        {
                            editBox = FindEnabledEdit(control.Controls);
                            if(editBox != null)
                            {
                                return editBox;
                            }
                        }
                    }
                }
            }
            return null;
        }


        /// <summary>
        /// Applies the extension's IsGeometryDefinition flag over a control subtree. When the flag
        /// is false, the element count, the section combo and every edit box below are disabled.
        /// When it is true, the enabled states chosen per section type are left as they are. The
        /// method recurses into every child collection and reads the flag again at each level.
        /// </summary>
        private void UpdateEditStates(System.Windows.Forms.Control.ControlCollection controlCollection)
        {
            bool isGeometryDefinition;
            isGeometryDefinition = ((ColumnReinforcement.Calculation.ColumnReinforcementExtension)(object)ThisExtension).IsGeometryDefinition();

            numElementCount.Enabled = isGeometryDefinition;
            cboimgSectionType.Enabled = isGeometryDefinition;

            foreach(System.Windows.Forms.Control control in controlCollection)
            {
                if(control != null)
                {
                    Autodesk.REX.Controls.REXEditBox editBox;
                    editBox = control as Autodesk.REX.Controls.REXEditBox;
                    if(editBox != null)
                    {
                        // The disable action is chosen from the state before this pass. Boxes that
                        // are enabled now, and the name box always, are set to show blank text
                        // once disabled. Boxes that are already disabled keep the standard text.
                        if(editBox.Enabled || editBox == editElementName)
                        {
                            editBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.BlankText;
                        }
                        else
                        {
                            editBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StandardText;
                        }

                        if(isGeometryDefinition)
                        {
                            // Self-assignment: the state set by UpdateControlsForSectionType stays
                            // unchanged.
                            editBox.Enabled = editBox.Enabled;
                        }
                        else
                        {
                            editBox.Enabled = false;
                        }
                    }
                    if(control.Controls.Count > 0)
                    {
                        UpdateEditStates(control.Controls);
                    }
                }
            }
        }

        /// <summary>
        /// Casts the stored integer straight to the enum with no range check. A value that matches
        /// no case leaves the combo at index 0 and keeps the current picture.
        /// </summary>
        private REX.Common.Geometry.REXSectionType GetSectionTypeFromData()
        {
            return (REX.Common.Geometry.REXSectionType)data.Geometry.SectType;
        }
        /// <summary>
        /// Reads every box, whether or not it is enabled for the current type. The diameter is
        /// stored as a radius: an entered 0.4 gives Rad = 0.2. The count and BarCount are cast to
        /// int, which truncates a fraction: 7.9 becomes 7. SectType is not written here;
        /// ApplySectionTypeChange writes it when the combo changes.
        /// </summary>
        public void SaveSectionData()
        {
            data.IdentData.Name = ThisExtension.DFM.GetDataText(editElementName);
            data.IdentData.Count = (int)numElementCount.Value;

            data.Geometry.B = ThisExtension.DFM.GetDataBase(editSectionB);
            data.Geometry.H = ThisExtension.DFM.GetDataBase(editSectionH);
            data.Geometry.h1 = ThisExtension.DFM.GetDataBase(editSectionH1);
            data.Geometry.l1 = ThisExtension.DFM.GetDataBase(editSectionL1);
            data.Geometry.l2 = ThisExtension.DFM.GetDataBase(editSectionL2);
            data.Geometry.Rad = 0.5 * ThisExtension.DFM.GetDataBase(editSectionDiameter);
            data.Geometry.Height = ThisExtension.DFM.GetDataBase(editHeightColumn);
            data.Geometry.H_beam = ThisExtension.DFM.GetDataBase(editHeightBeam);
            data.Geometry.H_slab = ThisExtension.DFM.GetDataBase(editHeightSlab);
            data.Geometry.h2 = ThisExtension.DFM.GetDataBase(editSectionH2);
            data.Geometry.BarCount = (int)editSectionN.GetValue();
        }

        /// <summary>
        /// This mapping from type to index must mirror cboimgSectionType_SelectedIndexChanged and
        /// the image order in FillSectionTypeCombo. Any type not listed selects index 0.
        /// </summary>
        private void SelectSectionTypeInCombo()
        {
            int intIndex;
            intIndex = 0;
            switch(sectionType)
            {
                case REX.Common.Geometry.REXSectionType.Rectangle:
                    intIndex = 0;
                    break;
                case REX.Common.Geometry.REXSectionType.CircularMassive:
                    intIndex = 1;
                    break;
                case REX.Common.Geometry.REXSectionType.ConcreteI:
                    intIndex = 2;
                    break;
                case REX.Common.Geometry.REXSectionType.ConcreteU:
                    intIndex = 3;
                    break;
                case REX.Common.Geometry.REXSectionType.ConcreteL:
                    intIndex = 4;
                    break;
                case REX.Common.Geometry.REXSectionType.CircularHollow:
                    intIndex = 5;
                    break;
                case REX.Common.Geometry.REXSectionType.CircularSlotted:
                    intIndex = 6;
                    break;
                case REX.Common.Geometry.REXSectionType.RectangularHollow:
                    intIndex = 7;
                    break;
            }
            cboimgSectionType.SelectedIndex = intIndex;
        }

        /// <summary>
        /// Registers each box with DFM under a unit category before setting its minimum and value.
        /// Section dimensions, the diameter and the three heights use separate categories, and the
        /// name box is registered with no unit. The diameter box shows 2 × Rad, which undoes the
        /// halving in SaveSectionData. The data is only read here.
        /// </summary>
        private void SetupUnitObjects()
        {
            ThisExtension.DFM.AddUnitObject(editElementName);
            ThisExtension.DFM.AddUnitObject(editSectionB,
                REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            ThisExtension.DFM.AddUnitObject(editSectionH,
                REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            ThisExtension.DFM.AddUnitObject(editSectionH1,
                REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            ThisExtension.DFM.AddUnitObject(editSectionL1,
                REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            ThisExtension.DFM.AddUnitObject(editSectionL2,
                REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            ThisExtension.DFM.AddUnitObject(editSectionDiameter,
                REX.Common.REXUnits.EnumUnits.Dimensions_SectionDiam, 1);
            ThisExtension.DFM.AddUnitObject(editHeightColumn,
                REX.Common.REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            ThisExtension.DFM.AddUnitObject(editHeightBeam,
                REX.Common.REXUnits.EnumUnits.Dimensions_StructureDim, 1);
            ThisExtension.DFM.AddUnitObject(editHeightSlab,
                REX.Common.REXUnits.EnumUnits.Dimensions_StructureDim, 1);

            ThisExtension.DFM.SetDataText(editElementName, data.IdentData.Name);

            double dblMinBase;

            // Minimum of 0.1 base units for B, H and the diameter. The secondary dimensions h1,
            // l1, l2 and h2 use the 0.02 minimum below.
            dblMinBase = 1.0000000000000001E-1;

            double dblMinBaseRO;

            dblMinBaseRO = 2E-2;


            // Each minimum is set before its value is written, so the stored value is applied
            // against the new lower bound.
            ThisExtension.DFM.SetBaseMinValue(editSectionB, true, dblMinBase);
            ThisExtension.DFM.SetDataBase(editSectionB, data.Geometry.B);
            ThisExtension.DFM.SetBaseMinValue(editSectionH, true, dblMinBase);
            ThisExtension.DFM.SetDataBase(editSectionH, data.Geometry.H);
            ThisExtension.DFM.SetBaseMinValue(editSectionH1, true, dblMinBaseRO);
            ThisExtension.DFM.SetDataBase(editSectionH1, data.Geometry.h1);
            ThisExtension.DFM.SetBaseMinValue(editSectionL1, true, dblMinBaseRO);
            ThisExtension.DFM.SetDataBase(editSectionL1, data.Geometry.l1);
            ThisExtension.DFM.SetBaseMinValue(editSectionL2, true, dblMinBaseRO);
            ThisExtension.DFM.SetDataBase(editSectionL2, data.Geometry.l2);
            ThisExtension.DFM.SetBaseMinValue(editSectionDiameter, true, dblMinBase);
            ThisExtension.DFM.SetDataBase(editSectionDiameter, 2.0 * data.Geometry.Rad);
            // The column height has a minimum of 0.2. Beam and slab heights may be 0, and a beam
            // height of 0 lifts the slab maximum in UpdateBeamSlabLimits.
            ThisExtension.DFM.SetBaseMinValue(editHeightColumn, true, 0.2);
            ThisExtension.DFM.SetDataBase(editHeightColumn, data.Geometry.Height);
            ThisExtension.DFM.SetBaseMinValue(editHeightBeam, true, 0.0);
            ThisExtension.DFM.SetDataBase(editHeightBeam, data.Geometry.H_beam);
            ThisExtension.DFM.SetBaseMinValue(editHeightSlab, true, 0.0);
            ThisExtension.DFM.SetDataBase(editHeightSlab, data.Geometry.H_slab);

            // Minimum and Maximum are set before Value, because NumericUpDown rejects a Value
            // outside its current range; the maximum is raised to a larger stored count. A stored
            // count of zero or less is shown as 1.
            numElementCount.Minimum = 1M;
            numElementCount.Maximum = System.Math.Max(1000M, data.IdentData.Count);
            if(data.IdentData.Count > 0)
            {
                numElementCount.Value = data.IdentData.Count;
            }
            else
            {
                numElementCount.Value = 1M;
            }


            // H2 and N follow the same order as the boxes above: register, then minimum, then
            // value. N is a plain number with a minimum of 5.
            ThisExtension.DFM.AddUnitObject(editSectionH2, REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
            ThisExtension.DFM.AddUnitObject(editSectionN, REX.Common.REXUnits.EnumUnits.Other_Number, 1);
            ThisExtension.DFM.SetBaseMinValue(editSectionH2, true, dblMinBaseRO);
            ThisExtension.DFM.SetDataBase(editSectionH2, data.Geometry.h2);
            ThisExtension.DFM.SetBaseMinValue(editSectionN, true, 5.0);
            ThisExtension.DFM.SetDataBase(editSectionN, data.Geometry.BarCount);
        }

        /// <summary>
        /// Rebuilds the image list in a fixed order and then adds one ImageComboItem per image
        /// index. Combo index, image index and the index used by both type mappings therefore stay
        /// identical. Clearing both lists first keeps repeated loads from adding duplicates.
        /// </summary>
        private void FillSectionTypeCombo()
        {
            imglistSectionType.Images.Clear();
            imglistSectionType.Images.Add(REX.DReinfColumn.Resources.Images.Images.ComboSectionRectangularBitmap());
            imglistSectionType.Images.Add(REX.DReinfColumn.Resources.Images.Images.ComboSectionRoundBitmap());
            imglistSectionType.Images.Add(REX.DReinfColumn.Resources.Images.Images.ComboSectionLBitmap());
            imglistSectionType.Images.Add(REX.DReinfColumn.Resources.Images.Images.ComboSectionTBitmap());
            imglistSectionType.Images.Add(REX.DReinfColumn.Resources.Images.Images.ComboSectionZBitmap());
            imglistSectionType.Images.Add(REX.DReinfColumn.Resources.Images.Images.ComboSectionNpBitmap());
            imglistSectionType.Images.Add(REX.DReinfColumn.Resources.Images.Images.ComboSectionC2Bitmap());
            imglistSectionType.Images.Add(REX.DReinfColumn.Resources.Images.Images.ComboSectionC4Bitmap());

            cboimgSectionType.Items.Clear();

            cboimgSectionType.SetImageList(imglistSectionType);

            int intIdx;

            // The item count comes from the image list the combo now holds, so adding a bitmap
            // above also adds an item.
            for(intIdx = 0; intIdx < cboimgSectionType.GetImageList().Images.Count; intIdx = intIdx + 1)
            {
                cboimgSectionType.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(intIdx));
            }
        }

        /// <summary>
        /// Enables fields per section type. The four types CircularMassive, CircularSlotted,
        /// RectangularHollow and CircularHollow use the diameter and disable B and H. I, U and L
        /// add h1 and l1. U and L also add l2 and h2. Only CircularHollow uses N. For example,
        /// ConcreteU leaves B, H, h1, l1, l2 and h2 enabled, with the diameter and N disabled.
        /// </summary>
        private void UpdateControlsForSectionType()
        {
            ColumnReinforcement.Calculation.ColumnReinforcementExtension columnExtension;
            columnExtension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)(object)ThisExtension;
            columnExtension.IsGeometryDefinition();

            bool enabled;

            enabled = (sectionType == REX.Common.Geometry.REXSectionType.CircularMassive) ||
                    (sectionType == REX.Common.Geometry.REXSectionType.CircularSlotted) ||
                    (sectionType == REX.Common.Geometry.REXSectionType.RectangularHollow) ||
                    (sectionType == REX.Common.Geometry.REXSectionType.CircularHollow);

            rilSectionDiameter.Enabled = enabled;
            editSectionDiameter.Enabled = enabled;

            rilSectionB.Enabled = !enabled;
            editSectionB.Enabled = !enabled;
            rilSectionH.Enabled = !enabled;
            editSectionH.Enabled = !enabled;

            enabled = (sectionType == REX.Common.Geometry.REXSectionType.ConcreteI) ||
                    (sectionType == REX.Common.Geometry.REXSectionType.ConcreteU) ||
                    (sectionType == REX.Common.Geometry.REXSectionType.ConcreteL);

            rilSectionH1.Enabled = enabled;
            editSectionH1.Enabled = enabled;
            rilSectionL1.Enabled = enabled;
            editSectionL1.Enabled = enabled;


            enabled = (sectionType == REX.Common.Geometry.REXSectionType.ConcreteU) ||
                    (sectionType == REX.Common.Geometry.REXSectionType.ConcreteL);

            rilSectionL2.Enabled = enabled;
            editSectionL2.Enabled = enabled;
            rilSectionH2.Enabled = enabled;
            editSectionH2.Enabled = enabled;


            enabled = sectionType == REX.Common.Geometry.REXSectionType.CircularHollow;

            rilSectionN.Enabled = enabled;
            editSectionN.Enabled = enabled;

            // Must come after the flags above. UpdateEditStates reads Enabled to choose each box's
            // disable action and may then force every box off.
            UpdateEditStates(Controls);
            UpdateGeometryPicture();

        }

        /// <summary>
        /// Sets one bitmap per section type. A type with no case keeps the previous picture.
        /// </summary>
        private void UpdateGeometryPicture()
        {
            switch (sectionType)
            {
                case REX.Common.Geometry.REXSectionType.Rectangle:
                    picGeometry.BackgroundImage = REX.DReinfColumn.Resources.Images.Images.ColumnRsaRShapeBitmap();
                    return;
                case REX.Common.Geometry.REXSectionType.CircularMassive:
                    picGeometry.BackgroundImage = REX.DReinfColumn.Resources.Images.Images.ColumnRsaCircShapeBitmap();
                    return;
                case REX.Common.Geometry.REXSectionType.ConcreteI:
                    picGeometry.BackgroundImage = REX.DReinfColumn.Resources.Images.Images.ColumnRsaLShapeBitmap();
                    return;
                case REX.Common.Geometry.REXSectionType.ConcreteU:
                    picGeometry.BackgroundImage = REX.DReinfColumn.Resources.Images.Images.ColumnRsaTShapeBitmap();
                    return;
                case REX.Common.Geometry.REXSectionType.ConcreteL:
                    picGeometry.BackgroundImage = REX.DReinfColumn.Resources.Images.Images.ColumnRsaZShapeBitmap();
                    return;
                case REX.Common.Geometry.REXSectionType.CircularHollow:
                    picGeometry.BackgroundImage = REX.DReinfColumn.Resources.Images.Images.ColumnRsaNpShapeBitmap();
                    return;
                case REX.Common.Geometry.REXSectionType.CircularSlotted:
                    picGeometry.BackgroundImage = REX.DReinfColumn.Resources.Images.Images.ColumnRsaC2ShapeBitmap();
                    return;
                case REX.Common.Geometry.REXSectionType.RectangularHollow:
                    picGeometry.BackgroundImage = REX.DReinfColumn.Resources.Images.Images.ColumnRsaC4ShapeBitmap();
                    return;
            }
        }



        /// <summary>
        /// Recalculates the maxima of dependent dimensions from the current values in the boxes.
        /// The argument is the name of the box just confirmed; that box's own maximum is skipped,
        /// since the values it depends on have not changed. An empty string recalculates every
        /// enabled box. Rectangle and the circular or hollow types set no maximum here.
        /// </summary>
        private void UpdateSectionLimits(string s)
        {
            switch (sectionType)
            {
                case REX.Common.Geometry.REXSectionType.ConcreteI:
                    if (s != editSectionH1.Name && editSectionH1.Enabled)
                    {
                        ThisExtension.DFM.SetBaseMaxValue(editSectionH1, true, ThisExtension.DFM.GetDataBase(editSectionH) - epsilon);
                    }
                    if (s != editSectionL1.Name && editSectionL1.Enabled)
                    {
                        ThisExtension.DFM.SetBaseMaxValue(editSectionL1, true, ThisExtension.DFM.GetDataBase(editSectionB) - epsilon);
                    }
                    break;
                case REX.Common.Geometry.REXSectionType.ConcreteU:
                    if (s != editSectionH1.Name && editSectionH1.Enabled)
                    {
                        ThisExtension.DFM.SetBaseMaxValue(editSectionH1, true, ThisExtension.DFM.GetDataBase(editSectionH) - epsilon);
                    }
                    if (s != editSectionL1.Name && editSectionL1.Enabled)
                    {
                        // For U, l1 and l2 share the width. With B = 0.6 and l2 = 0.2, the maximum
                        // of l1 is 0.6 − 0.2 − 0.001 = 0.399, and l2 is limited the same way by
                        // l1.
                        ThisExtension.DFM.SetBaseMaxValue(editSectionL1, true, ThisExtension.DFM.GetDataBase(editSectionB) - ThisExtension.DFM.GetDataBase(editSectionL2) - epsilon);
                    }
                    if (s != editSectionH2.Name && editSectionH2.Enabled)
                    {
                        ThisExtension.DFM.SetBaseMaxValue(editSectionH2, true, ThisExtension.DFM.GetDataBase(editSectionH) - epsilon);
                    }
                    if (s != editSectionL2.Name && editSectionL2.Enabled)
                    {
                        ThisExtension.DFM.SetBaseMaxValue(editSectionL2, true, ThisExtension.DFM.GetDataBase(editSectionB) - ThisExtension.DFM.GetDataBase(editSectionL1) - epsilon);
                    }
                    break;
                case REX.Common.Geometry.REXSectionType.ConcreteL:
                    if (s != editSectionH1.Name && editSectionH1.Enabled)
                    {
                        ThisExtension.DFM.SetBaseMaxValue(editSectionH1, true, ThisExtension.DFM.GetDataBase(editSectionH) - epsilon);
                    }
                    if (s != editSectionL1.Name && editSectionL1.Enabled)
                    {
                        ThisExtension.DFM.SetBaseMaxValue(editSectionL1, true, ThisExtension.DFM.GetDataBase(editSectionB) - epsilon);
                    }
                    if (s != editSectionH2.Name && editSectionH2.Enabled)
                    {
                        // For L, h2 is limited by the height left above h1. With H = 0.5 and h1 =
                        // 0.2, the maximum of h2 is 0.299.
                        ThisExtension.DFM.SetBaseMaxValue(editSectionH2, true, ThisExtension.DFM.GetDataBase(editSectionH) - ThisExtension.DFM.GetDataBase(editSectionH1) - epsilon);
                    }
                    if (s != editSectionL2.Name && editSectionL2.Enabled)
                    {
                        ThisExtension.DFM.SetBaseMaxValue(editSectionL2, true, ThisExtension.DFM.GetDataBase(editSectionB) - ThisExtension.DFM.GetDataBase(editSectionL1) - epsilon);
                    }
                    break;
            }
        }

        /// <summary>
        /// Recalculates both the beam and slab maxima, since an empty name never matches the beam
        /// box.
        /// </summary>
        private void UpdateBeamSlabLimits()
        {
            UpdateBeamSlabLimits("");
        }

        /// <summary>
        /// The beam maximum is the column height minus 0.05; a 3.0 column gives 2.95. This is
        /// skipped when the beam itself was just edited, because the column height has not changed.
        /// </summary>
        private void UpdateBeamSlabLimits(string text)
        {
            if (text != editHeightBeam.Name)
            {
                ThisExtension.DFM.SetBaseMaxValue(editHeightBeam, true, ThisExtension.DFM.GetDataBase(editHeightColumn) - 0.05);
            }

            // When the beam height is above epsilon, the slab is capped at the beam height: a 0.5
            // beam gives a slab maximum of 0.5. Otherwise the call passes false and 0 instead of a
            // limit.
            if (editHeightBeam.GetValue() > epsilon)
            {
                ThisExtension.DFM.SetBaseMaxValue(editHeightSlab, true, ThisExtension.DFM.GetDataBase(editHeightBeam));
            }
            else
            {
                ThisExtension.DFM.SetBaseMaxValue(editHeightSlab, false, 0);
            }
        }


        /// <summary>
        /// Does nothing during loading. Otherwise it stores the type as an int, the inverse of
        /// GetSectionTypeFromData. It then tells the bars and reinforcement-details controls, each
        /// of which the extension may return as null, so each is checked before use.
        /// </summary>
        private void ApplySectionTypeChange()
        {
            if (isInitialized)
            {
                data.Geometry.SectType = (int)sectionType;
                if (extension.GetBarsControl() != null)
                {
                    extension.GetBarsControl().ResetArrangement();
                }

                if (extension.GetReinfDetailsControl() != null)
                {
                    extension.GetReinfDetailsControl().UpdateMinimums();
                }
            }
        }


        /// <summary>
        /// Writes the three heights into the data at once, so the bars control sees them in
        /// UpdateDesignValue before SaveSectionData runs.
        /// </summary>
        private void ApplyHeightChange()
        {
            if (isInitialized)
            {
                data.Geometry.Height = ThisExtension.DFM.GetDataBase(editHeightColumn);
                data.Geometry.H_beam = ThisExtension.DFM.GetDataBase(editHeightBeam);
                data.Geometry.H_slab = ThisExtension.DFM.GetDataBase(editHeightSlab);
                if (extension.GetBarsControl() != null)
                {
                    extension.GetBarsControl().UpdateDesignValue();
                }
            }
        }
        /// <summary>
        /// Subscribed to DFM.ControlUnitObjectOk in the constructor. It ignores events during
        /// loading and any unit object that is not an edit box, then dispatches on the edit box's
        /// Name. Boxes with no matching branch, such as the slab height or the name, cause no
        /// action.
        /// </summary>
        private void OnUnitObjectOk(Autodesk.REX.Controls.Common.IUnitObject unitObject)
        {
            if (!isInitialized)
            {
                return;
            }

            if (!(unitObject is Autodesk.REX.Controls.REXEditBox))
            {
                return;
            }

            Autodesk.REX.Controls.REXEditBox editBoxBase;
            editBoxBase = (Autodesk.REX.Controls.REXEditBox)unitObject;
            if (editBoxBase.Name == editHeightColumn.Name)
            {
                OnColumnHeightChanged();
                return;
            }

            if (editBoxBase.Name == editHeightBeam.Name)
            {
                OnBeamHeightChanged();
                return;
            }

            if (editBoxBase.Name == editSectionB.Name)
            {
                UpdateSectionLimits(editSectionB.Name);
                return;
            }

            if (editBoxBase.Name == editSectionH.Name)
            {
                UpdateSectionLimits(editSectionH.Name);
                return;
            }

            if (editBoxBase.Name == editSectionH1.Name)
            {
                UpdateSectionLimits(editSectionH1.Name);
                return;
            }

            if (editBoxBase.Name == editSectionL1.Name)
            {
                UpdateSectionLimits(editSectionL1.Name);
                return;
            }

            if (editBoxBase.Name == editSectionL2.Name)
            {
                UpdateSectionLimits(editSectionL2.Name);
            }
        }

        /// <summary>
        /// A new column height changes the beam maximum, and through it the slab maximum, so both
        /// are recalculated before the heights are stored.
        /// </summary>
        private void OnColumnHeightChanged()
        {
            UpdateBeamSlabLimits();
            ApplyHeightChange();
        }

        /// <summary>
        /// Passing the beam's name skips its own maximum; only the slab maximum follows the new
        /// beam height.
        /// </summary>
        private void OnBeamHeightChanged()
        {
            UpdateBeamSlabLimits(editHeightBeam.Name);
            ApplyHeightChange();
        }

        /// <summary>
        /// Maps the selected index back to a type, the inverse of SelectSectionTypeInCombo. An
        /// index of −1 or one outside 0 to 7 leaves sectionType unchanged.
        /// </summary>
        private void cboimgSectionType_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (!isInitialized)
            {
                return;
            }

            switch (cboimgSectionType.SelectedIndex)
            {
                case 0:
                    sectionType = REX.Common.Geometry.REXSectionType.Rectangle;
                    break;
                case 1:
                    sectionType = REX.Common.Geometry.REXSectionType.CircularMassive;
                    break;
                case 2:
                    sectionType = REX.Common.Geometry.REXSectionType.ConcreteI;
                    break;
                case 3:
                    sectionType = REX.Common.Geometry.REXSectionType.ConcreteU;
                    break;
                case 4:
                    sectionType = REX.Common.Geometry.REXSectionType.ConcreteL;
                    break;
                case 5:
                    sectionType = REX.Common.Geometry.REXSectionType.CircularHollow;
                    break;
                case 6:
                    sectionType = REX.Common.Geometry.REXSectionType.CircularSlotted;
                    break;
                case 7:
                    sectionType = REX.Common.Geometry.REXSectionType.RectangularHollow;
                    break;
            }
            // Fields are enabled first, because UpdateSectionLimits only limits enabled boxes. The
            // change is written to the data and the bar arrangement is reset last.
            UpdateControlsForSectionType();
            UpdateSectionLimits("");
            ApplySectionTypeChange();
        }

        #endregion


        #region  RExtensionUser 
        /// <summary>
        /// Builds the child controls, takes their layout and text from resources, and wires the
        /// combo's SelectedIndexChanged handler. Most edit boxes go into grpDimensions and the name
        /// and count into grpIdentification. The image list is created in the components container,
        /// so Dispose releases it.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources;
            resources = new System.ComponentModel.ComponentResourceManager(typeof(SectionGeometryControl));
            editHeightBeam = new Autodesk.REX.Controls.REXEditBox();
            rilHeightBeam = new REX.Common.Engine.Controls.REXIndexLabel();
            rilHeightSlab = new REX.Common.Engine.Controls.REXIndexLabel();
            grpIdentification = new System.Windows.Forms.GroupBox();
            numElementCount = new System.Windows.Forms.NumericUpDown();
            editElementName = new Autodesk.REX.Controls.REXEditBox();
            lblElementCount = new System.Windows.Forms.Label();
            lblElementName = new System.Windows.Forms.Label();
            editHeightSlab = new Autodesk.REX.Controls.REXEditBox();
            rilHeightColumn = new REX.Common.Engine.Controls.REXIndexLabel();
            rilSectionL1 = new REX.Common.Engine.Controls.REXIndexLabel();
            editSectionL1 = new Autodesk.REX.Controls.REXEditBox();
            rilSectionL2 = new REX.Common.Engine.Controls.REXIndexLabel();
            editSectionL2 = new Autodesk.REX.Controls.REXEditBox();
            rilSectionH1 = new REX.Common.Engine.Controls.REXIndexLabel();
            editSectionH1 = new Autodesk.REX.Controls.REXEditBox();
            editSectionDiameter = new Autodesk.REX.Controls.REXEditBox();
            editHeightColumn = new Autodesk.REX.Controls.REXEditBox();
            editSectionH = new Autodesk.REX.Controls.REXEditBox();
            editSectionB = new Autodesk.REX.Controls.REXEditBox();
            grpDimensions = new System.Windows.Forms.GroupBox();
            rilSectionH2 = new REX.Common.Engine.Controls.REXIndexLabel();
            editSectionH2 = new Autodesk.REX.Controls.REXEditBox();
            rilSectionN = new REX.Common.Engine.Controls.REXIndexLabel();
            editSectionN = new Autodesk.REX.Controls.REXEditBox();
            rilSectionDiameter = new REX.Common.Engine.Controls.REXIndexLabel();
            rilSectionH = new REX.Common.Engine.Controls.REXIndexLabel();
            rilSectionB = new REX.Common.Engine.Controls.REXIndexLabel();
            lblSectionType = new System.Windows.Forms.Label();
            cboimgSectionType = new ImageComboControls.ImageComboBox();
            picGeometry = new Autodesk.REX.Controls.REXPictureBox();
            imglistSectionType = new System.Windows.Forms.ImageList(components);
            grpIdentification.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)numElementCount).BeginInit();
            grpDimensions.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)picGeometry).BeginInit();
            SuspendLayout();
            // 
            // editHeightBeam
            // 
            editHeightBeam.BackColor = System.Drawing.Color.LightCoral;
            editHeightBeam.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            editHeightBeam.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            editHeightBeam.Complex = false;
            editHeightBeam.ComplexSeparator = ",";
            editHeightBeam.ComplexSpaceSeparator = false;
            editHeightBeam.ComplexUnitOnEnd = false;
            editHeightBeam.CorrectValue = "";
            editHeightBeam.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            editHeightBeam.Epsilon = 0.0D;
            editHeightBeam.InvalidCharacters = "";
            resources.ApplyResources(editHeightBeam, "editHeightBeam");
            editHeightBeam.MaxTokens = 0;
            editHeightBeam.MinTokens = 0;
            editHeightBeam.Name = "editHeightBeam";
            editHeightBeam.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StandardText;
            editHeightBeam.OriginalTextOnEnter = false;
            editHeightBeam.RangeMax = 0.0D;
            editHeightBeam.RangeMin = 0.0D;
            editHeightBeam.RememberCorrect = false;
            editHeightBeam.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundToDecimal;
            editHeightBeam.RoundingIncrement = 0.01D;
            editHeightBeam.Separator = ".";
            editHeightBeam.Tag = "UC_StructureDim";
            // 
            // rilHeightBeam
            // 
            resources.ApplyResources(rilHeightBeam, "rilHeightBeam");
            rilHeightBeam.IndexCoeff = 0.9D;
            rilHeightBeam.LeftAlign = false;
            rilHeightBeam.Name = "rilHeightBeam";
            // 
            // rilHeightSlab
            // 
            resources.ApplyResources(rilHeightSlab, "rilHeightSlab");
            rilHeightSlab.IndexCoeff = 0.9D;
            rilHeightSlab.LeftAlign = false;
            rilHeightSlab.Name = "rilHeightSlab";
            // 
            // grpIdentification
            // 
            grpIdentification.Controls.Add(numElementCount);
            grpIdentification.Controls.Add(editElementName);
            grpIdentification.Controls.Add(lblElementCount);
            grpIdentification.Controls.Add(lblElementName);
            resources.ApplyResources(grpIdentification, "grpIdentification");
            grpIdentification.Name = "grpIdentification";
            grpIdentification.TabStop = false;
            // 
            // numElementCount
            // 
            resources.ApplyResources(numElementCount, "numElementCount");
            numElementCount.Name = "numElementCount";
            // 
            // editElementName
            // 
            editElementName.BackColor = System.Drawing.SystemColors.Window;
            editElementName.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            editElementName.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            editElementName.Complex = false;
            editElementName.ComplexSeparator = ",";
            editElementName.ComplexSpaceSeparator = false;
            editElementName.ComplexUnitOnEnd = false;
            editElementName.CorrectValue = "";
            editElementName.DataType = Autodesk.REX.Controls.Common.EControlType.Text;
            resources.ApplyResources(editElementName, "editElementName");
            editElementName.Epsilon = 0.0D;
            editElementName.InvalidCharacters = "";
            editElementName.MaxTokens = 0;
            editElementName.MinTokens = 0;
            editElementName.Name = "editElementName";
            editElementName.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.BlankText;
            editElementName.OriginalTextOnEnter = false;
            editElementName.RangeMax = 0.0D;
            editElementName.RangeMin = 0.0D;
            editElementName.ReadOnly = true;
            editElementName.RememberCorrect = false;
            editElementName.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundToDecimal;
            editElementName.RoundingIncrement = 1E-08D;
            editElementName.Separator = ".";
            // 
            // lblElementCount
            // 
            resources.ApplyResources(lblElementCount, "lblElementCount");
            lblElementCount.Name = "lblElementCount";
            // 
            // lblElementName
            // 
            resources.ApplyResources(lblElementName, "lblElementName");
            lblElementName.Name = "lblElementName";
            lblElementName.UseWaitCursor = true;
            // 
            // editHeightSlab
            // 
            editHeightSlab.BackColor = System.Drawing.Color.LightCoral;
            editHeightSlab.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            editHeightSlab.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            editHeightSlab.Complex = false;
            editHeightSlab.ComplexSeparator = ",";
            editHeightSlab.ComplexSpaceSeparator = false;
            editHeightSlab.ComplexUnitOnEnd = false;
            editHeightSlab.CorrectValue = "";
            editHeightSlab.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            editHeightSlab.Epsilon = 0.0D;
            editHeightSlab.InvalidCharacters = "";
            resources.ApplyResources(editHeightSlab, "editHeightSlab");
            editHeightSlab.MaxTokens = 0;
            editHeightSlab.MinTokens = 0;
            editHeightSlab.Name = "editHeightSlab";
            editHeightSlab.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StandardText;
            editHeightSlab.OriginalTextOnEnter = false;
            editHeightSlab.RangeMax = 0.0D;
            editHeightSlab.RangeMin = 0.0D;
            editHeightSlab.RememberCorrect = false;
            editHeightSlab.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundToDecimal;
            editHeightSlab.RoundingIncrement = 0.01D;
            editHeightSlab.Separator = ".";
            editHeightSlab.Tag = "UC_StructureDim";
            // 
            // rilHeightColumn
            // 
            resources.ApplyResources(rilHeightColumn, "rilHeightColumn");
            rilHeightColumn.IndexCoeff = 0.9D;
            rilHeightColumn.LeftAlign = false;
            rilHeightColumn.Name = "rilHeightColumn";
            // 
            // rilSectionL1
            // 
            resources.ApplyResources(rilSectionL1, "rilSectionL1");
            rilSectionL1.IndexCoeff = 0.9D;
            rilSectionL1.LeftAlign = false;
            rilSectionL1.Name = "rilSectionL1";
            // 
            // editSectionL1
            // 
            editSectionL1.BackColor = System.Drawing.Color.LightCoral;
            editSectionL1.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            editSectionL1.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            editSectionL1.Complex = false;
            editSectionL1.ComplexSeparator = ",";
            editSectionL1.ComplexSpaceSeparator = false;
            editSectionL1.ComplexUnitOnEnd = false;
            editSectionL1.CorrectValue = "";
            editSectionL1.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            editSectionL1.Epsilon = 0.0D;
            editSectionL1.InvalidCharacters = "";
            resources.ApplyResources(editSectionL1, "editSectionL1");
            editSectionL1.MaxTokens = 0;
            editSectionL1.MinTokens = 0;
            editSectionL1.Name = "editSectionL1";
            editSectionL1.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StandardText;
            editSectionL1.OriginalTextOnEnter = false;
            editSectionL1.RangeMax = 0.0D;
            editSectionL1.RangeMin = 0.0D;
            editSectionL1.RememberCorrect = false;
            editSectionL1.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundToDecimal;
            editSectionL1.RoundingIncrement = 0.01D;
            editSectionL1.Separator = ".";
            editSectionL1.Tag = "UC_SectionDim";
            // 
            // rilSectionL2
            // 
            resources.ApplyResources(rilSectionL2, "rilSectionL2");
            rilSectionL2.IndexCoeff = 0.9D;
            rilSectionL2.LeftAlign = false;
            rilSectionL2.Name = "rilSectionL2";
            // 
            // editSectionL2
            // 
            editSectionL2.BackColor = System.Drawing.Color.LightCoral;
            editSectionL2.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            editSectionL2.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            editSectionL2.Complex = false;
            editSectionL2.ComplexSeparator = ",";
            editSectionL2.ComplexSpaceSeparator = false;
            editSectionL2.ComplexUnitOnEnd = false;
            editSectionL2.CorrectValue = "";
            editSectionL2.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            editSectionL2.Epsilon = 0.0D;
            editSectionL2.InvalidCharacters = "";
            resources.ApplyResources(editSectionL2, "editSectionL2");
            editSectionL2.MaxTokens = 0;
            editSectionL2.MinTokens = 0;
            editSectionL2.Name = "editSectionL2";
            editSectionL2.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StandardText;
            editSectionL2.OriginalTextOnEnter = false;
            editSectionL2.RangeMax = 0.0D;
            editSectionL2.RangeMin = 0.0D;
            editSectionL2.RememberCorrect = false;
            editSectionL2.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundToDecimal;
            editSectionL2.RoundingIncrement = 0.01D;
            editSectionL2.Separator = ".";
            editSectionL2.Tag = "UC_SectionDim";
            // 
            // rilSectionH1
            // 
            resources.ApplyResources(rilSectionH1, "rilSectionH1");
            rilSectionH1.IndexCoeff = 0.9D;
            rilSectionH1.LeftAlign = false;
            rilSectionH1.Name = "rilSectionH1";
            // 
            // editSectionH1
            // 
            editSectionH1.BackColor = System.Drawing.Color.LightCoral;
            editSectionH1.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            editSectionH1.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            editSectionH1.Complex = false;
            editSectionH1.ComplexSeparator = ",";
            editSectionH1.ComplexSpaceSeparator = false;
            editSectionH1.ComplexUnitOnEnd = false;
            editSectionH1.CorrectValue = "";
            editSectionH1.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            editSectionH1.Epsilon = 0.0D;
            editSectionH1.InvalidCharacters = "";
            resources.ApplyResources(editSectionH1, "editSectionH1");
            editSectionH1.MaxTokens = 0;
            editSectionH1.MinTokens = 0;
            editSectionH1.Name = "editSectionH1";
            editSectionH1.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StandardText;
            editSectionH1.OriginalTextOnEnter = false;
            editSectionH1.RangeMax = 0.0D;
            editSectionH1.RangeMin = 0.0D;
            editSectionH1.RememberCorrect = false;
            editSectionH1.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundToDecimal;
            editSectionH1.RoundingIncrement = 0.01D;
            editSectionH1.Separator = ".";
            editSectionH1.Tag = "UC_SectionDim";
            // 
            // editSectionDiameter
            // 
            editSectionDiameter.BackColor = System.Drawing.Color.LightCoral;
            editSectionDiameter.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            editSectionDiameter.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            editSectionDiameter.Complex = false;
            editSectionDiameter.ComplexSeparator = ",";
            editSectionDiameter.ComplexSpaceSeparator = false;
            editSectionDiameter.ComplexUnitOnEnd = false;
            editSectionDiameter.CorrectValue = "";
            editSectionDiameter.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            editSectionDiameter.Epsilon = 0.0D;
            editSectionDiameter.InvalidCharacters = "";
            resources.ApplyResources(editSectionDiameter, "editSectionDiameter");
            editSectionDiameter.MaxTokens = 0;
            editSectionDiameter.MinTokens = 0;
            editSectionDiameter.Name = "editSectionDiameter";
            editSectionDiameter.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StandardText;
            editSectionDiameter.OriginalTextOnEnter = false;
            editSectionDiameter.RangeMax = 0.0D;
            editSectionDiameter.RangeMin = 0.0D;
            editSectionDiameter.RememberCorrect = false;
            editSectionDiameter.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundToDecimal;
            editSectionDiameter.RoundingIncrement = 0.01D;
            editSectionDiameter.Separator = ".";
            editSectionDiameter.Tag = "UC_SectionDim";
            // 
            // editHeightColumn
            // 
            editHeightColumn.BackColor = System.Drawing.Color.LightCoral;
            editHeightColumn.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            editHeightColumn.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            editHeightColumn.Complex = false;
            editHeightColumn.ComplexSeparator = ",";
            editHeightColumn.ComplexSpaceSeparator = false;
            editHeightColumn.ComplexUnitOnEnd = false;
            editHeightColumn.CorrectValue = "";
            editHeightColumn.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            editHeightColumn.Epsilon = 0.0D;
            editHeightColumn.InvalidCharacters = "";
            resources.ApplyResources(editHeightColumn, "editHeightColumn");
            editHeightColumn.MaxTokens = 0;
            editHeightColumn.MinTokens = 0;
            editHeightColumn.Name = "editHeightColumn";
            editHeightColumn.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StandardText;
            editHeightColumn.OriginalTextOnEnter = false;
            editHeightColumn.RangeMax = 0.0D;
            editHeightColumn.RangeMin = 0.0D;
            editHeightColumn.RememberCorrect = false;
            editHeightColumn.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundToDecimal;
            editHeightColumn.RoundingIncrement = 0.01D;
            editHeightColumn.Separator = ".";
            editHeightColumn.Tag = "UC_StructureDim";
            // 
            // editSectionH
            // 
            editSectionH.BackColor = System.Drawing.Color.LightCoral;
            editSectionH.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            editSectionH.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            editSectionH.Complex = false;
            editSectionH.ComplexSeparator = ",";
            editSectionH.ComplexSpaceSeparator = false;
            editSectionH.ComplexUnitOnEnd = false;
            editSectionH.CorrectValue = "";
            editSectionH.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            editSectionH.Epsilon = 0.0D;
            editSectionH.InvalidCharacters = "";
            resources.ApplyResources(editSectionH, "editSectionH");
            editSectionH.MaxTokens = 0;
            editSectionH.MinTokens = 0;
            editSectionH.Name = "editSectionH";
            editSectionH.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StandardText;
            editSectionH.OriginalTextOnEnter = false;
            editSectionH.RangeMax = 0.0D;
            editSectionH.RangeMin = 0.0D;
            editSectionH.RememberCorrect = false;
            editSectionH.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundToDecimal;
            editSectionH.RoundingIncrement = 0.01D;
            editSectionH.Separator = ".";
            editSectionH.Tag = "UC_SectionDim";
            // 
            // editSectionB
            // 
            editSectionB.BackColor = System.Drawing.Color.LightCoral;
            editSectionB.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            editSectionB.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            editSectionB.Complex = false;
            editSectionB.ComplexSeparator = ",";
            editSectionB.ComplexSpaceSeparator = false;
            editSectionB.ComplexUnitOnEnd = false;
            editSectionB.CorrectValue = "";
            editSectionB.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            editSectionB.Epsilon = 0.0D;
            editSectionB.InvalidCharacters = "";
            resources.ApplyResources(editSectionB, "editSectionB");
            editSectionB.MaxTokens = 0;
            editSectionB.MinTokens = 0;
            editSectionB.Name = "editSectionB";
            editSectionB.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StandardText;
            editSectionB.OriginalTextOnEnter = false;
            editSectionB.RangeMax = 0.0D;
            editSectionB.RangeMin = 0.0D;
            editSectionB.RememberCorrect = false;
            editSectionB.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundToDecimal;
            editSectionB.RoundingIncrement = 0.01D;
            editSectionB.Separator = ".";
            editSectionB.Tag = "UC_SectionDim";
            // 
            // grpDimensions
            // 
            grpDimensions.Controls.Add(rilSectionH2);
            grpDimensions.Controls.Add(editSectionH2);
            grpDimensions.Controls.Add(rilSectionN);
            grpDimensions.Controls.Add(editSectionN);
            grpDimensions.Controls.Add(rilSectionDiameter);
            grpDimensions.Controls.Add(rilSectionH);
            grpDimensions.Controls.Add(rilSectionB);
            grpDimensions.Controls.Add(lblSectionType);
            grpDimensions.Controls.Add(cboimgSectionType);
            grpDimensions.Controls.Add(rilHeightBeam);
            grpDimensions.Controls.Add(editHeightBeam);
            grpDimensions.Controls.Add(rilHeightSlab);
            grpDimensions.Controls.Add(editHeightSlab);
            grpDimensions.Controls.Add(rilHeightColumn);
            grpDimensions.Controls.Add(rilSectionL1);
            grpDimensions.Controls.Add(editSectionL1);
            grpDimensions.Controls.Add(rilSectionL2);
            grpDimensions.Controls.Add(editSectionL2);
            grpDimensions.Controls.Add(rilSectionH1);
            grpDimensions.Controls.Add(editSectionH1);
            grpDimensions.Controls.Add(editSectionDiameter);
            grpDimensions.Controls.Add(editHeightColumn);
            grpDimensions.Controls.Add(editSectionH);
            grpDimensions.Controls.Add(editSectionB);
            resources.ApplyResources(grpDimensions, "grpDimensions");
            grpDimensions.Name = "grpDimensions";
            grpDimensions.TabStop = false;
            // 
            // rilSectionH2
            // 
            resources.ApplyResources(rilSectionH2, "rilSectionH2");
            rilSectionH2.IndexCoeff = 0.9D;
            rilSectionH2.LeftAlign = false;
            rilSectionH2.Name = "rilSectionH2";
            // 
            // editSectionH2
            // 
            editSectionH2.BackColor = System.Drawing.Color.LightCoral;
            editSectionH2.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            editSectionH2.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            editSectionH2.Complex = false;
            editSectionH2.ComplexSeparator = ",";
            editSectionH2.ComplexSpaceSeparator = false;
            editSectionH2.ComplexUnitOnEnd = false;
            editSectionH2.CorrectValue = "";
            editSectionH2.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            editSectionH2.Epsilon = 0.0D;
            editSectionH2.InvalidCharacters = "";
            resources.ApplyResources(editSectionH2, "editSectionH2");
            editSectionH2.MaxTokens = 0;
            editSectionH2.MinTokens = 0;
            editSectionH2.Name = "editSectionH2";
            editSectionH2.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StandardText;
            editSectionH2.OriginalTextOnEnter = false;
            editSectionH2.RangeMax = 0.0D;
            editSectionH2.RangeMin = 0.0D;
            editSectionH2.RememberCorrect = false;
            editSectionH2.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundToDecimal;
            editSectionH2.RoundingIncrement = 0.01D;
            editSectionH2.Separator = ".";
            editSectionH2.Tag = "UC_SectionDim";
            // 
            // rilSectionN
            // 
            resources.ApplyResources(rilSectionN, "rilSectionN");
            rilSectionN.IndexCoeff = 0.9D;
            rilSectionN.LeftAlign = false;
            rilSectionN.Name = "rilSectionN";
            // 
            // editSectionN
            // 
            editSectionN.BackColor = System.Drawing.Color.LightCoral;
            editSectionN.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            editSectionN.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            editSectionN.Complex = false;
            editSectionN.ComplexSeparator = ",";
            editSectionN.ComplexSpaceSeparator = false;
            editSectionN.ComplexUnitOnEnd = false;
            editSectionN.CorrectValue = "";
            editSectionN.DataType = Autodesk.REX.Controls.Common.EControlType.Double;
            editSectionN.Epsilon = 0.0D;
            editSectionN.InvalidCharacters = "";
            resources.ApplyResources(editSectionN, "editSectionN");
            editSectionN.MaxTokens = 0;
            editSectionN.MinTokens = 0;
            editSectionN.Name = "editSectionN";
            editSectionN.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.StandardText;
            editSectionN.OriginalTextOnEnter = false;
            editSectionN.RangeMax = 0.0D;
            editSectionN.RangeMin = 0.0D;
            editSectionN.RememberCorrect = false;
            editSectionN.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundToDecimal;
            editSectionN.RoundingIncrement = 0.01D;
            editSectionN.Separator = ".";
            editSectionN.Tag = "UC_SectionDim";
            // 
            // rilSectionDiameter
            // 
            rilSectionDiameter.IndexCoeff = 0.9D;
            rilSectionDiameter.LeftAlign = false;
            resources.ApplyResources(rilSectionDiameter, "rilSectionDiameter");
            rilSectionDiameter.Name = "rilSectionDiameter";
            // 
            // rilSectionH
            // 
            rilSectionH.IndexCoeff = 0.9D;
            rilSectionH.LeftAlign = false;
            resources.ApplyResources(rilSectionH, "rilSectionH");
            rilSectionH.Name = "rilSectionH";
            // 
            // rilSectionB
            // 
            rilSectionB.IndexCoeff = 0.9D;
            rilSectionB.LeftAlign = false;
            resources.ApplyResources(rilSectionB, "rilSectionB");
            rilSectionB.Name = "rilSectionB";
            // 
            // lblSectionType
            // 
            resources.ApplyResources(lblSectionType, "lblSectionType");
            lblSectionType.Name = "lblSectionType";
            // 
            // cboimgSectionType
            // 
            cboimgSectionType.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            cboimgSectionType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            cboimgSectionType.FormattingEnabled = true;
            resources.ApplyResources(cboimgSectionType, "cboimgSectionType");
            cboimgSectionType.Name = "cboimgSectionType";
            cboimgSectionType.SelectedIndexChanged += cboimgSectionType_SelectedIndexChanged;
            // 
            // picGeometry
            // 
            picGeometry.BackColor = System.Drawing.Color.White;
            resources.ApplyResources(picGeometry, "picGeometry");
            picGeometry.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            picGeometry.InitialImage = null;
            picGeometry.Name = "picGeometry";
            picGeometry.TabStop = false;
            // 
            // imglistSectionType
            // 
            imglistSectionType.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
            resources.ApplyResources(imglistSectionType, "imglistSectionType");
            imglistSectionType.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // SectionGeometryControl
            // 
            resources.ApplyResources(this, "$this");
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            Controls.Add(grpIdentification);
            Controls.Add(grpDimensions);
            Controls.Add(picGeometry);
            Name = "UserControlGeomRSA";
            grpIdentification.ResumeLayout(false);
            grpIdentification.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)numElementCount).EndInit();
            grpDimensions.ResumeLayout(false);
            grpDimensions.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)picGeometry).EndInit();
            ResumeLayout(false);
        }

        /// <summary>
        /// Disposes the components container, which owns the image list, then lets the base class
        /// dispose the controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if(disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The controls must exist before the extension, data and event subscription are set up.
        /// The fields stay empty until LoadSectionData is called separately, and the handlers do
        /// nothing until then.
        /// </summary>
        public SectionGeometryControl(REX.Common.REXExtension Ext) : base(Ext)
        {
            isInitialized = false;
            InitializeComponent();
            // The base-class ThisExtension is cast through object to the column extension. The
            // cast throws if the passed extension is of another type.
            extension = (ColumnReinforcement.Calculation.ColumnReinforcementExtension)(object)ThisExtension;
            data = extension.GetExtensionData();
            ThisExtension.DFM.ControlUnitObjectOk += OnUnitObjectOk;
        }


        /// <summary>
        /// Gate checked by the combo handler, OnUnitObjectOk and the Apply methods. It is true only
        /// after LoadSectionData has completed.
        /// </summary>
        private bool isInitialized;
        private ColumnReinforcement.Calculation.ColumnReinforcementExtension extension;
        /// <summary>
        /// Shared data object from the extension. LoadSectionData reads it, while SaveSectionData
        /// and the Apply methods write it.
        /// </summary>
        private ReinforcedColumn.ColumnReinforcementData data;
        /// <summary>
        /// The current section type, loaded from data.Geometry.SectType or taken from the combo
        /// index. ApplySectionTypeChange copies it back.
        /// </summary>
        private REX.Common.Geometry.REXSectionType sectionType;

        /// <summary>
        /// Container that owns non-control components such as imglistSectionType; it is disposed in
        /// Dispose.
        /// </summary>
        private System.ComponentModel.IContainer components;
        private Autodesk.REX.Controls.REXEditBox editHeightBeam;
        private REX.Common.Engine.Controls.REXIndexLabel rilHeightBeam;
        private REX.Common.Engine.Controls.REXIndexLabel rilHeightSlab;
        private System.Windows.Forms.GroupBox grpIdentification;
        private Autodesk.REX.Controls.REXEditBox editElementName;
        private System.Windows.Forms.Label lblElementCount;
        private System.Windows.Forms.Label lblElementName;
        private Autodesk.REX.Controls.REXEditBox editHeightSlab;
        private REX.Common.Engine.Controls.REXIndexLabel rilHeightColumn;
        private REX.Common.Engine.Controls.REXIndexLabel rilSectionL1;
        private Autodesk.REX.Controls.REXEditBox editSectionL1;
        private REX.Common.Engine.Controls.REXIndexLabel rilSectionL2;
        private Autodesk.REX.Controls.REXEditBox editSectionL2;
        private REX.Common.Engine.Controls.REXIndexLabel rilSectionH1;
        private Autodesk.REX.Controls.REXEditBox editSectionH1;
        private Autodesk.REX.Controls.REXEditBox editSectionDiameter;
        private Autodesk.REX.Controls.REXEditBox editHeightColumn;
        private Autodesk.REX.Controls.REXEditBox editSectionH;
        private Autodesk.REX.Controls.REXEditBox editSectionB;
        private System.Windows.Forms.GroupBox grpDimensions;
        private Autodesk.REX.Controls.REXPictureBox picGeometry;
        private ImageComboControls.ImageComboBox cboimgSectionType;
        private System.Windows.Forms.Label lblSectionType;
        private REX.Common.Engine.Controls.REXIndexLabel rilSectionB;
        private REX.Common.Engine.Controls.REXIndexLabel rilSectionH;
        private REX.Common.Engine.Controls.REXIndexLabel rilSectionDiameter;
        private System.Windows.Forms.ImageList imglistSectionType;
        private System.Windows.Forms.NumericUpDown numElementCount;
        private REX.Common.Engine.Controls.REXIndexLabel rilSectionN;
        private Autodesk.REX.Controls.REXEditBox editSectionN;
        private REX.Common.Engine.Controls.REXIndexLabel rilSectionH2;
        private Autodesk.REX.Controls.REXEditBox editSectionH2;
        #endregion
    }
}
