/*
 * Edits the anchorage part of a column base connection: bolt rows, columns and spacings, anchor
 * lengths L1 to L4, hole diameter, anchor plate, washer, bolt class or material and bolt diameter,
 * with a matching picture. It overrides ConnectionEditorControl hooks in pairs. SetDialog_* copy
 * ThisData into the controls through DFM, SetData_* copy the controls back, and Query_* route the
 * "Query Proper Controls" key to SetProperControls*, which enable, disable and hide fields. Each
 * hook has a code-independent variant and a Robot variant, and the Robot variant branches on
 * numeric design code values. The combo event handlers write ThisData directly, then redraw the
 * picture and re-run the control query.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.ComponentModel;
using REX.Common;
using REX.Common.Engine.Controls;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.Common;
using static REX.DSteelConnColumnB.Data;
using REX.DSteelConnColumnB.Resources; using REX.DSteelConnColumnB.Resources.Strings;

namespace ColumnBaseAnchorage
{
    internal class AnchorageControl : ConnectionEditing.ConnectionEditorControl
    {
        /// <summary>
        /// Key passed to base.Query after every refresh and matched in both Query_* switches. The
        /// sender and both receivers must use the same string, or SetProperControls* stop running.
        /// </summary>
        private const string QueryProperControls = "Query Proper Controls";
        /// <summary>
        /// Caption of classMaterLabel as InitializeComponent set it. InitializeComponent_Common
        /// saves it before any SetDialog_* replaces it, so SetDialog_Robot can restore it for code
        /// 508, where the combo lists materials rather than bolt classes.
        /// </summary>
        private string classMaterLabelText;
        /// <summary>
        /// Container that owns the two ImageLists created in InitializeComponent; Dispose releases
        /// it.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Main anchorage picture. UpdateFixedPicture and UpdatePinnedPicture replace its Image,
        /// and any combination they do not match leaves the previous image in place.
        /// </summary>
        private Autodesk.REX.Controls.REXPictureBox pictureBox;
        /// <summary>
        /// Holds the anchor fields directly, and also the anchor plate and washer group boxes as
        /// nested children. A loop over its Controls therefore reaches only its own direct
        /// children.
        /// </summary>
        private System.Windows.Forms.GroupBox anchorGroupBox;
        private REX.Common.Engine.Controls.REXIndexLabel l4IndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel l3IndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel l2IndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel l1IndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel eHIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel eVIndexLabel;
        /// <summary>
        /// Image combo for the anchor type. FillAnchorTypeCombo fills it and selects the type from
        /// ThisData, and TypeComboBoxImage_SelectedIndexChanged maps the chosen index back to
        /// Anchors.Type and AnchorPlate.type.
        /// </summary>
        private ImageComboControls.ImageComboBox typeComboBoxImage;
        /// <summary>
        /// Lists bolt classes. The exception is the Robot path for code 508, where it lists
        /// materials and its selection is written to Bolts.materialName instead of Bolts.className.
        /// </summary>
        private System.Windows.Forms.ComboBox classMaterComboBox;
        /// <summary>
        /// Items come from availableAnchorBoltDiameters; on the Robot path the stored name is added
        /// when the list lacks it. DiameterComboBox_SelectedIndexChanged uses this combo's index to
        /// read availableDimensionsBolts, so the two arrays are read as index-aligned.
        /// </summary>
        private System.Windows.Forms.ComboBox diameterComboBox;
        private System.Windows.Forms.Label classMaterLabel;
        private System.Windows.Forms.Label diameterLabel;
        private Autodesk.REX.Controls.REXEditBox l4EditBox;
        private Autodesk.REX.Controls.REXEditBox l3EditBox;
        private Autodesk.REX.Controls.REXEditBox l2EditBox;
        private Autodesk.REX.Controls.REXEditBox l1EditBox;
        private Autodesk.REX.Controls.REXEditBox eHEditBox;
        private Autodesk.REX.Controls.REXEditBox eVEditBox;
        /// <summary>
        /// Holds the count, spacing and arrangement controls that SetProperControls* reset and then
        /// enable or disable.
        /// </summary>
        private System.Windows.Forms.GroupBox spacesGroupBox;
        private System.Windows.Forms.Label typeLabel;
        private Autodesk.REX.Controls.REXEditBox nHEditBox;
        private Autodesk.REX.Controls.REXEditBox nVEditBox;
        private System.Windows.Forms.Label eVLabel;
        private System.Windows.Forms.Label nHLabel;
        private System.Windows.Forms.Label nVLabel;
        /// <summary>
        /// Shown only for a base that is not fixed. In both SetArrangementSelection and
        /// ArrangeComboBoxImage_SelectedIndexChanged, its indexes 0, 1 and 2 stand for TwoVertical,
        /// TwoHorizontal and FourCombined.
        /// </summary>
        private ImageComboControls.ImageComboBox arrangeComboBoxImage;
        private REX.Common.Engine.Controls.REXIndexLabel nVIndexLabel;
        private System.Windows.Forms.Label mLabel;
        /// <summary>
        /// Second horizontal spacing box, bound to Bolts.spacingH like eHEditBox. SetData_Robot
        /// reads spacingH from it instead of from eHEditBox for a pinned base with code 515 or 514,
        /// which is the only case where SetProperControlsRobot leaves it enabled.
        /// </summary>
        private Autodesk.REX.Controls.REXEditBox mEditBox;
        private System.Windows.Forms.Label arrangeLabel;
        private System.Windows.Forms.Label eHLabel;
        private REX.Common.Engine.Controls.REXIndexLabel nHIndexLabel;
        private REX.Common.Engine.Controls.REXIndexLabel mIndexLabel;
        /// <summary>
        /// SetProperControls* enable or disable the REXEditBox children of this group (lp, bp, tp)
        /// together, according to the anchor type.
        /// </summary>
        private System.Windows.Forms.GroupBox anchorPlateGroupBox;
        private Autodesk.REX.Controls.REXEditBox tpEditBox;
        private Autodesk.REX.Controls.REXEditBox bpEditBox;
        private Autodesk.REX.Controls.REXEditBox lpEditBox;
        private REX.Common.Engine.Controls.REXIndexLabel rexIndexLabel4;
        private REX.Common.Engine.Controls.REXIndexLabel rexIndexLabel5;
        private REX.Common.Engine.Controls.REXIndexLabel lpIndexLabel;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label label8;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.ComboBox plateMaterialComboBox;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label11;
        /// <summary>
        /// Washer fields; no SetProperControls* method changes their enabled state.
        /// </summary>
        private System.Windows.Forms.GroupBox washerGroupBox;
        private System.Windows.Forms.ComboBox washerMaterialComboBox;
        private Autodesk.REX.Controls.REXEditBox tppEditBox;
        private Autodesk.REX.Controls.REXEditBox bppEditBox;
        private Autodesk.REX.Controls.REXEditBox lppEditBox;
        private REX.Common.Engine.Controls.REXIndexLabel rexIndexLabel7;
        private REX.Common.Engine.Controls.REXIndexLabel rexIndexLabel8;
        private REX.Common.Engine.Controls.REXIndexLabel rexIndexLabel9;
        /// <summary>
        /// FillAnchorTypeCombo refills this with four or five images depending on the code; item i
        /// of typeComboBoxImage shows image i.
        /// </summary>
        private System.Windows.Forms.ImageList anchorTypeImageList;
        /// <summary>
        /// FillArrangementCombo refills this with the arrangement images for the current code and
        /// section shape.
        /// </summary>
        private System.Windows.Forms.ImageList anchorageImageList;
        /// <summary>
        /// Hole diameter box, bound to Plates.Down.diameter_d0.
        /// DiameterComboBox_SelectedIndexChanged overwrites it with the chosen bolt dimension plus
        /// a clearance.
        /// </summary>
        private Autodesk.REX.Controls.REXEditBox d0EditBox;
        private REX.Common.Engine.Controls.REXIndexLabel d0IndexLabel;
        /// <summary>
        /// Fixed-base arrangement picture. SetLayout_Common places it over arrangeComboBoxImage,
        /// and SetProperControls* show only one of the two at a time.
        /// </summary>
        private Autodesk.REX.Controls.REXPictureBox arrangePictureBox;
        private System.Windows.Forms.Panel anchoragePanel;

        /// <summary>
        /// InitializeComponent runs first so that every control field is assigned before
        /// base.InitializeControl, since the overrides in this class dereference those fields.
        /// </summary>
        public AnchorageControl(REX.Common.REXExtension Ext)
            : base(Ext)
        {
            InitializeComponent();
            base.InitializeControl();
        }

        static AnchorageControl() { }

        /// <summary>
        /// Registers each edit box with DFM together with its unit kind, so DFM can convert between
        /// stored base values and what the box displays.
        /// </summary>
        protected override void InitializeControl_Common()
        {
            var lengthUnit = REX.Common.REXUnits.EnumUnits.Length;
            // The two count boxes use the Ratio unit kind; every spacing, length and dimension box
            // uses Length.
            base.DFM.AddUnitObject(nVEditBox, REX.Common.REXUnits.EnumUnits.Ratio);
            base.DFM.AddUnitObject(nHEditBox, REX.Common.REXUnits.EnumUnits.Ratio);
            base.DFM.AddUnitObject(eVEditBox, lengthUnit);
            base.DFM.AddUnitObject(eHEditBox, lengthUnit);
            base.DFM.AddUnitObject(mEditBox, lengthUnit);
            base.DFM.AddUnitObject(l1EditBox, lengthUnit);
            base.DFM.AddUnitObject(l2EditBox, lengthUnit);
            base.DFM.AddUnitObject(l3EditBox, lengthUnit);
            base.DFM.AddUnitObject(l4EditBox, lengthUnit);
            base.DFM.AddUnitObject(lpEditBox, lengthUnit);
            base.DFM.AddUnitObject(bpEditBox, lengthUnit);
            base.DFM.AddUnitObject(tpEditBox, lengthUnit);
            base.DFM.AddUnitObject(lppEditBox, lengthUnit);
            base.DFM.AddUnitObject(bppEditBox, lengthUnit);
            base.DFM.AddUnitObject(tppEditBox, lengthUnit);
            base.DFM.AddUnitObject(d0EditBox, lengthUnit);
            // Saved after InitializeComponent has applied the resource text and before either
            // SetDialog_* overwrites the label.
            classMaterLabelText = classMaterLabel.Text;
        }

        /// <summary>
        /// Applies unit names to the whole control. It then gives arrangePictureBox a fixed 80 by
        /// 73 size at the location of arrangeComboBoxImage, so the two overlap and
        /// SetProperControls* show either the picture (fixed base) or the combo.
        /// </summary>
        protected override void SetLayout_Common()
        {
            ControlUnitHelpers.ControlExtensions.ApplyUnitNamesToUserControl(base.ThisExtension, this);
            arrangePictureBox.Size = new System.Drawing.Size(80, 73);
            arrangePictureBox.Location = arrangeComboBoxImage.Location;
        }

        /// <summary>
        /// Loads ThisData into the controls on the code-independent path. The combos are filled
        /// before the edit boxes are bound, because selecting an arrangement fires
        /// ArrangeComboBoxImage_SelectedIndexChanged, which writes preset counts into nVEditBox and
        /// nHEditBox. The SetDataBase calls below then replace those presets with the stored rows
        /// and cols. Each list combo is refilled and matched to the stored name, falling back to
        /// the first item.
        /// </summary>
        protected override void SetDialog_CodeIndependent()
        {
            // Reused as the selection for all four list combos; each try block sets it before its
            // finally block applies it.
            int index = 0;
            // The arrangement combo is handled before the anchor type combo. Both selections can
            // fire handlers that call UpdatePicture and base.Query before the remaining controls
            // are bound.
            SetArrangementSelection();
            FillAnchorTypeCombo();
            // Replaces the saved caption with the bolt class caption; only SetDialog_Robot
            // restores the saved one.
            classMaterLabel.Text = REX.DSteelConnColumnB.Resources.Strings.Texts.AnchorageClass();
            // Binding the counts after the combos replaces the preset counts written by the
            // arrangement handler with the stored ones.
            base.DFM.SetDataBase(nVEditBox, base.ThisData.Anchors.Bolts.rows);
            base.DFM.SetDataBase(nHEditBox, base.ThisData.Anchors.Bolts.cols);
            base.DFM.SetDataBase(eVEditBox, base.ThisData.Anchors.Bolts.spacingV);
            base.DFM.SetDataBase(eHEditBox, base.ThisData.Anchors.Bolts.spacingH);
            // mEditBox shows the same spacingH value as eHEditBox; SetData_Robot decides which box
            // spacingH is read back from.
            base.DFM.SetDataBase(mEditBox, base.ThisData.Anchors.Bolts.spacingH);
            base.DFM.SetDataBase(l1EditBox, base.ThisData.Anchors.Tigle.L1);
            base.DFM.SetDataBase(l2EditBox, base.ThisData.Anchors.Tigle.L2);
            base.DFM.SetDataBase(l3EditBox, base.ThisData.Anchors.Tigle.L3);
            base.DFM.SetDataBase(l4EditBox, base.ThisData.Anchors.Tigle.L4);
            // The hole diameter is loaded here, but selecting a diameter at the end of this method
            // fires DiameterComboBox_SelectedIndexChanged, which can overwrite both diameter_d0
            // and this box.
            base.DFM.SetDataBase(d0EditBox, base.ThisData.Plates.Down.diameter_d0);
            base.DFM.SetDataBase(lpEditBox, base.ThisData.Anchors.AnchorPlate.length);
            base.DFM.SetDataBase(bpEditBox, base.ThisData.Anchors.AnchorPlate.width);
            base.DFM.SetDataBase(tpEditBox, base.ThisData.Anchors.AnchorPlate.thick);
            // Items are cleared first so that repeated calls do not duplicate the list.
            plateMaterialComboBox.Items.Clear(); plateMaterialComboBox.Items.AddRange(base.ThisData.Global.availableMaterials);
            // Looks for the stored plate material. If it is absent, the first item is used; if the
            // list is empty, -1 is used and nothing is selected. Example: items A and B with
            // stored name C give IndexOf -1, then index 0, so A is shown. The catch applies the
            // same fallback if the lookup raises ArgumentNullException, and finally applies
            // whatever index was reached.
            try
            {
                index = plateMaterialComboBox.Items.IndexOf(base.ThisData.Anchors.AnchorPlate.materialName);
                if (index < 0) index = base.ThisData.Global.availableMaterials.Length > 0 ? 0 : -1;
            }
            catch (ArgumentNullException)
            { index = base.ThisData.Global.availableMaterials.Length > 0 ? 0 : -1; }
            finally
            { plateMaterialComboBox.SelectedIndex = index; }
            base.DFM.SetDataBase(lppEditBox, base.ThisData.Anchors.Washer.length);
            base.DFM.SetDataBase(bppEditBox, base.ThisData.Anchors.Washer.width);
            base.DFM.SetDataBase(tppEditBox, base.ThisData.Anchors.Washer.thick);
            // Same lookup and fallback as for the plate material, over the same materials list.
            washerMaterialComboBox.Items.Clear(); washerMaterialComboBox.Items.AddRange(base.ThisData.Global.availableMaterials);
            try
            {
                index = washerMaterialComboBox.Items.IndexOf(base.ThisData.Anchors.Washer.materialName);
                if (index < 0) index = base.ThisData.Global.availableMaterials.Length > 0 ? 0 : -1;
            }
            catch (ArgumentNullException)
            { index = base.ThisData.Global.availableMaterials.Length > 0 ? 0 : -1; }
            finally
            { washerMaterialComboBox.SelectedIndex = index; }
            // On this path the combo lists bolt classes, not materials, whatever the code.
            classMaterComboBox.Items.Clear(); classMaterComboBox.Items.AddRange(base.ThisData.Global.availableAnchorBoltsClasses);
            try
            {
                index = classMaterComboBox.Items.IndexOf(base.ThisData.Anchors.Bolts.className);
                if (index < 0) index = base.ThisData.Global.availableAnchorBoltsClasses.Length > 0 ? 0 : -1;
            }
            catch (ArgumentNullException)
            { index = base.ThisData.Global.availableAnchorBoltsClasses.Length > 0 ? 0 : -1; }
            finally
            { classMaterComboBox.SelectedIndex = index; }
            // Selecting an item here fires DiameterComboBox_SelectedIndexChanged, which recomputes
            // the hole diameter from availableDimensionsBolts at the same index.
            diameterComboBox.Items.Clear(); diameterComboBox.Items.AddRange(base.ThisData.Global.availableAnchorBoltDiameters);
            try
            {
                index = diameterComboBox.Items.IndexOf(base.ThisData.Anchors.Bolts.diameterName);
                if (index < 0) index = base.ThisData.Global.availableAnchorBoltDiameters.Length > 0 ? 0 : -1;
            }
            catch (ArgumentNullException)
            { index = base.ThisData.Global.availableAnchorBoltDiameters.Length > 0 ? 0 : -1; }
            finally
            { diameterComboBox.SelectedIndex = index; }
            // The picture is redrawn first. base.Query then dispatches the key that the Query_*
            // overrides handle, which set the enabled and visible states for the new data.
            UpdatePicture(); base.Query(QueryProperControls);
        }

        /// <summary>
        /// Loads ThisData into the controls on the Robot path. Before binding it may adjust the
        /// data: a fixed joint with code 515 or 514 gets two bolt columns, and every code except
        /// 508 reloads the diameter list. The material and class combos select index 0 first and
        /// then the stored name. The diameter combo adds a stored name it lacks, so the saved
        /// diameter stays selectable.
        /// </summary>
        protected override void SetDialog_Robot()
        {
            // The joint kind comes from RobotFactoryAccess. cols is set before nHEditBox is bound
            // below, so the box shows 2.
            if (RobotIntegration.ColumnBaseConnection.JointKind.Fixed == base.ThisMainExtension.RobotFactoryAccess.GetJointKind())
            {
                if (515 == (int)base.ThisData.Global.code
                || 514 == (int)base.ThisData.Global.code)
                {
                    base.ThisData.Anchors.Bolts.cols = 2;
                }
            }
            // Diameters are reloaded with argument 0 for every code except 508. For code 508,
            // TypeComboBoxImage_SelectedIndexChanged reloads them with the type index plus one
            // when IsInterfaceType4 is set.
            if (508 != (int)base.ThisData.Global.code)
            {
                base.ThisMainExtension.RobotFactoryAccess.LoadAnchorBoltDiameters(0);
            }

            // Both fills select items, which can fire the arrangement and type handlers. Those
            // handlers write Anchors data and may rebuild the diameter combo; the diameter combo
            // is rebuilt again below in any case.
            SetArrangementSelection();
            FillAnchorTypeCombo();
            // Code 508 lists materials in classMaterComboBox, so the caption saved at
            // initialization is restored; other codes show the class caption.
            if (508 == (int)base.ThisData.Global.code)
            {
                classMaterLabel.Text = classMaterLabelText;
            }
            else
            {
                classMaterLabel.Text = REX.DSteelConnColumnB.Resources.Strings.Texts.AnchorageClass();
            }
            // These bindings match SetDialog_CodeIndependent one for one; only the combo filling
            // differs.
            base.DFM.SetDataBase(nVEditBox, base.ThisData.Anchors.Bolts.rows);
            base.DFM.SetDataBase(nHEditBox, base.ThisData.Anchors.Bolts.cols);
            base.DFM.SetDataBase(eVEditBox, base.ThisData.Anchors.Bolts.spacingV);
            base.DFM.SetDataBase(eHEditBox, base.ThisData.Anchors.Bolts.spacingH);
            base.DFM.SetDataBase(mEditBox, base.ThisData.Anchors.Bolts.spacingH);
            base.DFM.SetDataBase(l1EditBox, base.ThisData.Anchors.Tigle.L1);
            base.DFM.SetDataBase(l2EditBox, base.ThisData.Anchors.Tigle.L2);
            base.DFM.SetDataBase(l3EditBox, base.ThisData.Anchors.Tigle.L3);
            base.DFM.SetDataBase(l4EditBox, base.ThisData.Anchors.Tigle.L4);
            base.DFM.SetDataBase(d0EditBox, base.ThisData.Plates.Down.diameter_d0);
            base.DFM.SetDataBase(lpEditBox, base.ThisData.Anchors.AnchorPlate.length);
            base.DFM.SetDataBase(bpEditBox, base.ThisData.Anchors.AnchorPlate.width);
            base.DFM.SetDataBase(tpEditBox, base.ThisData.Anchors.AnchorPlate.thick);
            plateMaterialComboBox.Items.Clear(); plateMaterialComboBox.Items.AddRange(base.ThisData.Global.availableMaterials);
            // Index 0 is selected first so that an empty stored name still leaves the first
            // material shown; a non-empty name is then looked up through SelectedItem.
            plateMaterialComboBox.SelectedIndex = 0;
            if (base.ThisData.Anchors.AnchorPlate.materialName.Length > 0)
            {
                plateMaterialComboBox.SelectedItem = base.ThisData.Anchors.AnchorPlate.materialName;
            }
            base.DFM.SetDataBase(lppEditBox, base.ThisData.Anchors.Washer.length);
            base.DFM.SetDataBase(bppEditBox, base.ThisData.Anchors.Washer.width);
            base.DFM.SetDataBase(tppEditBox, base.ThisData.Anchors.Washer.thick);
            washerMaterialComboBox.Items.Clear(); washerMaterialComboBox.Items.AddRange(base.ThisData.Global.availableMaterials);
            washerMaterialComboBox.SelectedIndex = 0;
            // Same first-item default and stored-name lookup for the washer material.
            if (base.ThisData.Anchors.Washer.materialName.Length > 0)
            {
                washerMaterialComboBox.SelectedItem = base.ThisData.Anchors.Washer.materialName;
            }
            // The list depends on the code. Code 508 shows materials and selects
            // Bolts.materialName; every other code shows classes and selects Bolts.className.
            classMaterComboBox.Items.Clear();
            if (508 == (int)base.ThisData.Global.code)
            {
                classMaterComboBox.Items.AddRange(base.ThisData.Global.availableMaterials);
                classMaterComboBox.SelectedIndex = 0;
                if (base.ThisData.Anchors.Bolts.materialName.Length > 0)
                {
                    classMaterComboBox.SelectedItem = base.ThisData.Anchors.Bolts.materialName;
                }
            }
            else
            {
                classMaterComboBox.Items.AddRange(base.ThisData.Global.availableAnchorBoltsClasses);
                classMaterComboBox.SelectedIndex = 0;
                if (base.ThisData.Anchors.Bolts.className.Length > 0)
                {
                    classMaterComboBox.SelectedItem = base.ThisData.Anchors.Bolts.className;
                }
            }
            diameterComboBox.Items.Clear();
            // With an empty available list, the stored name becomes the only item.
            if (base.ThisData.Global.availableAnchorBoltDiameters.Length > 0)
            {
                diameterComboBox.Items.AddRange(base.ThisData.Global.availableAnchorBoltDiameters);
            }
            else
            {
                diameterComboBox.Items.Add(base.ThisData.Anchors.Bolts.diameterName);
            }
            // Selecting the stored name fires DiameterComboBox_SelectedIndexChanged when the name
            // is found. If it is not in the list, it is appended and selected. Example: a list A,
            // B with stored name C ends as A, B, C with C selected. Its index 2 lies past a
            // two-entry availableDimensionsBolts, so the handler returns without changing the hole
            // diameter.
            diameterComboBox.SelectedItem = base.ThisData.Anchors.Bolts.diameterName;
            if (diameterComboBox.SelectedIndex < 0)
            {
                diameterComboBox.Items.Add(base.ThisData.Anchors.Bolts.diameterName);
                diameterComboBox.SelectedItem = base.ThisData.Anchors.Bolts.diameterName;
            }
            // Same closing refresh as the code-independent loader.
            UpdatePicture(); base.Query(QueryProperControls);
        }

        /// <summary>
        /// Copies the control values back into ThisData on the code-independent path. The counts
        /// are cast to int, so a box holding 2.7 gives 2. For a pinned base, the counts read from
        /// the boxes are then replaced by the counts implied by the arrangement, since
        /// SetProperControlsCodeIndependent disables both count boxes in that case.
        /// </summary>
        protected override void SetData_CodeIndependent()
        {
            base.ThisData.Anchors.Bolts.rows = (int)base.DFM.GetDataBase(nVEditBox);
            base.ThisData.Anchors.Bolts.cols = (int)base.DFM.GetDataBase(nHEditBox);
            base.ThisData.Anchors.Bolts.spacingV = base.DFM.GetDataBase(eVEditBox);
            base.ThisData.Anchors.Bolts.spacingH = base.DFM.GetDataBase(eHEditBox);
            // Pinned overrides: TwoHorizontal gives 1 row and 2 columns, TwoVertical gives 2 rows
            // and 1 column, and FourCombined gives 2 by 2. Any other arrangement keeps the values
            // read above.
            if (REX.DSteelConnColumnB.Data.ColumnBaseType.PINNED == base.ThisData.Global.columnBaseType)
            {
                switch (base.ThisData.Anchors.Bolts.arrangement)
                {
                    case REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoHorizontal:
                        base.ThisData.Anchors.Bolts.rows = 1;
                        base.ThisData.Anchors.Bolts.cols = 2;
                        break;
                    case REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoVertical:
                        base.ThisData.Anchors.Bolts.rows = 2;
                        base.ThisData.Anchors.Bolts.cols = 1;
                        break;
                    case REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.FourCombined:
                        base.ThisData.Anchors.Bolts.rows = 2;
                        base.ThisData.Anchors.Bolts.cols = 2;
                        break;
                }
            }
            base.ThisData.Anchors.Tigle.L1 = base.DFM.GetDataBase(l1EditBox);
            base.ThisData.Anchors.Tigle.L2 = base.DFM.GetDataBase(l2EditBox);
            base.ThisData.Anchors.Tigle.L3 = base.DFM.GetDataBase(l3EditBox);
            base.ThisData.Anchors.Tigle.L4 = base.DFM.GetDataBase(l4EditBox);
            // Writes the plate's diameter_d0, the same field that
            // DiameterComboBox_SelectedIndexChanged sets when a bolt diameter is chosen.
            base.ThisData.Plates.Down.diameter_d0 = base.DFM.GetDataBase(d0EditBox);
            base.ThisData.Anchors.AnchorPlate.length = base.DFM.GetDataBase(lpEditBox);
            base.ThisData.Anchors.AnchorPlate.width = base.DFM.GetDataBase(bpEditBox);
            base.ThisData.Anchors.AnchorPlate.thick = base.DFM.GetDataBase(tpEditBox);
            base.ThisData.Anchors.Washer.length = base.DFM.GetDataBase(lppEditBox);
            base.ThisData.Anchors.Washer.width = base.DFM.GetDataBase(bppEditBox);
            base.ThisData.Anchors.Washer.thick = base.DFM.GetDataBase(tppEditBox);
            // A material or class name is written back only when one was already stored and the
            // combo has a selection. An empty stored name stays empty, and a combo whose selection
            // SetProperControlsCodeIndependent cleared leaves the stored name unchanged.
            if (base.ThisData.Anchors.AnchorPlate.materialName.Length > 0 && plateMaterialComboBox.SelectedItem != null)
            {
                base.ThisData.Anchors.AnchorPlate.materialName = plateMaterialComboBox.SelectedItem.ToString();
            }
            if (base.ThisData.Anchors.Washer.materialName.Length > 0 && washerMaterialComboBox.SelectedItem != null)
            {
                base.ThisData.Anchors.Washer.materialName = washerMaterialComboBox.SelectedItem.ToString();
            }
            if (base.ThisData.Anchors.Bolts.className.Length > 0 && classMaterComboBox.SelectedItem != null)
            {
                base.ThisData.Anchors.Bolts.className = classMaterComboBox.SelectedItem.ToString();
            }
            // SelectedIndex -1 means no selection, so the stored diameter name is kept.
            if (diameterComboBox.SelectedIndex >= 0)
            {
                base.ThisData.Anchors.Bolts.diameterName = diameterComboBox.SelectedItem.ToString();
            }
        }

        /// <summary>
        /// Copies the control values back into ThisData on the Robot path. It differs from the
        /// code-independent version in three ways: the pinned arrangement does not rewrite rows and
        /// cols, the horizontal spacing can come from mEditBox or from the column depth, and for
        /// code 508 the bolt combo is stored as a material name.
        /// </summary>
        protected override void SetData_Robot()
        {
            // Here rows and columns come from the boxes for every base type; for a pinned base
            // these are the counts the arrangement handler wrote into them.
            base.ThisData.Anchors.Bolts.rows = (int)base.DFM.GetDataBase(nVEditBox);
            base.ThisData.Anchors.Bolts.cols = (int)base.DFM.GetDataBase(nHEditBox);
            base.ThisData.Anchors.Bolts.spacingV = base.DFM.GetDataBase(eVEditBox);
            // Pinned base with code 515 or 514. This is the case where SetProperControlsRobot
            // enables mEditBox and disables eHEditBox, so spacingH is taken from mEditBox.
            if (REX.DSteelConnColumnB.Data.ColumnBaseType.PINNED == base.ThisData.Global.columnBaseType & (515 == (int)base.ThisData.Global.code 
			|| 514 == (int)base.ThisData.Global.code))
            {
                base.ThisData.Anchors.Bolts.spacingH = base.DFM.GetDataBase(mEditBox);
            }
            else
            {
                base.ThisData.Anchors.Bolts.spacingH = base.DFM.GetDataBase(eHEditBox);
            }
            // & binds tighter than &&, so all three parts must hold: a pinned base, one of codes
            // 523, 524, 526 or 508, and the TwoVertical arrangement. In that case spacingH is set
            // from the column depth, overriding the value just read.
            if (REX.DSteelConnColumnB.Data.ColumnBaseType.PINNED == base.ThisData.Global.columnBaseType & (523 == (int)base.ThisData.Global.code 
			|| 524 == (int)base.ThisData.Global.code 
			|| 526 == (int)base.ThisData.Global.code 
			|| 508 == (int)base.ThisData.Global.code) 
			&& REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoVertical == base.ThisData.Anchors.Bolts.arrangement)
            {
                // Half the column dimension h, in the same base units as h; for example, h of 300
                // gives 150.
                base.ThisData.Anchors.Bolts.spacingH = base.ThisData.Column.Dimens.h / 2;
            }
            // The lengths, hole diameter and plate and washer sizes are copied exactly as in
            // SetData_CodeIndependent.
            base.ThisData.Anchors.Tigle.L1 = base.DFM.GetDataBase(l1EditBox);
            base.ThisData.Anchors.Tigle.L2 = base.DFM.GetDataBase(l2EditBox);
            base.ThisData.Anchors.Tigle.L3 = base.DFM.GetDataBase(l3EditBox);
            base.ThisData.Anchors.Tigle.L4 = base.DFM.GetDataBase(l4EditBox);
            base.ThisData.Plates.Down.diameter_d0 = base.DFM.GetDataBase(d0EditBox);
            base.ThisData.Anchors.AnchorPlate.length = base.DFM.GetDataBase(lpEditBox);
            base.ThisData.Anchors.AnchorPlate.width = base.DFM.GetDataBase(bpEditBox);
            base.ThisData.Anchors.AnchorPlate.thick = base.DFM.GetDataBase(tpEditBox);
            base.ThisData.Anchors.Washer.length = base.DFM.GetDataBase(lppEditBox);
            base.ThisData.Anchors.Washer.width = base.DFM.GetDataBase(bppEditBox);
            base.ThisData.Anchors.Washer.thick = base.DFM.GetDataBase(tppEditBox);
            // Materials follow the same rule as the code-independent path: they are written only
            // when a name was already stored and an item is selected.
            if (base.ThisData.Anchors.AnchorPlate.materialName.Length > 0 && plateMaterialComboBox.SelectedItem != null)
            {
                base.ThisData.Anchors.AnchorPlate.materialName = plateMaterialComboBox.SelectedItem.ToString();
            }
            if (base.ThisData.Anchors.Washer.materialName.Length > 0 && washerMaterialComboBox.SelectedItem != null)
            {
                base.ThisData.Anchors.Washer.materialName = washerMaterialComboBox.SelectedItem.ToString();
            }
            // Code 508 stores the combo selection into Bolts.materialName, matching
            // SetDialog_Robot, which filled the combo with materials for that code.
            if (508 == (int)base.ThisData.Global.code)
            {
                if (base.ThisData.Anchors.Bolts.materialName.Length > 0 && classMaterComboBox.SelectedItem != null)
                {
                    base.ThisData.Anchors.Bolts.materialName = classMaterComboBox.SelectedItem.ToString();
                }
            }
            else if (base.ThisData.Anchors.Bolts.className.Length > 0 && classMaterComboBox.SelectedItem != null)
            {
                base.ThisData.Anchors.Bolts.className = classMaterComboBox.SelectedItem.ToString();
            }
            // No selection keeps the stored diameter name.
            if (diameterComboBox.SelectedIndex >= 0)
            {
                base.ThisData.Anchors.Bolts.diameterName = diameterComboBox.SelectedItem.ToString();
            }
        }

        /// <summary>
        /// Returns null for every key. Only QueryProperControls has an effect, and parm is not
        /// read.
        /// </summary>
        protected override object Query_CodeIndependent(string q, params object[] parm)
        {
            switch (q)
            {
                case QueryProperControls: SetProperControlsCodeIndependent(); break;
            }
            return null;
        }

        /// <summary>
        /// Robot counterpart of Query_CodeIndependent, with the same key and a null result.
        /// </summary>
        protected override object Query_Robot(string q, params object[] parm)
        {
            switch (q)
            {
                case QueryProperControls: SetProperControlsRobot(); break;
            }
            return null;
        }

        /// <summary>
        /// Sets visibility and enabled states for the code-independent path from columnBaseType,
        /// the bolt arrangement and the anchor type. It first re-enables every edit box directly
        /// inside the spaces and anchor groups with the Ignore action, then disables only what the
        /// current data calls for. Each call therefore starts from the same state, whatever an
        /// earlier call disabled.
        /// </summary>
        private void SetProperControlsCodeIndependent()
        {
            // A fixed base shows the arrangement picture in place of the arrangement combo and its
            // label; any other base type shows the combo.
            if (base.ThisData.Global.columnBaseType == REX.DSteelConnColumnB.Data.ColumnBaseType.FIXED)
            {
                arrangeLabel.Visible = false;
                arrangeComboBoxImage.Visible = false;
                arrangePictureBox.Visible = true;
            }
            else
            {
                arrangeLabel.Visible = true;
                arrangeComboBoxImage.Visible = true;
                arrangePictureBox.Visible = false;
            }
            // Only REXEditBox children are reset. Labels and index labels keep their previous
            // state until the assignments below set them.
            foreach (Control control in spacesGroupBox.Controls)
            {
                if (control is REXEditBox)
                {
                    (control as REXEditBox).OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
                    (control as REXEditBox).Enabled = true;
                }
            }
            // Only direct children are reached, so the edit boxes inside the nested anchor plate
            // and washer groups are not reset here; the loop further down sets the plate boxes.
            foreach (Control control in anchorGroupBox.Controls)
            {
                if (control is REXEditBox)
                {
                    (control as REXEditBox).OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
                    (control as REXEditBox).Enabled = true;
                }
            }

            // All four flags start enabled; only a pinned base turns any of them off.
            bool rowsEnabled = true;
            bool colsEnabled = true;
            bool verticalSpacingEnabled = true;
            bool horizontalSpacingEnabled = true;
            bool isPinned = base.ThisData.Global.columnBaseType == REX.DSteelConnColumnB.Data.ColumnBaseType.PINNED;
            // A pinned base derives its counts from the arrangement, so both count boxes are
            // disabled. A two-bolt arrangement also disables the spacing along the axis that holds
            // one bolt, while FourCombined keeps both spacings.
            if (isPinned)
            {
                rowsEnabled = false;
                colsEnabled = false;
                switch (base.ThisData.Anchors.Bolts.arrangement)
                {
                    case REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.FourCombined:
                        break;
                    case REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoHorizontal:
                        verticalSpacingEnabled = false;
                        break;
                    case REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoVertical:
                        horizontalSpacingEnabled = false;
                        break;
                }
            }
            // Each count or spacing has a label, an index label and a box, and all three are
            // switched together.
            nVLabel.Enabled = rowsEnabled;
            nVIndexLabel.Enabled = rowsEnabled;
            nVEditBox.Enabled = rowsEnabled;
            // Ignore is chosen whenever either count is enabled or the base is pinned, so a pinned
            // base keeps its derived count in the disabled box.
            nVEditBox.OnDisableAction = rowsEnabled || colsEnabled || isPinned ? Autodesk.REX.Controls.Common.EOnDisable.Ignore : Autodesk.REX.Controls.Common.EOnDisable.Clear;
            eVEditBox.OnDisableAction = rowsEnabled ? Autodesk.REX.Controls.Common.EOnDisable.Ignore : Autodesk.REX.Controls.Common.EOnDisable.Clear;
            nHLabel.Enabled = colsEnabled;
            nHIndexLabel.Enabled = colsEnabled;
            nHEditBox.Enabled = colsEnabled;
            nHEditBox.OnDisableAction = rowsEnabled || colsEnabled || isPinned ? Autodesk.REX.Controls.Common.EOnDisable.Ignore : Autodesk.REX.Controls.Common.EOnDisable.Clear;
            eVLabel.Enabled = verticalSpacingEnabled;
            eVIndexLabel.Enabled = verticalSpacingEnabled;
            eVEditBox.Enabled = verticalSpacingEnabled;
            // Assigned after the rowsEnabled-based value above, so Clear is the action in effect
            // whenever eVEditBox is disabled.
            eVEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Clear;
            eHLabel.Enabled = horizontalSpacingEnabled;
            eHIndexLabel.Enabled = horizontalSpacingEnabled;
            eHEditBox.Enabled = horizontalSpacingEnabled;
            // The horizontal spacing box likewise uses Clear when disabled.
            eHEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Clear;

            // Defaults for the plate group and L3; the switch below narrows them by anchor type.
            bool plateEnabled = true;
            bool l3Enabled = true;
            EOnDisable plateDisableAction = EOnDisable.Ignore;
            EOnDisable l3DisableAction = EOnDisable.Ignore;
            // Index labels are not REXEditBoxes, so the reset loops do not re-enable them; these
            // two are reset explicitly before the switch may disable them.
            l4IndexLabel.Enabled = true;
            lpIndexLabel.Enabled = true;
            switch (base.ThisData.Anchors.Type)
            {
                // A plate anchor keeps the plate fields and L3 and disables only L4.
                case REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate:
                    l4IndexLabel.Enabled = false;
                    l4EditBox.Enabled = false;
                    l4EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Clear; break;
                // A rod anchor disables the plate fields with Clear and keeps L3 and L4.
                case REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod:
                    plateEnabled = false; l3Enabled = true; plateDisableAction = EOnDisable.Clear; l3DisableAction = EOnDisable.Ignore;
                    break;
                // Pin and simple anchors both disable the plate fields, L3 and L4.
                case REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin:
                    plateEnabled = false; l3Enabled = false; plateDisableAction = EOnDisable.Clear; l3DisableAction = EOnDisable.Clear;
                    l4IndexLabel.Enabled = false;
                    l4EditBox.Enabled = false;
                    l4EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Clear; break;
                case REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple:
                    plateEnabled = false; l3Enabled = false; plateDisableAction = EOnDisable.Clear; l3DisableAction = EOnDisable.Clear;
                    l4IndexLabel.Enabled = false;
                    l4EditBox.Enabled = false;
                    l4EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Clear; break;
            }
            // When the plate material is disabled, its selection is cleared.
            // SetData_CodeIndependent needs a selected item, so it then leaves the stored material
            // name as it was. When the combo is enabled, the stored name is selected again.
            plateMaterialComboBox.Enabled = plateEnabled;
            if (!plateMaterialComboBox.Enabled)
            {
                plateMaterialComboBox.SelectedIndex = -1;
            }
            else
            {
                plateMaterialComboBox.SelectedItem = base.ThisData.Anchors.AnchorPlate.materialName.ToString();
            }
            // L3 takes its enabled state and on-disable action from the anchor type switch.
            l3IndexLabel.Enabled = l3Enabled;
            l3EditBox.Enabled = l3Enabled;
            l3EditBox.OnDisableAction = l3DisableAction;
            // Applies the plate decision to the lp, bp and tp boxes; the index labels in the group
            // are not changed.
            foreach (Control control in anchorPlateGroupBox.Controls)
            {
                if (control is REXEditBox)
                {
                    (control as REXEditBox).OnDisableAction = plateDisableAction;
                    (control as REXEditBox).Enabled = plateEnabled;
                }
            }
            // A tube plate has a single width. lp is disabled and given bp's text, and
            // BpEditBox_TextChanged keeps the two equal afterwards.
            if (base.ThisData.Anchors.Type == REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate && base.ThisData.Anchors.AnchorPlate.type == REX.DSteelConnColumnB.Data.AnchorPlateParams.AnchorPlateType.tube)
            {
                lpIndexLabel.Enabled = false;
                lpEditBox.Enabled = false;
                lpEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Clear;
                lpEditBox.Text = bpEditBox.Text;
            }
        }

        /// <summary>
        /// Robot counterpart of SetProperControlsCodeIndependent, with extra rules for codes 515
        /// and 514. For a pinned base these codes enable the m spacing, and they enable the hole
        /// diameter box. For a base that is not pinned they disable the columns and, for some
        /// section and stiffener variants, the rows and horizontal spacing. The plate material
        /// combo is only enabled or disabled here; its selection is kept.
        /// </summary>
        private void SetProperControlsRobot()
        {
            if (base.ThisData.Global.columnBaseType == REX.DSteelConnColumnB.Data.ColumnBaseType.FIXED)
            {
                arrangeLabel.Visible = false;
                arrangeComboBoxImage.Visible = false;
                arrangePictureBox.Visible = true;
            }
            else
            {
                arrangeLabel.Visible = true;
                arrangeComboBoxImage.Visible = true;
                arrangePictureBox.Visible = false;
            }
            // The reset loops are the same as in the code-independent method and also re-enable
            // mEditBox and d0EditBox, which the code-dependent assignments below then set.
            foreach (Control control in spacesGroupBox.Controls)
            {
                if (control is REXEditBox)
                {
                    (control as REXEditBox).OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
                    (control as REXEditBox).Enabled = true;
                }
            }
            foreach (Control control in anchorGroupBox.Controls)
            {
                if (control is REXEditBox)
                {
                    (control as REXEditBox).OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
                    (control as REXEditBox).Enabled = true;
                }
            }

            bool rowsEnabled = true;
            bool colsEnabled = true;
            bool verticalSpacingEnabled = true;
            bool horizontalSpacingEnabled = true;
            // Also set for code 514.
            bool isCode515 = false;
            bool isPinned = base.ThisData.Global.columnBaseType == REX.DSteelConnColumnB.Data.ColumnBaseType.PINNED;
            if (515 == (int)base.ThisData.Global.code 
			|| 514 == (int)base.ThisData.Global.code) { isCode515 = true; }
            // The m spacing is enabled only for a pinned base with code 515 or 514, the case in
            // which SetData_Robot reads spacingH from mEditBox.
            mLabel.Enabled = isPinned && isCode515;
            mIndexLabel.Enabled = isPinned && isCode515;
            mEditBox.Enabled = isPinned && isCode515;
            mEditBox.OnDisableAction = isPinned && isCode515 ? Autodesk.REX.Controls.Common.EOnDisable.Ignore : Autodesk.REX.Controls.Common.EOnDisable.Clear;
            // The hole diameter box is editable only for codes 515 and 514; for other codes it
            // uses Clear when disabled.
            d0IndexLabel.Enabled = isCode515;
            d0EditBox.Enabled = isCode515;
            d0EditBox.OnDisableAction = isCode515 ? Autodesk.REX.Controls.Common.EOnDisable.Ignore : Autodesk.REX.Controls.Common.EOnDisable.Clear;

            // A pinned base with code 515 or 514 skips the arrangement rules and always disables
            // the horizontal spacing, since m replaces it. Other codes follow the same arrangement
            // rules as the code-independent path.
            if (isPinned)
            {
                rowsEnabled = false;
                colsEnabled = false;
                if (!isCode515)
                {
                    switch (base.ThisData.Anchors.Bolts.arrangement)
                    {
                        case REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.FourCombined:
                            break;
                        case REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoHorizontal:
                            verticalSpacingEnabled = false;
                            break;
                        case REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoVertical:
                            horizontalSpacingEnabled = false;
                            break;
                    }
                }
                else { horizontalSpacingEnabled = false; }
            }
            else if (isCode515)
            {
                // For a base that is not pinned, with code 515 or 514, columns are disabled. For
                // an O section, simple stiffener Variant2 disables the rows, and Variant3 disables
                // the rows and the horizontal spacing. For an R section with simple stiffeners of
                // Variant1, the rows are disabled.
                colsEnabled = false;
                if (REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.O == base.ThisData.SectionShapeType.sectionShapeType)
                {
                    if (REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant2 == base.ThisData.Stiffeners.simpleStiff.subType)
                    { rowsEnabled = false; }
                    else if (REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant3 == base.ThisData.Stiffeners.simpleStiff.subType)
                    { horizontalSpacingEnabled = false; rowsEnabled = false; }
                }
                else if (REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.R == base.ThisData.SectionShapeType.sectionShapeType && REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.simple == base.ThisData.BaseStiffTypes.stiffType && REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant1 == base.ThisData.Stiffeners.simpleStiff.subType)
                { rowsEnabled = false; }
            }
            // From here the flags drive the labels, index labels and boxes the same way as in the
            // code-independent method.
            nVLabel.Enabled = rowsEnabled;
            nVIndexLabel.Enabled = rowsEnabled;
            nVEditBox.Enabled = rowsEnabled;
            nVEditBox.OnDisableAction = rowsEnabled || colsEnabled || isPinned ? Autodesk.REX.Controls.Common.EOnDisable.Ignore : Autodesk.REX.Controls.Common.EOnDisable.Clear;
            eVEditBox.OnDisableAction = rowsEnabled ? Autodesk.REX.Controls.Common.EOnDisable.Ignore : Autodesk.REX.Controls.Common.EOnDisable.Clear;
            nHLabel.Enabled = colsEnabled;
            nHIndexLabel.Enabled = colsEnabled;
            nHEditBox.Enabled = colsEnabled;
            nHEditBox.OnDisableAction = rowsEnabled || colsEnabled || isPinned ? Autodesk.REX.Controls.Common.EOnDisable.Ignore : Autodesk.REX.Controls.Common.EOnDisable.Clear;
            eVLabel.Enabled = verticalSpacingEnabled;
            eVIndexLabel.Enabled = verticalSpacingEnabled;
            eVEditBox.Enabled = verticalSpacingEnabled;
            eVEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Clear;
            eHLabel.Enabled = horizontalSpacingEnabled;
            eHIndexLabel.Enabled = horizontalSpacingEnabled;
            eHEditBox.Enabled = horizontalSpacingEnabled;
            eHEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Clear;

            // The anchor type rules below repeat the code-independent ones.
            bool plateEnabled = true;
            bool l3Enabled = true;
            EOnDisable plateDisableAction = EOnDisable.Ignore;
            EOnDisable l3DisableAction = EOnDisable.Ignore;
            l4IndexLabel.Enabled = true;
            lpIndexLabel.Enabled = true;
            switch (base.ThisData.Anchors.Type)
            {
                case REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate:
                    l4IndexLabel.Enabled = false;
                    l4EditBox.Enabled = false;
                    l4EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Clear; break;
                case REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod:
                    plateEnabled = false; l3Enabled = true; plateDisableAction = EOnDisable.Clear; l3DisableAction = EOnDisable.Ignore;
                    break;
                case REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin:
                    plateEnabled = false; l3Enabled = false; plateDisableAction = EOnDisable.Clear; l3DisableAction = EOnDisable.Clear;
                    l4IndexLabel.Enabled = false;
                    l4EditBox.Enabled = false;
                    l4EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Clear; break;
                case REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple:
                    plateEnabled = false; l3Enabled = false; plateDisableAction = EOnDisable.Clear; l3DisableAction = EOnDisable.Clear;
                    l4IndexLabel.Enabled = false;
                    l4EditBox.Enabled = false;
                    l4EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Clear; break;
            }
            // Sets the enabled state only. Unlike the code-independent method, the current
            // selection stays, so SetData_Robot can still write it back.
            plateMaterialComboBox.Enabled = plateEnabled;
            l3IndexLabel.Enabled = l3Enabled;
            l3EditBox.Enabled = l3Enabled;
            l3EditBox.OnDisableAction = l3DisableAction;
            foreach (Control control in anchorPlateGroupBox.Controls)
            {
                if (control is REXEditBox)
                {
                    (control as REXEditBox).OnDisableAction = plateDisableAction;
                    (control as REXEditBox).Enabled = plateEnabled;
                }
            }
            // Same tube rule as the code-independent method, except that lp uses Ignore rather
            // than Clear when disabled.
            if (base.ThisData.Anchors.Type == REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate && base.ThisData.Anchors.AnchorPlate.type == REX.DSteelConnColumnB.Data.AnchorPlateParams.AnchorPlateType.tube)
            {
                lpIndexLabel.Enabled = false;
                lpEditBox.Enabled = false;
                lpEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
                lpEditBox.Text = bpEditBox.Text;
            }
        }

        /// <summary>
        /// Rebuilds the anchor type combo for the current code and selects the stored type. Codes
        /// 508, 523, 524 and 526 get four images (types 1, 2, 3 and 5); every other code gets five
        /// (1 to 5). Each item i shows image i. Selecting an item fires
        /// TypeComboBoxImage_SelectedIndexChanged, so the mapping here must stay the inverse of the
        /// mapping there.
        /// </summary>
        private void FillAnchorTypeCombo()
        {
            // Cleared first so that a change of code does not keep images from an earlier fill.
            anchorTypeImageList.Images.Clear();
            if (508 == (int)base.ThisData.Global.code 
			|| 523 == (int)base.ThisData.Global.code 
			|| 524 == (int)base.ThisData.Global.code 
			|| 526 == (int)base.ThisData.Global.code)
            {
                anchorTypeImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchorType1());
                anchorTypeImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchorType2());
                anchorTypeImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchorType3());
                anchorTypeImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchorType5());
            }
            else
            {
                anchorTypeImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchorType1());
                anchorTypeImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchorType2());
                anchorTypeImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchorType3());
                anchorTypeImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchorType4());
                anchorTypeImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchorType5());
            }
            // The combo is given the new image list before items are added, since an item
            // referring to index i needs image i to exist.
            typeComboBoxImage.SetImageList(anchorTypeImageList);
            typeComboBoxImage.Items.Clear();
            for (int i = 0; i < anchorTypeImageList.Images.Count; i++)
            {
                typeComboBoxImage.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(i));
            }
            // Mapping: rod is index 1, a rect plate 0, a tube plate 2 and pin 3. Simple is 4 for
            // codes 515 and 514 and 3 for the four-image codes. After Items.Clear nothing is
            // selected, so a type that matches no case, such as simple with another code, stays
            // unselected.
            switch (base.ThisData.Anchors.Type)
            {
                case REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod:
                    typeComboBoxImage.SelectedIndex = 1;
                    break;
                case REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate:
                    if (REX.DSteelConnColumnB.Data.AnchorPlateParams.AnchorPlateType.rect == base.ThisData.Anchors.AnchorPlate.type)
                    {
                        typeComboBoxImage.SelectedIndex = 0;
                    }
                    if (base.ThisData.Anchors.AnchorPlate.type == REX.DSteelConnColumnB.Data.AnchorPlateParams.AnchorPlateType.tube)
                    {
                        typeComboBoxImage.SelectedIndex = 2;
                    }
                    break;
                case REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin:
                    if (typeComboBoxImage.Items.Count > 3)
                    {
                        typeComboBoxImage.SelectedIndex = 3;
                    }
                    break;
                case REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple:
                    if ((int)base.ThisData.Global.code == 515 
			        || (int)base.ThisData.Global.code == 514)
                    {
                        typeComboBoxImage.SelectedIndex = 4;
                    }
                    if (508 == (int)base.ThisData.Global.code 
			        || 523 == (int)base.ThisData.Global.code 
			        || 526 == (int)base.ThisData.Global.code 
			        || 524 == (int)base.ThisData.Global.code)
                    {
                        typeComboBoxImage.SelectedIndex = 3;
                    }
                    break;
            }
        }

        /// <summary>
        /// Fills and selects the arrangement combo, but only for a pinned base. For other base
        /// types SetProperControls* hide the combo, and this method leaves it untouched.
        /// </summary>
        private void SetArrangementSelection()
        {
            bool isPinned = REX.DSteelConnColumnB.Data.ColumnBaseType.PINNED == base.ThisData.Global.columnBaseType;
            if (isPinned)
            {
                FillArrangementCombo();
                try
                {
                    // For codes 515 and 514 the list holds one image, so setting index 1 or 2
                    // throws ArgumentOutOfRangeException and the catch selects index 0. Example:
                    // TwoHorizontal with code 515 ends on item 0, whose handler sets TwoVertical
                    // with 2 rows and 1 column.
                    switch (base.ThisData.Anchors.Bolts.arrangement)
                    {
                        case REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoVertical:
                            arrangeComboBoxImage.SelectedIndex = 0;
                            break;
                        case REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoHorizontal:
                            arrangeComboBoxImage.SelectedIndex = 1;
                            break;
                        case REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.FourCombined:
                            arrangeComboBoxImage.SelectedIndex = 2;
                            break;
                    }
                }
                catch { arrangeComboBoxImage.SelectedIndex = 0; }
            }
        }

        /// <summary>
        /// Rebuilds the arrangement images for the current code and section shape. Codes 515 and
        /// 514 add one image per shape. Codes 508, 523, 524 and 526 add three, in the order that
        /// ArrangeComboBoxImage_SelectedIndexChanged reads as TwoVertical, TwoHorizontal and
        /// FourCombined. Any other code or shape leaves the list empty and the combo without items.
        /// </summary>
        private void FillArrangementCombo()
        {
            anchorageImageList.Images.Clear();
            if (515 == (int)base.ThisData.Global.code 
			|| 514 == (int)base.ThisData.Global.code )
            {
                // A shape other than I, R or O adds nothing for these codes.
                switch (base.ThisData.SectionShapeType.sectionShapeType)
                {
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.I:
                        anchorageImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchoragePinCm66I());
                        break;
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.R:
                        anchorageImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchoragePinCm66R());
                        break;
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.O:
                        anchorageImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchoragePinCm66O());
                        break;
                }
            }
            if (508 == (int)base.ThisData.Global.code 
			|| 523 == (int)base.ThisData.Global.code 
			|| 526 == (int)base.ThisData.Global.code 
			|| 524 == (int)base.ThisData.Global.code)
            {
                switch (base.ThisData.SectionShapeType.sectionShapeType)
                {
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.I:
                        anchorageImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchoragePinPn90I1());
                        anchorageImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchoragePinPn90I2());
                        anchorageImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchoragePinPn90I3());
                        break;
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.R:
                        anchorageImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchoragePinPn90R1());
                        anchorageImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchoragePinPn90R2());
                        anchorageImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchoragePinPn90R3());
                        break;
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.O:
                        anchorageImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchoragePinPn90O1());
                        anchorageImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchoragePinPn90O2());
                        anchorageImageList.Images.Add(REX.DSteelConnColumnB.Properties.Resources.ComboAnchoragePinPn90O3());
                        break;
                }
            }
            // Items are ImageComboItems that hold only an image index, so one item is added per
            // image in the list.
            arrangeComboBoxImage.SetImageList(anchorageImageList);
            arrangeComboBoxImage.Items.Clear();
            for (int i = 0; i < anchorageImageList.Images.Count; i++)
            {
                arrangeComboBoxImage.Items.Add(new REX.Common.Engine.Controls.ImageComboItem(i));
            }
        }

        /// <summary>
        /// Chooses between the pinned and fixed picture routines by columnBaseType. Fixed is tested
        /// separately rather than as the else case, so any other base type leaves both pictures as
        /// they were.
        /// </summary>
        private void UpdatePicture()
        {
            bool isPinned = REX.DSteelConnColumnB.Data.ColumnBaseType.PINNED == base.ThisData.Global.columnBaseType;
            bool isFixed = REX.DSteelConnColumnB.Data.ColumnBaseType.FIXED == base.ThisData.Global.columnBaseType;
            if (isPinned)
            {
                UpdatePinnedPicture();
            }
            else if (isFixed)
            {
                UpdateFixedPicture();
            }
        }

        /// <summary>
        /// Sets arrangePictureBox from the section shape, then sets pictureBox from the code group,
        /// section shape, base stiffener type and, in some branches, the upper plate flag and
        /// stiffener subtype. In every branch the anchor type picks the image suffix: rod A, simple
        /// B, plate or pin C. A combination without a branch, such as complex stiffeners outside
        /// codes 515 and 514, keeps the previous image.
        /// </summary>
        private void UpdateFixedPicture()
        {
            // Only code 515 uses the Cm66 arrangement images. Code 514 falls to the else branch
            // here, although the pictureBox choice below groups it with 515.
            if (515 == (int)base.ThisData.Global.code)
            {
                switch (base.ThisData.SectionShapeType.sectionShapeType)
                {
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.I:
                        arrangePictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixArrangeCm66();
                        break;
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.O:
                        arrangePictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOArrangeCm66();
                        break;
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.R:
                        arrangePictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRArrangeCm66();
                        break;
                }
            }
            else
            {
                switch (base.ThisData.SectionShapeType.sectionShapeType)
                {
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.I:
                        arrangePictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixArrange();
                        break;
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.O:
                        arrangePictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOArrange();
                        break;
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.R:
                        arrangePictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRArrange();
                        break;
                }
            }
            // Codes 523, 526, 524 and 508 choose the main picture in this branch and codes 515 and
            // 514 in the branch below; any other code leaves pictureBox unchanged.
            if (523 == (int)base.ThisData.Global.code 
			|| 526 == (int)base.ThisData.Global.code 
			|| 524 == (int)base.ThisData.Global.code 
			|| 508 == (int)base.ThisData.Global.code)
            {
                switch (base.ThisData.SectionShapeType.sectionShapeType)
                {
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.I:
                        if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.none == base.ThisData.BaseStiffTypes.stiffType)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixWithoutA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixWithoutB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixWithoutC();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.simple == base.ThisData.BaseStiffTypes.stiffType && !base.ThisData.BaseStiffTypes.isUpperPlate)
                        {
                            // Without an upper plate, simple stiffener subtypes Variant0, 2 and 4
                            // use the Simple2 pictures, and any other subtype uses the Simple
                            // ones.
                            if (REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant0 == base.ThisData.Stiffeners.simpleStiff.subType 
							|| REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant2 == base.ThisData.Stiffeners.simpleStiff.subType 
							|| REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant4 == base.ThisData.Stiffeners.simpleStiff.subType)
                            {
                                if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixSimple2A();
                                }
                                else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixSimple2B();
                                }
                                else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
								|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixSimple2C();
                                }
                            }
                            else
                            {
                                if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixSimpleA();
                                }
                                else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixSimpleB();
                                }
                                else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
								|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixSimpleC();
                                }
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.simple == base.ThisData.BaseStiffTypes.stiffType && base.ThisData.BaseStiffTypes.isUpperPlate)
                        {
                            // Simple stiffeners with an upper plate use the Plate2 pictures,
                            // whatever the subtype.
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixPlate2A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixPlate2B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixPlate2C();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.trapezoid == base.ThisData.BaseStiffTypes.stiffType && base.ThisData.BaseStiffTypes.isUpperPlate)
                        {
                            // Trapezoid stiffeners with an upper plate use the Plate1 pictures.
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixPlate1A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixPlate1B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixPlate1C();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.trapezoid == base.ThisData.BaseStiffTypes.stiffType && !base.ThisData.BaseStiffTypes.isUpperPlate)
                        {
                            // Without an upper plate, trapezoid subtypes Variant0, 1, 3 and 5 use
                            // the Trapezoid2 pictures, and any other subtype uses the Trapezoid
                            // ones. This branch reads trapezoidStiff rather than simpleStiff.
                            if (REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant0 == base.ThisData.Stiffeners.trapezoidStiff.subType 
							|| REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant1 == base.ThisData.Stiffeners.trapezoidStiff.subType 
							|| REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant3 == base.ThisData.Stiffeners.trapezoidStiff.subType 
							|| REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant5 == base.ThisData.Stiffeners.trapezoidStiff.subType)
                            {
                                if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixTrapezoid2A();
                                }
                                else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixTrapezoid2B();
                                }
                                else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
								|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixTrapezoid2C();
                                }
                            }
                            else
                            {
                                if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixTrapezoidA();
                                }
                                else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixTrapezoidB();
                                }
                                else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
								|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixTrapezoidC();
                                }
                            }
                        }
                        break;
                    // In this code group, O sections are handled only without stiffeners or with
                    // simple stiffeners; the upper plate flag and subtypes are not read.
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.O:
                        if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.none == base.ThisData.BaseStiffTypes.stiffType)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOWithoutA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOWithoutB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOWithoutC();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.simple == base.ThisData.BaseStiffTypes.stiffType)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOSimpleA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOSimpleB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOSimpleC();
                            }
                        }
                        break;
                    // R sections in this group handle none, simple and trapezoid stiffeners,
                    // ignoring the upper plate flag and subtypes.
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.R:
                        if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.none == base.ThisData.BaseStiffTypes.stiffType)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRWithoutA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRWithoutB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRWithoutC();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.simple == base.ThisData.BaseStiffTypes.stiffType)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRSimpleA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRSimpleB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRSimpleC();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.trapezoid == base.ThisData.BaseStiffTypes.stiffType)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRTrapezoidA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRTrapezoidB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRTrapezoidC();
                            }
                        }
                        break;
                }
            }
            else if ((int)base.ThisData.Global.code == 515 
			        || (int)base.ThisData.Global.code == 514)
            {
                switch (base.ThisData.SectionShapeType.sectionShapeType)
                {
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.I:
                        if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.none == base.ThisData.BaseStiffTypes.stiffType)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixWithoutA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixWithoutB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixWithoutC();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.simple == base.ThisData.BaseStiffTypes.stiffType)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixSimpleA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixSimpleB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixSimpleC();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.trapezoid == base.ThisData.BaseStiffTypes.stiffType)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixTrapezoidA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixTrapezoidB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixTrapezoidC();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.complex == base.ThisData.BaseStiffTypes.stiffType)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixPlate1A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixPlate1B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixPlate1C();
                            }
                        }
                        break;
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.O:
                        if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.none == base.ThisData.BaseStiffTypes.stiffType)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOWithoutA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOWithoutB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOWithoutC();
                            }
                            // This break leaves the switch, so the simple stiffener code below is
                            // reached only when stiffType is not none.
                            break;
                        }
                        // Any stiffener type other than simple leaves the picture unchanged for an
                        // O section in this code group.
                        if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.simple != base.ThisData.BaseStiffTypes.stiffType)
                        {
                            break;
                        }
                        // In each anchor type branch below, subtypes Variant0 and 1 share the
                        // OSimple picture, while Variant2 and Variant3 use OSimple2 and OSimple3.
                        // Any other subtype leaves the picture unchanged.
                        if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                        {
                            switch (base.ThisData.Stiffeners.simpleStiff.subType)
                            {
                                case REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant0:
                                case REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant1:
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOSimpleA();
                                    break;
                                case REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant2:
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOSimple2A();
                                    break;
                                case REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant3:
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOSimple3A();
                                    break;
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                        {
                            switch (base.ThisData.Stiffeners.simpleStiff.subType)
                            {
                                case REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant0:
                                case REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant1:
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOSimpleB();
                                    break;
                                case REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant2:
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOSimple2B();
                                    break;
                                case REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant3:
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOSimple3B();
                                    break;
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
						|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                        {
                            switch (base.ThisData.Stiffeners.simpleStiff.subType)
                            {
                                case REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant0:
                                case REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant1:
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOSimpleC();
                                    break;
                                case REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant2:
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOSimple2C();
                                    break;
                                case REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant3:
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixOSimple3C();
                                    break;
                            }
                        }
                        break;
                    case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.R:
                        if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.none == base.ThisData.BaseStiffTypes.stiffType)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRWithoutA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRWithoutB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRWithoutC();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.simple == base.ThisData.BaseStiffTypes.stiffType)
                        {
                            // Variant0 uses the RSimple pictures; any other subtype uses RSimple2.
                            if (REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant0 == base.ThisData.Stiffeners.simpleStiff.subType)
                            {
                                if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRSimpleA();
                                }
                                else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRSimpleB();
                                }
                                else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
								|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRSimpleC();
                                }
                            }
                            else
                            {
                                if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRSimple2A();
                                }
                                else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRSimple2B();
                                }
                                else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
								|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                                {
                                    pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRSimple2C();
                                }
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.trapezoid == base.ThisData.BaseStiffTypes.stiffType)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRTrapezoidA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRTrapezoidB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsFixRTrapezoidC();
                            }
                        }
                        break;
                }
            }
        }

        /// <summary>
        /// Picks the pinned-base picture from the section shape, base stiffener type, bolt
        /// arrangement and anchor type, with the same A, B, C suffix rule as the fixed pictures. It
        /// does not touch arrangePictureBox, which is hidden for a pinned base. Combinations
        /// without a branch, such as an O section with trapezoid stiffeners, keep the previous
        /// image.
        /// </summary>
        private void UpdatePinnedPicture()
        {
            switch (base.ThisData.SectionShapeType.sectionShapeType)
            {
                case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.I:
                    if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.none == base.ThisData.BaseStiffTypes.stiffType)
                    {
                        if (515 == (int)base.ThisData.Global.code 
						|| 514 == (int)base.ThisData.Global.code)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinWithout2ACm();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinWithout2BCm();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinWithout2CCm();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoHorizontal == base.ThisData.Anchors.Bolts.arrangement)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinWithout1A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinWithout1B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinWithout1C();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoVertical == base.ThisData.Anchors.Bolts.arrangement)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinWithout2A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinWithout2B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinWithout2C();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.FourCombined == base.ThisData.Anchors.Bolts.arrangement)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinWithoutA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinWithoutB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinWithoutC();
                            }
                        }
                    }
                    else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.simple == base.ThisData.BaseStiffTypes.stiffType)
                    {
                        // Simple stiffener pictures are numbered by arrangement: 1 for
                        // TwoHorizontal, 2 for TwoVertical and 3 for FourCombined. The trapezoid
                        // branch below uses the same numbering.
                        if (REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoHorizontal == base.ThisData.Anchors.Bolts.arrangement)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinSimple1A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinSimple1B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinSimple1C();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoVertical == base.ThisData.Anchors.Bolts.arrangement)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinSimple2A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinSimple2B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinSimple2C();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.FourCombined == base.ThisData.Anchors.Bolts.arrangement)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinSimple3A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinSimple3B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinSimple3C();
                            }
                        }
                    }
                    else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.trapezoid == base.ThisData.BaseStiffTypes.stiffType)
                    {
                        if (REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoHorizontal == base.ThisData.Anchors.Bolts.arrangement)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinTrapezoid1A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinTrapezoid1B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinTrapezoid1C();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoVertical == base.ThisData.Anchors.Bolts.arrangement)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinTrapezoid2A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinTrapezoid2B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinTrapezoid2C();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.FourCombined == base.ThisData.Anchors.Bolts.arrangement)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinTrapezoid3A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinTrapezoid3B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinTrapezoid3C();
                            }
                        }
                    }
                    break;
                case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.O:
                    // O sections without stiffeners choose by anchor type only; the arrangement is
                    // not read.
                    if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.none == base.ThisData.BaseStiffTypes.stiffType)
                    {
                        if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                        {
                            pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinOWithoutA();
                        }
                        else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                        {
                            pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinOWithoutB();
                        }
                        else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
						|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                        {
                            pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinOWithoutC();
                        }
                    }
                    else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.simple == base.ThisData.BaseStiffTypes.stiffType)
                    {
                        // Both two-bolt arrangements share the OSimple1 pictures; FourCombined
                        // uses OSimple2.
                        if (REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoHorizontal == base.ThisData.Anchors.Bolts.arrangement 
						|| REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoVertical == base.ThisData.Anchors.Bolts.arrangement)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinOSimple1A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinOSimple1B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinOSimple1C();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.FourCombined == base.ThisData.Anchors.Bolts.arrangement)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinOSimple2A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinOSimple2B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinOSimple2C();
                            }
                        }
                    }
                    break;
                case REX.DSteelConnColumnB.Data.SectionShapeTypeParams.SectionShapeType.R:
                    if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.none == base.ThisData.BaseStiffTypes.stiffType)
                    {
                        // Both two-bolt arrangements share RWithout1; FourCombined uses RWithout2.
                        if (REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoHorizontal == base.ThisData.Anchors.Bolts.arrangement 
						|| REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoVertical == base.ThisData.Anchors.Bolts.arrangement)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinRWithout1A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinRWithout1B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinRWithout1C();
                            }
                        }
                        else if (REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.FourCombined == base.ThisData.Anchors.Bolts.arrangement)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinRWithout2A();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinRWithout2B();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinRWithout2C();
                            }
                        }
                    }
                    else if (REX.DSteelConnColumnB.Data.BaseStiffTypesParams.StiffTypes.simple == base.ThisData.BaseStiffTypes.stiffType)
                    {
                        // This choice reads the trapezoid stiffener subtype: Variant3 gives the
                        // RSimple pictures, and any other subtype gives the RTrapezoid ones.
                        if (REX.DSteelConnColumnB.Data.StiffParams.SubTypes.Variant3 == base.ThisData.Stiffeners.trapezoidStiff.subType)
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinRSimpleA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinRSimpleB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinRSimpleC();
                            }
                        }
                        else
                        {
                            if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinRTrapezoidA();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinRTrapezoidB();
                            }
                            else if (REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate == base.ThisData.Anchors.Type 
							|| REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin == base.ThisData.Anchors.Type)
                            {
                                pictureBox.Image = REX.DSteelConnColumnB.Properties.Resources.BmpAnchorsPinRTrapezoidC();
                            }
                        }
                    }
                    break;
            }
        }

        /// <summary>
        /// Writes the chosen arrangement into ThisData and the matching counts into nVEditBox and
        /// nHEditBox, then redraws the picture and reruns the control query. The counts go only
        /// into the boxes; SetData_* move them into Bolts.rows and cols later. An index outside 0
        /// to 2 changes no data but still refreshes.
        /// </summary>
        private void ArrangeComboBoxImage_SelectedIndexChanged(object sender, EventArgs e)
        {
            // InitializeComponent wires this handler only to arrangeComboBoxImage, so sender is
            // that combo.
            var comboBox = sender as ImageComboControls.ImageComboBox; switch (comboBox.SelectedIndex)
            {
                case 0:
                    base.ThisData.Anchors.Bolts.arrangement = REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoVertical;
                    // Index 0 is two rows in one column; index 1 below is one row of two, and
                    // index 2 is two by two.
                    base.DFM.SetDataBase(nVEditBox, 2);
                    base.DFM.SetDataBase(nHEditBox, 1);
                    break;
                case 1:
                    base.ThisData.Anchors.Bolts.arrangement = REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.TwoHorizontal;
                    base.DFM.SetDataBase(nVEditBox, 1);
                    base.DFM.SetDataBase(nHEditBox, 2);
                    break;
                case 2:
                    base.ThisData.Anchors.Bolts.arrangement = REX.DSteelConnColumnB.Data.FootBoltsParams.BoltsArrangement.FourCombined;
                    base.DFM.SetDataBase(nVEditBox, 2);
                    base.DFM.SetDataBase(nHEditBox, 2);
                    break;
            }
            // The picture reads the new arrangement, and the query then disables the spacing that
            // the arrangement makes unused.
            UpdatePicture(); base.Query(QueryProperControls);
        }

        /// <summary>
        /// Maps the chosen image to Anchors.Type and, for plates, to AnchorPlate.type. For code 508
        /// with IsInterfaceType4 set, it also reloads the diameter list for the new type and
        /// rebuilds diameterComboBox, keeping the current diameter text. It ends with the same
        /// picture and query refresh as the arrangement handler.
        /// </summary>
        private void TypeComboBoxImage_SelectedIndexChanged(object sender, EventArgs e)
        {
            var comboBox = sender as ImageComboControls.ImageComboBox; switch (comboBox.SelectedIndex)
            {
                // Indexes 0 and 2 both set a plate anchor; the plate type distinguishes the rect
                // image from the tube image.
                case 0:
                    base.ThisData.Anchors.Type = REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate;
                    base.ThisData.Anchors.AnchorPlate.type = REX.DSteelConnColumnB.Data.AnchorPlateParams.AnchorPlateType.rect;
                    break;
                case 1:
                    base.ThisData.Anchors.Type = REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.rod;
                    break;
                case 2:
                    base.ThisData.Anchors.Type = REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate;
                    base.ThisData.Anchors.AnchorPlate.type = REX.DSteelConnColumnB.Data.AnchorPlateParams.AnchorPlateType.tube;
                    break;
                // Index 3 means pin for codes 515 and 514 and simple for 508, 523, 524 and 526,
                // matching FillAnchorTypeCombo; for any other code the type is left unchanged.
                case 3:
                    if ((int)base.ThisData.Global.code == 515 
			        || (int)base.ThisData.Global.code == 514)
                    {
                        base.ThisData.Anchors.Type = REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.pin;
                    }
                    else if (508 == (int)base.ThisData.Global.code 
				    || 523 == (int)base.ThisData.Global.code 
				    || 526 == (int)base.ThisData.Global.code 
				    || 524 == (int)base.ThisData.Global.code)
                    {
                        base.ThisData.Anchors.Type = REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple;
                    }
                    break;
                // Index 4 exists only in the five-image list.
                case 4:
                    base.ThisData.Anchors.Type = REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.simple;
                    break;
            }
            if ( base.ThisMainExtension.IsInterfaceType4 
            &&   508 == (int)base.ThisData.Global.code )
            {
                // The argument is the combo index plus one, so the first type loads with 1; for
                // example, index 2 loads with 3.
                base.ThisMainExtension.RobotFactoryAccess.LoadAnchorBoltDiameters(comboBox.SelectedIndex+1);
  
                // Saved before Items.Clear, which drops the selection the text came from.
                string diameterText = diameterComboBox.Text;
                diameterComboBox.Items.Clear();
                if (base.ThisData.Global.availableAnchorBoltDiameters.Length > 0)
                {
                    diameterComboBox.Items.AddRange(base.ThisData.Global.availableAnchorBoltDiameters);
                }
                else
                {
                    diameterComboBox.Items.Add(diameterText);
                }
                // Same keep-the-current-diameter rule as SetDialog_Robot: if the text is not in
                // the new list, it is appended and selected. A selection fires
                // DiameterComboBox_SelectedIndexChanged.
                diameterComboBox.SelectedItem = diameterText;
                if (diameterComboBox.SelectedIndex < 0)
                {
                    diameterComboBox.Items.Add(diameterText);
                    diameterComboBox.SelectedItem = diameterText;
                }
            }
            // Redraws for the new anchor type, and the query re-applies the L3, L4 and plate field
            // rules for it.
            UpdatePicture(); base.Query(QueryProperControls);
        }

        /// <summary>
        /// Wired to bpEditBox.TextChanged in InitializeComponent. For a tube plate it copies the
        /// width into the length box on every change, so the two stay equal.
        /// </summary>
        private void BpEditBox_TextChanged(object sender, EventArgs e)
        {
            if (base.ThisData.Anchors.Type == REX.DSteelConnColumnB.Data.AnchorParams.AnchorType.plate && base.ThisData.Anchors.AnchorPlate.type == REX.DSteelConnColumnB.Data.AnchorPlateParams.AnchorPlateType.tube)
            {
                lpEditBox.Text = bpEditBox.Text;
            }
        }

        /// <summary>
        /// Lets code outside this class set the m spacing. The value goes through DFM the same way
        /// stored data does, so it is expected in ThisData's units.
        /// </summary>
        public void SetMSpacing(double value)
        {
            base.DFM.SetDataBase(mEditBox, value);
        }

        /// <summary>
        /// Refreshes the combos, picture and control states for the current ThisData without
        /// rebinding the edit boxes, and does nothing before data is assigned. The type combo is
        /// filled before the arrangement combo, and both before the picture and query, which read
        /// the data their handlers write.
        /// </summary>
        public void RefreshAll()
        {
            if (base.ThisData == null)
                return;

            FillAnchorTypeCombo();
            SetArrangementSelection();
            UpdatePicture();
            base.Query(QueryProperControls);
        }

        /// <summary>
        /// Derives the hole diameter from the chosen bolt. availableDimensionsBolts is read at the
        /// combo's index, the value is stored in diameter_d0, and d0EditBox is given that value
        /// plus a clearance. The clearance is 0.020 in interface length units, converted to base
        /// units. Example: index 1 in a list of dimensions 16 and 20 stores 20 and passes 20 plus
        /// the clearance to the box; SetData_* later read that box back into diameter_d0.
        /// </summary>
        private void DiameterComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            const REX.Common.REXUnits.EnumUnits lengthUnit = REX.Common.REXUnits.EnumUnits.Length;
            ComboBox comboBox = sender as ComboBox;
            if (comboBox == null)
                return;
            double clearance = base.ThisExtension.Units.BaseFromInterface(0.020, lengthUnit);
            int index = comboBox.SelectedIndex;
            // An index past the end of availableDimensionsBolts, such as a diameter that was
            // appended because the list lacked it, leaves the hole diameter unchanged; -1 (no
            // selection) does the same.
            if (index >= base.ThisData.Global.availableDimensionsBolts.Length)
                return;
            if (index < 0)
                return;
            base.ThisData.Plates.Down.diameter_d0 = base.ThisData.Global.availableDimensionsBolts[index];
            base.DFM.SetDataBase(d0EditBox, base.ThisData.Plates.Down.diameter_d0 + clearance);
        }

        /// <summary>
        /// Releases components, which owns the two image lists, before the base disposal.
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
        /// Creates the controls, sets their properties from the resource manager and nests them.
        /// The anchor plate and washer groups sit inside the anchor group, and the spaces group,
        /// anchor group and pictureBox sit on this control. ApplyResources finds each control's
        /// entries by the name string passed to it, such as "groupBox1" for anchorPlateGroupBox, so
        /// those strings must match the resource keys rather than the field names. It also wires
        /// the bp text change and the diameter, type and arrangement selection events.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AnchorageControl));
            this.pictureBox = new Autodesk.REX.Controls.REXPictureBox();
            this.anchorGroupBox = new System.Windows.Forms.GroupBox();
            this.anchoragePanel = new System.Windows.Forms.Panel();
            this.d0EditBox = new Autodesk.REX.Controls.REXEditBox();
            this.d0IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.label12 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.washerGroupBox = new System.Windows.Forms.GroupBox();
            this.washerMaterialComboBox = new System.Windows.Forms.ComboBox();
            this.tppEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.bppEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.lppEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.rexIndexLabel7 = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rexIndexLabel8 = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rexIndexLabel9 = new REX.Common.Engine.Controls.REXIndexLabel();
            this.label10 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.label8 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.anchorPlateGroupBox = new System.Windows.Forms.GroupBox();
            this.plateMaterialComboBox = new System.Windows.Forms.ComboBox();
            this.tpEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.bpEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.lpEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.rexIndexLabel4 = new REX.Common.Engine.Controls.REXIndexLabel();
            this.rexIndexLabel5 = new REX.Common.Engine.Controls.REXIndexLabel();
            this.lpIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.typeLabel = new System.Windows.Forms.Label();
            this.classMaterComboBox = new System.Windows.Forms.ComboBox();
            this.diameterComboBox = new System.Windows.Forms.ComboBox();
            this.classMaterLabel = new System.Windows.Forms.Label();
            this.diameterLabel = new System.Windows.Forms.Label();
            this.l4EditBox = new Autodesk.REX.Controls.REXEditBox();
            this.l3EditBox = new Autodesk.REX.Controls.REXEditBox();
            this.l2EditBox = new Autodesk.REX.Controls.REXEditBox();
            this.l1EditBox = new Autodesk.REX.Controls.REXEditBox();
            this.l4IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.l3IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.l2IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.l1IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.typeComboBoxImage = new ImageComboControls.ImageComboBox();
            this.spacesGroupBox = new System.Windows.Forms.GroupBox();
            this.arrangePictureBox = new Autodesk.REX.Controls.REXPictureBox();
            this.mIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.eHLabel = new System.Windows.Forms.Label();
            this.nHIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.nVIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.mLabel = new System.Windows.Forms.Label();
            this.mEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.arrangeLabel = new System.Windows.Forms.Label();
            this.arrangeComboBoxImage = new ImageComboControls.ImageComboBox();
            this.nHEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.nVEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.eVLabel = new System.Windows.Forms.Label();
            this.nHLabel = new System.Windows.Forms.Label();
            this.nVLabel = new System.Windows.Forms.Label();
            this.eHIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.eVIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
            this.eHEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.eVEditBox = new Autodesk.REX.Controls.REXEditBox();
            this.anchorTypeImageList = new System.Windows.Forms.ImageList(this.components);
            this.anchorageImageList = new System.Windows.Forms.ImageList(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).BeginInit();
            this.anchorGroupBox.SuspendLayout();
            this.washerGroupBox.SuspendLayout();
            this.anchorPlateGroupBox.SuspendLayout();
            this.spacesGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.arrangePictureBox)).BeginInit();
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
            // AnchorGroupBox
            // 
            this.anchorGroupBox.Controls.Add(this.anchoragePanel);
            this.anchorGroupBox.Controls.Add(this.d0EditBox);
            this.anchorGroupBox.Controls.Add(this.d0IndexLabel);
            this.anchorGroupBox.Controls.Add(this.label12);
            this.anchorGroupBox.Controls.Add(this.label11);
            this.anchorGroupBox.Controls.Add(this.washerGroupBox);
            this.anchorGroupBox.Controls.Add(this.label10);
            this.anchorGroupBox.Controls.Add(this.label9);
            this.anchorGroupBox.Controls.Add(this.label8);
            this.anchorGroupBox.Controls.Add(this.label7);
            this.anchorGroupBox.Controls.Add(this.anchorPlateGroupBox);
            this.anchorGroupBox.Controls.Add(this.typeLabel);
            this.anchorGroupBox.Controls.Add(this.classMaterComboBox);
            this.anchorGroupBox.Controls.Add(this.diameterComboBox);
            this.anchorGroupBox.Controls.Add(this.classMaterLabel);
            this.anchorGroupBox.Controls.Add(this.diameterLabel);
            this.anchorGroupBox.Controls.Add(this.l4EditBox);
            this.anchorGroupBox.Controls.Add(this.l3EditBox);
            this.anchorGroupBox.Controls.Add(this.l2EditBox);
            this.anchorGroupBox.Controls.Add(this.l1EditBox);
            this.anchorGroupBox.Controls.Add(this.l4IndexLabel);
            this.anchorGroupBox.Controls.Add(this.l3IndexLabel);
            this.anchorGroupBox.Controls.Add(this.l2IndexLabel);
            this.anchorGroupBox.Controls.Add(this.l1IndexLabel);
            this.anchorGroupBox.Controls.Add(this.typeComboBoxImage);
            resources.ApplyResources(this.anchorGroupBox, "AnchorGroupBox");
            this.anchorGroupBox.Name = "AnchorGroupBox";
            this.anchorGroupBox.TabStop = false;
            // 
            // anchoragePanel
            // 
            resources.ApplyResources(this.anchoragePanel, "anchoragePanel");
            this.anchoragePanel.Name = "anchoragePanel";
            // 
            // d0EditBox
            // 
            this.d0EditBox.BackColor = System.Drawing.SystemColors.Window;
            this.d0EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.d0EditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.d0EditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.d0EditBox.Complex = false;
            this.d0EditBox.ComplexSeparator = ",";
            this.d0EditBox.ComplexSpaceSeparator = false;
            this.d0EditBox.ComplexUnitOnEnd = false;
            this.d0EditBox.CorrectValue = "";
            this.d0EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.d0EditBox.Epsilon = 0;
            this.d0EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.d0EditBox, "d0EditBox");
            this.d0EditBox.MaxTokens = 0;
            this.d0EditBox.MinTokens = 0;
            this.d0EditBox.Name = "d0EditBox";
            this.d0EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.d0EditBox.OriginalTextOnEnter = false;
            this.d0EditBox.RangeMax = 0D;
            this.d0EditBox.RangeMin = 0D;
            this.d0EditBox.RememberCorrect = false;
            this.d0EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.d0EditBox.RoundingIncrement = 1E-08;
            this.d0EditBox.Separator = ".";
            // 
            // d0IndexLabel
            // 
            this.d0IndexLabel.IndexCoeff = 0.9;
            this.d0IndexLabel.LeftAlign = false;
            resources.ApplyResources(this.d0IndexLabel, "d0IndexLabel");
            this.d0IndexLabel.Name = "d0IndexLabel";
            // 
            // label12
            // 
            resources.ApplyResources(this.label12, "label12");
            this.label12.Name = "label12";
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
            // 
            // groupBox2
            // 
            this.washerGroupBox.Controls.Add(this.washerMaterialComboBox);
            this.washerGroupBox.Controls.Add(this.tppEditBox);
            this.washerGroupBox.Controls.Add(this.bppEditBox);
            this.washerGroupBox.Controls.Add(this.lppEditBox);
            this.washerGroupBox.Controls.Add(this.rexIndexLabel7);
            this.washerGroupBox.Controls.Add(this.rexIndexLabel8);
            this.washerGroupBox.Controls.Add(this.rexIndexLabel9);
            resources.ApplyResources(this.washerGroupBox, "groupBox2");
            this.washerGroupBox.Name = "groupBox2";
            this.washerGroupBox.TabStop = false;
            // 
            // comboBox2
            // 
            this.washerMaterialComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.washerMaterialComboBox, "comboBox2");
            this.washerMaterialComboBox.Name = "comboBox2";
            // 
            // tppEditBox
            // 
            this.tppEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.tppEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.tppEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.tppEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.tppEditBox.Complex = false;
            this.tppEditBox.ComplexSeparator = ",";
            this.tppEditBox.ComplexSpaceSeparator = false;
            this.tppEditBox.ComplexUnitOnEnd = false;
            this.tppEditBox.CorrectValue = "";
            this.tppEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.tppEditBox.Epsilon = 0;
            this.tppEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.tppEditBox, "tppEditBox");
            this.tppEditBox.MaxTokens = 0;
            this.tppEditBox.MinTokens = 0;
            this.tppEditBox.Name = "tppEditBox";
            this.tppEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.tppEditBox.OriginalTextOnEnter = false;
            this.tppEditBox.RangeMax = 0D;
            this.tppEditBox.RangeMin = 0D;
            this.tppEditBox.RememberCorrect = false;
            this.tppEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.tppEditBox.RoundingIncrement = 1E-08;
            this.tppEditBox.Separator = ".";
            // 
            // bppEditBox
            // 
            this.bppEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.bppEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.bppEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.bppEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.bppEditBox.Complex = false;
            this.bppEditBox.ComplexSeparator = ",";
            this.bppEditBox.ComplexSpaceSeparator = false;
            this.bppEditBox.ComplexUnitOnEnd = false;
            this.bppEditBox.CorrectValue = "";
            this.bppEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.bppEditBox.Epsilon = 0;
            this.bppEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.bppEditBox, "bppEditBox");
            this.bppEditBox.MaxTokens = 0;
            this.bppEditBox.MinTokens = 0;
            this.bppEditBox.Name = "bppEditBox";
            this.bppEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.bppEditBox.OriginalTextOnEnter = false;
            this.bppEditBox.RangeMax = 0D;
            this.bppEditBox.RangeMin = 0D;
            this.bppEditBox.RememberCorrect = false;
            this.bppEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.bppEditBox.RoundingIncrement = 1E-08;
            this.bppEditBox.Separator = ".";
            // 
            // lppEditBox
            // 
            this.lppEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.lppEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.lppEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.lppEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.lppEditBox.Complex = false;
            this.lppEditBox.ComplexSeparator = ",";
            this.lppEditBox.ComplexSpaceSeparator = false;
            this.lppEditBox.ComplexUnitOnEnd = false;
            this.lppEditBox.CorrectValue = "";
            this.lppEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.lppEditBox.Epsilon = 0;
            this.lppEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.lppEditBox, "lppEditBox");
            this.lppEditBox.MaxTokens = 0;
            this.lppEditBox.MinTokens = 0;
            this.lppEditBox.Name = "lppEditBox";
            this.lppEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.lppEditBox.OriginalTextOnEnter = false;
            this.lppEditBox.RangeMax = 0D;
            this.lppEditBox.RangeMin = 0D;
            this.lppEditBox.RememberCorrect = false;
            this.lppEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.lppEditBox.RoundingIncrement = 1E-08;
            this.lppEditBox.Separator = ".";
            // 
            // rexIndexLabel7
            // 
            this.rexIndexLabel7.IndexCoeff = 0.9;
            this.rexIndexLabel7.LeftAlign = false;
            resources.ApplyResources(this.rexIndexLabel7, "rexIndexLabel7");
            this.rexIndexLabel7.Name = "rexIndexLabel7";
            // 
            // rexIndexLabel8
            // 
            this.rexIndexLabel8.IndexCoeff = 0.9;
            this.rexIndexLabel8.LeftAlign = false;
            resources.ApplyResources(this.rexIndexLabel8, "rexIndexLabel8");
            this.rexIndexLabel8.Name = "rexIndexLabel8";
            // 
            // rexIndexLabel9
            // 
            this.rexIndexLabel9.IndexCoeff = 0.9;
            this.rexIndexLabel9.LeftAlign = false;
            resources.ApplyResources(this.rexIndexLabel9, "rexIndexLabel9");
            this.rexIndexLabel9.Name = "rexIndexLabel9";
            // 
            // label10
            // 
            resources.ApplyResources(this.label10, "label10");
            this.label10.Name = "label10";
            // 
            // label9
            // 
            resources.ApplyResources(this.label9, "label9");
            this.label9.Name = "label9";
            // 
            // label8
            // 
            resources.ApplyResources(this.label8, "label8");
            this.label8.Name = "label8";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // groupBox1
            // 
            this.anchorPlateGroupBox.Controls.Add(this.plateMaterialComboBox);
            this.anchorPlateGroupBox.Controls.Add(this.tpEditBox);
            this.anchorPlateGroupBox.Controls.Add(this.bpEditBox);
            this.anchorPlateGroupBox.Controls.Add(this.lpEditBox);
            this.anchorPlateGroupBox.Controls.Add(this.rexIndexLabel4);
            this.anchorPlateGroupBox.Controls.Add(this.rexIndexLabel5);
            this.anchorPlateGroupBox.Controls.Add(this.lpIndexLabel);
            resources.ApplyResources(this.anchorPlateGroupBox, "groupBox1");
            this.anchorPlateGroupBox.Name = "groupBox1";
            this.anchorPlateGroupBox.TabStop = false;
            // 
            // comboBox1
            // 
            this.plateMaterialComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.plateMaterialComboBox, "comboBox1");
            this.plateMaterialComboBox.Name = "comboBox1";
            // 
            // tpEditBox
            // 
            this.tpEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.tpEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.tpEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.tpEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.tpEditBox.Complex = false;
            this.tpEditBox.ComplexSeparator = ",";
            this.tpEditBox.ComplexSpaceSeparator = false;
            this.tpEditBox.ComplexUnitOnEnd = false;
            this.tpEditBox.CorrectValue = "";
            this.tpEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.tpEditBox.Epsilon = 0;
            this.tpEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.tpEditBox, "tpEditBox");
            this.tpEditBox.MaxTokens = 0;
            this.tpEditBox.MinTokens = 0;
            this.tpEditBox.Name = "tpEditBox";
            this.tpEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.tpEditBox.OriginalTextOnEnter = false;
            this.tpEditBox.RangeMax = 0D;
            this.tpEditBox.RangeMin = 0D;
            this.tpEditBox.RememberCorrect = false;
            this.tpEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.tpEditBox.RoundingIncrement = 1E-08;
            this.tpEditBox.Separator = ".";
            // 
            // bpEditBox
            // 
            this.bpEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.bpEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.bpEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.bpEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.bpEditBox.Complex = false;
            this.bpEditBox.ComplexSeparator = ",";
            this.bpEditBox.ComplexSpaceSeparator = false;
            this.bpEditBox.ComplexUnitOnEnd = false;
            this.bpEditBox.CorrectValue = "";
            this.bpEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.bpEditBox.Epsilon = 0;
            this.bpEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.bpEditBox, "bpEditBox");
            this.bpEditBox.MaxTokens = 0;
            this.bpEditBox.MinTokens = 0;
            this.bpEditBox.Name = "bpEditBox";
            this.bpEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.bpEditBox.OriginalTextOnEnter = false;
            this.bpEditBox.RangeMax = 0D;
            this.bpEditBox.RangeMin = 0D;
            this.bpEditBox.RememberCorrect = false;
            this.bpEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.bpEditBox.RoundingIncrement = 1E-08;
            this.bpEditBox.Separator = ".";
            this.bpEditBox.TextChanged += new System.EventHandler(this.BpEditBox_TextChanged);
            // 
            // lpEditBox
            // 
            this.lpEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.lpEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.lpEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.lpEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.lpEditBox.Complex = false;
            this.lpEditBox.ComplexSeparator = ",";
            this.lpEditBox.ComplexSpaceSeparator = false;
            this.lpEditBox.ComplexUnitOnEnd = false;
            this.lpEditBox.CorrectValue = "";
            this.lpEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.lpEditBox.Epsilon = 0;
            this.lpEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.lpEditBox, "lpEditBox");
            this.lpEditBox.MaxTokens = 0;
            this.lpEditBox.MinTokens = 0;
            this.lpEditBox.Name = "lpEditBox";
            this.lpEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.lpEditBox.OriginalTextOnEnter = false;
            this.lpEditBox.RangeMax = 0D;
            this.lpEditBox.RangeMin = 0D;
            this.lpEditBox.RememberCorrect = false;
            this.lpEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.lpEditBox.RoundingIncrement = 1E-08;
            this.lpEditBox.Separator = ".";
            // 
            // rexIndexLabel4
            // 
            this.rexIndexLabel4.IndexCoeff = 0.9;
            this.rexIndexLabel4.LeftAlign = false;
            resources.ApplyResources(this.rexIndexLabel4, "rexIndexLabel4");
            this.rexIndexLabel4.Name = "rexIndexLabel4";
            // 
            // rexIndexLabel5
            // 
            this.rexIndexLabel5.IndexCoeff = 0.9;
            this.rexIndexLabel5.LeftAlign = false;
            resources.ApplyResources(this.rexIndexLabel5, "rexIndexLabel5");
            this.rexIndexLabel5.Name = "rexIndexLabel5";
            // 
            // lpIndexLabel
            // 
            this.lpIndexLabel.IndexCoeff = 0.9;
            this.lpIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.lpIndexLabel, "lpIndexLabel");
            this.lpIndexLabel.Name = "lpIndexLabel";
            // 
            // TypeLabel
            // 
            resources.ApplyResources(this.typeLabel, "TypeLabel");
            this.typeLabel.Name = "TypeLabel";
            // 
            // ClassMaterComboBox
            // 
            this.classMaterComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.classMaterComboBox, "ClassMaterComboBox");
            this.classMaterComboBox.Name = "ClassMaterComboBox";
            // 
            // DiameterComboBox
            // 
            this.diameterComboBox.FormattingEnabled = true;
            resources.ApplyResources(this.diameterComboBox, "DiameterComboBox");
            this.diameterComboBox.Name = "DiameterComboBox";
            this.diameterComboBox.SelectedIndexChanged += new System.EventHandler(this.DiameterComboBox_SelectedIndexChanged);
            // 
            // ClassMaterLabel
            // 
            resources.ApplyResources(this.classMaterLabel, "ClassMaterLabel");
            this.classMaterLabel.Name = "ClassMaterLabel";
            // 
            // DimaeterLabel
            // 
            resources.ApplyResources(this.diameterLabel, "DimaeterLabel");
            this.diameterLabel.Name = "DimaeterLabel";
            // 
            // L4EditBox
            // 
            this.l4EditBox.BackColor = System.Drawing.SystemColors.Window;
            this.l4EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.l4EditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.l4EditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.l4EditBox.Complex = false;
            this.l4EditBox.ComplexSeparator = ",";
            this.l4EditBox.ComplexSpaceSeparator = false;
            this.l4EditBox.ComplexUnitOnEnd = false;
            this.l4EditBox.CorrectValue = "";
            this.l4EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.l4EditBox.Epsilon = 0;
            this.l4EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.l4EditBox, "L4EditBox");
            this.l4EditBox.MaxTokens = 0;
            this.l4EditBox.MinTokens = 0;
            this.l4EditBox.Name = "L4EditBox";
            this.l4EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.l4EditBox.OriginalTextOnEnter = false;
            this.l4EditBox.RangeMax = 0D;
            this.l4EditBox.RangeMin = 0D;
            this.l4EditBox.RememberCorrect = false;
            this.l4EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.l4EditBox.RoundingIncrement = 1E-08;
            this.l4EditBox.Separator = ".";
            // 
            // L3EditBox
            // 
            this.l3EditBox.BackColor = System.Drawing.SystemColors.Window;
            this.l3EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.l3EditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.l3EditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.l3EditBox.Complex = false;
            this.l3EditBox.ComplexSeparator = ",";
            this.l3EditBox.ComplexSpaceSeparator = false;
            this.l3EditBox.ComplexUnitOnEnd = false;
            this.l3EditBox.CorrectValue = "";
            this.l3EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.l3EditBox.Epsilon = 0;
            this.l3EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.l3EditBox, "L3EditBox");
            this.l3EditBox.MaxTokens = 0;
            this.l3EditBox.MinTokens = 0;
            this.l3EditBox.Name = "L3EditBox";
            this.l3EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.l3EditBox.OriginalTextOnEnter = false;
            this.l3EditBox.RangeMax = 0D;
            this.l3EditBox.RangeMin = 0D;
            this.l3EditBox.RememberCorrect = false;
            this.l3EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.l3EditBox.RoundingIncrement = 1E-08;
            this.l3EditBox.Separator = ".";
            // 
            // L2EditBox
            // 
            this.l2EditBox.BackColor = System.Drawing.SystemColors.Window;
            this.l2EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.l2EditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.l2EditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.l2EditBox.Complex = false;
            this.l2EditBox.ComplexSeparator = ",";
            this.l2EditBox.ComplexSpaceSeparator = false;
            this.l2EditBox.ComplexUnitOnEnd = false;
            this.l2EditBox.CorrectValue = "";
            this.l2EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.l2EditBox.Epsilon = 0;
            this.l2EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.l2EditBox, "L2EditBox");
            this.l2EditBox.MaxTokens = 0;
            this.l2EditBox.MinTokens = 0;
            this.l2EditBox.Name = "L2EditBox";
            this.l2EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.l2EditBox.OriginalTextOnEnter = false;
            this.l2EditBox.RangeMax = 0D;
            this.l2EditBox.RangeMin = 0D;
            this.l2EditBox.RememberCorrect = false;
            this.l2EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.l2EditBox.RoundingIncrement = 1E-08;
            this.l2EditBox.Separator = ".";
            // 
            // L1EditBox
            // 
            this.l1EditBox.BackColor = System.Drawing.SystemColors.Window;
            this.l1EditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.l1EditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.l1EditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.l1EditBox.Complex = false;
            this.l1EditBox.ComplexSeparator = ",";
            this.l1EditBox.ComplexSpaceSeparator = false;
            this.l1EditBox.ComplexUnitOnEnd = false;
            this.l1EditBox.CorrectValue = "";
            this.l1EditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.l1EditBox.Epsilon = 0;
            this.l1EditBox.InvalidCharacters = "";
            resources.ApplyResources(this.l1EditBox, "L1EditBox");
            this.l1EditBox.MaxTokens = 0;
            this.l1EditBox.MinTokens = 0;
            this.l1EditBox.Name = "L1EditBox";
            this.l1EditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.l1EditBox.OriginalTextOnEnter = false;
            this.l1EditBox.RangeMax = 0D;
            this.l1EditBox.RangeMin = 0D;
            this.l1EditBox.RememberCorrect = false;
            this.l1EditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.l1EditBox.RoundingIncrement = 1E-08;
            this.l1EditBox.Separator = ".";
            // 
            // L4IndexLabel
            // 
            this.l4IndexLabel.IndexCoeff = 0.9;
            this.l4IndexLabel.LeftAlign = false;
            resources.ApplyResources(this.l4IndexLabel, "L4IndexLabel");
            this.l4IndexLabel.Name = "L4IndexLabel";
            // 
            // L3IndexLabel
            // 
            this.l3IndexLabel.IndexCoeff = 0.9;
            this.l3IndexLabel.LeftAlign = false;
            resources.ApplyResources(this.l3IndexLabel, "L3IndexLabel");
            this.l3IndexLabel.Name = "L3IndexLabel";
            // 
            // L2IndexLabel
            // 
            this.l2IndexLabel.IndexCoeff = 0.9;
            this.l2IndexLabel.LeftAlign = false;
            resources.ApplyResources(this.l2IndexLabel, "L2IndexLabel");
            this.l2IndexLabel.Name = "L2IndexLabel";
            // 
            // L1IndexLabel
            // 
            this.l1IndexLabel.IndexCoeff = 0.9;
            this.l1IndexLabel.LeftAlign = false;
            resources.ApplyResources(this.l1IndexLabel, "L1IndexLabel");
            this.l1IndexLabel.Name = "L1IndexLabel";
            // 
            // TypeComboBoxImage
            // 
            this.typeComboBoxImage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.typeComboBoxImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.typeComboBoxImage.FormattingEnabled = true;
            resources.ApplyResources(this.typeComboBoxImage, "TypeComboBoxImage");
            this.typeComboBoxImage.Name = "TypeComboBoxImage";
            this.typeComboBoxImage.SelectedIndexChanged += new System.EventHandler(this.TypeComboBoxImage_SelectedIndexChanged);
            // 
            // SpacesGroupBox
            // 
            this.spacesGroupBox.Controls.Add(this.arrangePictureBox);
            this.spacesGroupBox.Controls.Add(this.mIndexLabel);
            this.spacesGroupBox.Controls.Add(this.eHLabel);
            this.spacesGroupBox.Controls.Add(this.nHIndexLabel);
            this.spacesGroupBox.Controls.Add(this.nVIndexLabel);
            this.spacesGroupBox.Controls.Add(this.mLabel);
            this.spacesGroupBox.Controls.Add(this.mEditBox);
            this.spacesGroupBox.Controls.Add(this.arrangeLabel);
            this.spacesGroupBox.Controls.Add(this.arrangeComboBoxImage);
            this.spacesGroupBox.Controls.Add(this.nHEditBox);
            this.spacesGroupBox.Controls.Add(this.nVEditBox);
            this.spacesGroupBox.Controls.Add(this.eVLabel);
            this.spacesGroupBox.Controls.Add(this.nHLabel);
            this.spacesGroupBox.Controls.Add(this.nVLabel);
            this.spacesGroupBox.Controls.Add(this.eHIndexLabel);
            this.spacesGroupBox.Controls.Add(this.eVIndexLabel);
            this.spacesGroupBox.Controls.Add(this.eHEditBox);
            this.spacesGroupBox.Controls.Add(this.eVEditBox);
            resources.ApplyResources(this.spacesGroupBox, "SpacesGroupBox");
            this.spacesGroupBox.Name = "SpacesGroupBox";
            this.spacesGroupBox.TabStop = false;
            // 
            // arrangePictureBox
            // 
            resources.ApplyResources(this.arrangePictureBox, "arrangePictureBox");
            this.arrangePictureBox.Name = "arrangePictureBox";
            this.arrangePictureBox.TabStop = false;
            // 
            // mIndexLabel
            // 
            this.mIndexLabel.IndexCoeff = 0.9;
            this.mIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.mIndexLabel, "mIndexLabel");
            this.mIndexLabel.Name = "mIndexLabel";
            // 
            // eHLabel
            // 
            resources.ApplyResources(this.eHLabel, "eHLabel");
            this.eHLabel.Name = "eHLabel";
            // 
            // nHIndexLabel
            // 
            this.nHIndexLabel.IndexCoeff = 0.9;
            this.nHIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.nHIndexLabel, "nHIndexLabel");
            this.nHIndexLabel.Name = "nHIndexLabel";
            // 
            // nVIndexLabel
            // 
            this.nVIndexLabel.IndexCoeff = 0.9;
            this.nVIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.nVIndexLabel, "nVIndexLabel");
            this.nVIndexLabel.Name = "nVIndexLabel";
            // 
            // mLabel
            // 
            resources.ApplyResources(this.mLabel, "mLabel");
            this.mLabel.Name = "mLabel";
            // 
            // mEditBox
            // 
            this.mEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.mEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.mEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.mEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.mEditBox.Complex = false;
            this.mEditBox.ComplexSeparator = ",";
            this.mEditBox.ComplexSpaceSeparator = false;
            this.mEditBox.ComplexUnitOnEnd = false;
            this.mEditBox.CorrectValue = "";
            this.mEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.mEditBox.Epsilon = 0;
            this.mEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.mEditBox, "mEditBox");
            this.mEditBox.MaxTokens = 0;
            this.mEditBox.MinTokens = 0;
            this.mEditBox.Name = "mEditBox";
            this.mEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.mEditBox.OriginalTextOnEnter = false;
            this.mEditBox.RangeMax = 0D;
            this.mEditBox.RangeMin = 0D;
            this.mEditBox.RememberCorrect = false;
            this.mEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.mEditBox.RoundingIncrement = 1E-08;
            this.mEditBox.Separator = ".";
            // 
            // arrangeLabel
            // 
            resources.ApplyResources(this.arrangeLabel, "arrangeLabel");
            this.arrangeLabel.Name = "arrangeLabel";
            // 
            // arrangeComboBoxImage
            // 
            this.arrangeComboBoxImage.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.arrangeComboBoxImage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.arrangeComboBoxImage.FormattingEnabled = true;
            resources.ApplyResources(this.arrangeComboBoxImage, "arrangeComboBoxImage");
            this.arrangeComboBoxImage.Name = "arrangeComboBoxImage";
            this.arrangeComboBoxImage.SelectedIndexChanged += new System.EventHandler(this.ArrangeComboBoxImage_SelectedIndexChanged);
            // 
            // nHEditBox
            // 
            this.nHEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.nHEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.nHEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.nHEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.nHEditBox.Complex = false;
            this.nHEditBox.ComplexSeparator = ",";
            this.nHEditBox.ComplexSpaceSeparator = false;
            this.nHEditBox.ComplexUnitOnEnd = false;
            this.nHEditBox.CorrectValue = "";
            this.nHEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.nHEditBox.Epsilon = 0;
            this.nHEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.nHEditBox, "nHEditBox");
            this.nHEditBox.MaxTokens = 0;
            this.nHEditBox.MinTokens = 0;
            this.nHEditBox.Name = "nHEditBox";
            this.nHEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.nHEditBox.OriginalTextOnEnter = false;
            this.nHEditBox.RangeMax = 0D;
            this.nHEditBox.RangeMin = 0D;
            this.nHEditBox.RememberCorrect = false;
            this.nHEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.nHEditBox.RoundingIncrement = 1E-08;
            this.nHEditBox.Separator = ".";
            // 
            // nVEditBox
            // 
            this.nVEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.nVEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.nVEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.nVEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.nVEditBox.Complex = false;
            this.nVEditBox.ComplexSeparator = ",";
            this.nVEditBox.ComplexSpaceSeparator = false;
            this.nVEditBox.ComplexUnitOnEnd = false;
            this.nVEditBox.CorrectValue = "";
            this.nVEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.nVEditBox.Epsilon = 0;
            this.nVEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.nVEditBox, "nVEditBox");
            this.nVEditBox.MaxTokens = 0;
            this.nVEditBox.MinTokens = 0;
            this.nVEditBox.Name = "nVEditBox";
            this.nVEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.nVEditBox.OriginalTextOnEnter = false;
            this.nVEditBox.RangeMax = 0D;
            this.nVEditBox.RangeMin = 0D;
            this.nVEditBox.RememberCorrect = false;
            this.nVEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.nVEditBox.RoundingIncrement = 1E-08;
            this.nVEditBox.Separator = ".";
            // 
            // eVLabel
            // 
            resources.ApplyResources(this.eVLabel, "eVLabel");
            this.eVLabel.Name = "eVLabel";
            // 
            // nHLabel
            // 
            resources.ApplyResources(this.nHLabel, "nHLabel");
            this.nHLabel.Name = "nHLabel";
            // 
            // nVlabel
            // 
            resources.ApplyResources(this.nVLabel, "nVlabel");
            this.nVLabel.Name = "nVlabel";
            // 
            // eHIndexLabel
            // 
            this.eHIndexLabel.IndexCoeff = 0.9;
            this.eHIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.eHIndexLabel, "eHIndexLabel");
            this.eHIndexLabel.Name = "eHIndexLabel";
            // 
            // eVIndexLabel
            // 
            this.eVIndexLabel.IndexCoeff = 0.9;
            this.eVIndexLabel.LeftAlign = false;
            resources.ApplyResources(this.eVIndexLabel, "eVIndexLabel");
            this.eVIndexLabel.Name = "eVIndexLabel";
            // 
            // eHEditBox
            // 
            this.eHEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.eHEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.eHEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.eHEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.eHEditBox.Complex = false;
            this.eHEditBox.ComplexSeparator = ",";
            this.eHEditBox.ComplexSpaceSeparator = false;
            this.eHEditBox.ComplexUnitOnEnd = false;
            this.eHEditBox.CorrectValue = "";
            this.eHEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.eHEditBox.Epsilon = 0;
            this.eHEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.eHEditBox, "eHEditBox");
            this.eHEditBox.MaxTokens = 0;
            this.eHEditBox.MinTokens = 0;
            this.eHEditBox.Name = "eHEditBox";
            this.eHEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.eHEditBox.OriginalTextOnEnter = false;
            this.eHEditBox.RangeMax = 0D;
            this.eHEditBox.RangeMin = 0D;
            this.eHEditBox.RememberCorrect = false;
            this.eHEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.eHEditBox.RoundingIncrement = 1E-08;
            this.eHEditBox.Separator = ".";
            // 
            // eVEditBox
            // 
            this.eVEditBox.BackColor = System.Drawing.SystemColors.Window;
            this.eVEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.eVEditBox.ColorBackgroundNeutral = System.Drawing.SystemColors.Window;
            this.eVEditBox.ColorBackgroundStandard = System.Drawing.SystemColors.Control;
            this.eVEditBox.Complex = false;
            this.eVEditBox.ComplexSeparator = ",";
            this.eVEditBox.ComplexSpaceSeparator = false;
            this.eVEditBox.ComplexUnitOnEnd = false;
            this.eVEditBox.CorrectValue = "";
            this.eVEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.SmallLength;
            this.eVEditBox.Epsilon = 0;
            this.eVEditBox.InvalidCharacters = "";
            resources.ApplyResources(this.eVEditBox, "eVEditBox");
            this.eVEditBox.MaxTokens = 0;
            this.eVEditBox.MinTokens = 0;
            this.eVEditBox.Name = "eVEditBox";
            this.eVEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Ignore;
            this.eVEditBox.OriginalTextOnEnter = false;
            this.eVEditBox.RangeMax = 0D;
            this.eVEditBox.RangeMin = 0D;
            this.eVEditBox.RememberCorrect = false;
            this.eVEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Exact;
            this.eVEditBox.RoundingIncrement = 1E-08;
            this.eVEditBox.Separator = ".";
            // 
            // AnchorTypeImageList
            // 
            this.anchorTypeImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
            resources.ApplyResources(this.anchorTypeImageList, "AnchorTypeImageList");
            this.anchorTypeImageList.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // AnchorageImageList
            // 
            this.anchorageImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
            resources.ApplyResources(this.anchorageImageList, "AnchorageImageList");
            this.anchorageImageList.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.spacesGroupBox);
            this.Controls.Add(this.anchorGroupBox);
            this.Controls.Add(this.pictureBox);
            this.Name = "UsrCtrlAnchorage";
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox)).EndInit();
            this.anchorGroupBox.ResumeLayout(false);
            this.anchorGroupBox.PerformLayout();
            this.washerGroupBox.ResumeLayout(false);
            this.washerGroupBox.PerformLayout();
            this.anchorPlateGroupBox.ResumeLayout(false);
            this.anchorPlateGroupBox.PerformLayout();
            this.spacesGroupBox.ResumeLayout(false);
            this.spacesGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.arrangePictureBox)).EndInit();
            this.ResumeLayout(false);
        }
    }
}
