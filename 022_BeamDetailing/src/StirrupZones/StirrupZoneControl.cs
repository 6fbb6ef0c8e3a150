/*
 * Edits the stirrup zone data of one beam span at a time, keeping a set of edit boxes, a zone-type
 * combo, two end checkboxes and a span spinner in step with the per-span arrays of the beam data's
 * ResultSet. InitializeLayout binds fourteen numbered slots of a ParameterBinder to the edit
 * boxes, sets starting limits, fills the combo and positions the spinner. Span changes then run
 * UpdateZone, which sets slot limits and values from the data at index m_iSpan - 1. Edits flow
 * back through OnValueChanged, which writes a slot into its array, and OnValueEdited, which may
 * ask the layout host to select region 2. The custom zone type takes a free spacing text in slot
 * 13, parsed and rebuilt by TryParseSpacingText and ApplySpacingText, and its leftover span length
 * goes to slot 1, while m_bIsSetting marks programmatic updates so handlers fired by them skip
 * follow-up calls.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Controls.CREXEditbox;
using BeamDesign;
using BeamReinforcement;
using REX.Common;
using REX.Common.Engine.Controls;
using REX.DReinfBeam.Resources.Images;
using BeamParameters;

namespace StirrupZones
{
	/// <summary>
	/// Required order: construct, then call InitializeLayout before any handler or getter needs
	/// m_ObjZone or the result set; CommitZoneState does nothing until InitializeLayout has created
	/// the binder.
	/// </summary>
	internal class StirrupZoneControl : REXExtensionControl
    {
        #region "Private Variables"
        /// <summary>
        /// True while the page is settled; cleared around programmatic updates (InitializeLayout,
        /// SetSpinnerValue, OnSpanChanged, RefreshIndex) so that OnTypeChanged skips UpdateZone and
        /// the handlers skip SelectRegion(2) for changes made by code rather than by the user.
        /// </summary>
        private bool m_bIsSetting;
        /// <summary>
        /// Set by OnValueChanged when it stores a slot into the data; OnValueEdited needs it true
        /// to notify the layout host and clears it afterwards, so one stored change leads to at
        /// most one notification.
        /// </summary>
        private bool m_bDataModified;
        /// <summary>
        /// Set while the spacing text in edS is being parsed or rebuilt; OnValueEdited does not
        /// rewrite the text while it is true.
        /// </summary>
        private bool m_bParsing;
        /// <summary>
        /// One-based number of the span being edited, matching the spinner value;
        /// TryGetCurrentIndex turns it into the zero-based array index, and 0 or less means no span
        /// is current.
        /// </summary>
        private int m_iSpan;
        
        /// <summary>
        /// Beam data taken from the extension; its ResultSet holds the per-span arrays read and
        /// written here, indexed by m_iSpan - 1, and SpanGeometry holds the span and support sizes
        /// used by the spacing formulas.
        /// </summary>
        private BeamDesignData m_gSC;
        /// <summary>
        /// Binds slot numbers 0 to 13 to the edit boxes; every read and write of those boxes goes
        /// through these slot numbers. It is null until InitializeLayout runs and is replaced by
        /// each later call.
        /// </summary>
        private ParameterBinder m_ObjZone;
        /// <summary>
        /// The owning extension, cast once in the constructor.
        /// </summary>
        private BeamReinforcementExtension objForm;
        private IContainer components;
        private GroupBox groupBox2;
        private Label label22;
        private Label label21;
        private Label label20;
        private Label label11;
        private Label label10;
        private Label label9;
        private Label label2;
        /// <summary>
        /// Zone type picker with four image items; its SelectedIndex is the number stored in
        /// BarNumbers and mapped to a kind by GetBarKind.
        /// </summary>
        private ImageComboControls.ImageComboBox comboBoxImage1;
        private ImageList imageList1;
        private Label label4;
        private Label label3;
        private Label label29;
        private Label label28;
        private Label label27;
        private Label label24;
        private Label label23;
        private Label label19;
        private Label label1;
        private Label label18;
        private Label label17;
        private Label label16;
        private Label label15;
        private Label label7;
        private Label label6;
        private Label label33;
        private Label label32;
        private Label label30;
        private GroupBox groupBox1;
        private GroupBox groupBox5;
        private GroupBox groupBox4;
        private Label label48;
        private Label label45;
        private Label label44;
        private Label label43;
        private Label label42;
        private Label label41;
        private Label label40;
        private Autodesk.REX.Controls.REXPictureBox pictureBox1;
        private Label label53;
        private Label label52;
        private Label label51;
        private Label label50;
        private Label label49;
        private GroupBox groupBox3;
        private Label label54;
        private Label label55;
        /// <summary>
        /// Span selector showing one-based span numbers; its ValueChanged event drives
        /// OnSpanChanged.
        /// </summary>
        private NumericUpDown numericUpDown1;
        private Autodesk.REX.Controls.REXPictureBox pictureBox2;
        /// <summary>
        /// End-support option, usable only on the last span when the last support's position is not
        /// 0.0 (see UpdateZone); its state is mirrored into IsCantilever.
        /// </summary>
        private CheckBox checkBox2;
        /// <summary>
        /// Start-support option, usable only on the first span when the first support's position is
        /// not 0.0; its state is mirrored into IsContinuous.
        /// </summary>
        private CheckBox checkBox1;
        private EditBox edL3;
        private EditBox edS3;
        private EditBox edL2;
        private EditBox edS2;
        private EditBox edL1;
        private EditBox edS1;
        private EditBox edSpanLen;
        private EditBox edDr;
        private EditBox edDl;
        private EditBox edSr;
        private EditBox edAr;
        private EditBox edSl;
        private EditBox edAl;
        /// <summary>
        /// Slot 13: the free spacing text of the custom zone type, made of count-times-spacing
        /// terms joined by the result set's plus symbol.
        /// </summary>
        private EditBox edS;
        private Label label13;
        private REXIndexLabel rilSpanLen;
        private Label label5;
        /// <summary>
        /// Unit-aware edit box used as a converter between spacing text and base values by
        /// TryParseLength and FormatLength; InitializeLayout registers it with spacing units.
        /// </summary>
        private Autodesk.REX.Controls.REXEditBox redStmp;
        #endregion

        #region "Constructor"
		/// <summary>
		/// Caches the extension and its beam data before the controls exist; the controls get their
		/// limits and values only later, in InitializeLayout, which fetches the beam data again.
		/// </summary>
		public StirrupZoneControl(REXExtension Ext)
            : base(Ext)
        {
            this.m_bIsSetting = false;
            objForm = (BeamReinforcementExtension)Ext;
            m_gSC = objForm.GetBeamData();
			this.InitializeComponent();
        }
		#endregion
		#region "Public Functions"

		/// <summary>
		/// Hands this page to the launcher, which applies label texts through the owning extension.
		/// </summary>
		public void RegisterControl() {ExtensionLaunching.ExtensionLauncher.ApplyLabels((BeamReinforcementExtension) this.ThisExtension, this);}
		/// <summary>
        /// This function sets initial values
        /// </summary>
        public void InitializeLayout()
        {
            // Starts unsettled so that events fired while the page is being filled do not call
            // SelectRegion(2) or rerun UpdateZone from OnTypeChanged.
            this.m_bIsSetting = false;
            // The spinner is opened to 0..300 and set to 0 first, so the Value assignment in
            // InitializeSpanSpinner is in range whatever limits an earlier call left, for spans up
            // to 300. The 0 itself is ignored by OnSpanChanged, which acts only on positive
            // values.
            this.numericUpDown1.Minimum = 0;
            this.numericUpDown1.Maximum = 300;
            this.numericUpDown1.Value = 0;

            // The beam data is fetched again so the page works on what the extension holds at this
            // call, not at construction.
            BeamReinforcementExtension fm = (BeamReinforcementExtension)this.ThisExtension;
            this.m_gSC = fm.GetBeamData();
            // A fresh binder with 14 slots is built on every call; handlers attached to an earlier
            // binder stay on that earlier object.
            this.m_ObjZone = new ParameterBinder((REXExtension)fm, 14, fm.ThisApplication.Context2.Product.Type);
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            // StartSpan holds the one-based span saved by CommitZoneState; InitializeSpanSpinner
            // clamps it into the valid range.
            this.m_iSpan = csc.StartSpan;
            // Slot numbers and the data OnValueChanged stores for each: 0 Offsets, 1 BottomCoords,
            // 2 PrimaryArea for One or Ratios otherwise, 3 Flanges (UpdateZone shows Depths there
            // for One), 4 PrimaryArea, 5 Depths, 6 ExtraArea, 7 Pitch, 8 MidDepth, 9 StartDepth,
            // 10 CoverAdjust, 11 EndDepth, 12 the span value (display only), 13 the spacing text
            // kept in BarNames.
            this.m_ObjZone.Bind(0, this.edDl);
            this.m_ObjZone.Bind(1, this.edDr);
            this.m_ObjZone.Bind(2, this.edS1);
            this.m_ObjZone.Bind(3, this.edL1);
            this.m_ObjZone.Bind(4, this.edS2);
            this.m_ObjZone.Bind(5, this.edL2);
            this.m_ObjZone.Bind(6, this.edS3);
            this.m_ObjZone.Bind(7, this.edL3);
            this.m_ObjZone.Bind(8, this.edSl);
            this.m_ObjZone.Bind(9, this.edAl);
            this.m_ObjZone.Bind(10, this.edSr);
            this.m_ObjZone.Bind(11, this.edAr);
            this.m_ObjZone.Bind(12, this.edSpanLen);
            this.m_ObjZone.Bind(13, this.edS);


            // redStmp gets spacing units so TryParseLength and FormatLength convert spacing text
            // to and from base values; its UnitSymbol is set to an empty string for the text read
            // back from it, and its base minimum is set to 0 just below.
            this.ThisExtension.DFM.AddUnitObject(this.redStmp, REXUnits.EnumUnits.Dimensions_Spacing, 1);
            this.redStmp.UnitSymbol = "";
            // These limits for slots 8 to 11 are only starting values; UpdateZone replaces them on
            // every span change, and there the minimums of slots 9 and 11 become startMin and
            // endMin.
            this.m_ObjZone.SetMaxValue(8, true, csc.MaxWidth());
            this.m_ObjZone.SetMaxValue(9, true, csc.NetWidth());
            this.m_ObjZone.SetMaxValue(10, true, csc.MaxHeight());
            this.m_ObjZone.SetMaxValue(11, true, csc.NetHeight());
            this.m_ObjZone.SetMinValue(8, true, csc.MinWidth());
            this.m_ObjZone.SetMinValue(9, true, csc.MinStartDepth());
            this.m_ObjZone.SetMinValue(10, true, csc.MinHeight());
            this.m_ObjZone.SetMinValue(11, true, csc.MinEndDepth());
            this.ThisExtension.DFM.SetBaseMinValue(this.redStmp, true, 0.0);

            // Order matters: the combo must hold its items before UpdateZone selects one, and the
            // spinner must be placed before the support picture is drawn from the checkbox states
            // that UpdateZone sets.
            this.FillTypeCombo();
            // Because the spinner was set to 0 above, assigning m_iSpan inside this call changes
            // its value and fires OnSpanChanged, which runs UpdateZone for the span and ends by
            // setting m_bIsSetting to true.
            this.InitializeSpanSpinner();
            this.UpdateSupportImage();

            // The handlers are attached after that first UpdateZone, so the values written into
            // the new binder while filling it do not come back through OnValueChanged.
            this.m_ObjZone.CellValueChanged += new ParameterBinder.CellValueChangedHandler(this.OnValueChanged);
            this.m_ObjZone.CellEdited += new ParameterBinder.CellEditedHandler(this.OnValueEdited);

            ((BeamReinforcementExtension)this.ThisExtension).GetLayoutHost().RebuildDrawing();

            // From here on, user edits, type changes and checkbox changes may select region 2 on
            // the layout host.
            this.m_bIsSetting = true;
        }

        /// <summary>
        /// This function stores the current span and updates the zone lengths
        /// </summary>
        public void CommitZoneState()
        {
            // Both checks fail until InitializeLayout has run, so an early call changes nothing.
            if (this.m_gSC != null && this.m_ObjZone != null)
            {
                BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
                // Stores the one-based span so the next InitializeLayout reopens the same span,
                // then lets the result set recompute its lengths.
                csc.StartSpan = this.m_iSpan;
                csc.UpdateLengths();
            }
        }

        /// <summary>
        /// This function sets control state
        /// </summary>
        /// <param name="a_bEnable">True - enabled, false - disabled</param>
        public void SetControlsEnabled(bool a_bEnable)
        {
            // Enabling rebuilds the whole page through InitializeLayout, which creates a fresh
            // binder and reruns UpdateZone; disabling only switches off the top-level controls,
            // and their children show as disabled through their parent.
            if (a_bEnable)
            {
                foreach (Control c in this.Controls)
                {
                    c.Enabled = true;
                }
                this.InitializeLayout();
            }
            else
            {
                foreach (Control c in this.Controls)
                {
                    c.Enabled = false;
                    if (!(c is GroupBox))
                    {
                        c.BackColor = System.Drawing.SystemColors.Window;
                    }
                }
            }
        }

        /// <summary>
        /// Sets maximum allowable span
        /// </summary>
        /// <param name="a_iNumber">Maximum allowable span</param>
        public void SetSpinnerMaximum(int a_iNumber)
        {
            // Setting Maximum below the current value makes the NumericUpDown lower its value to
            // the new maximum, which fires OnSpanChanged.
            this.numericUpDown1.Maximum = (decimal)a_iNumber;
        }

        /// <summary>
        /// Sets selected span
        /// </summary>
        /// <param name="a_iSpan">Zero base span number</param>
        public void SetSpinnerValue(int a_iSpan)
        {
            // Ignored while the page is not settled, for example during InitializeLayout. The
            // zero-based a_iSpan is shown one-based, so span 0 shows as 1; it must lie in the
            // spinner's 1..GeomNumberSpan range or the NumericUpDown throws. OnSpanChanged also
            // ends by setting the flag true.
            if (this.m_bIsSetting)
            {
                this.m_bIsSetting = false;

                this.numericUpDown1.Value = (decimal)a_iSpan + 1;

                this.m_bIsSetting = true;
            }
        }

        /// <summary>
        /// Call whenever data update is needed
        /// </summary>
        public void RefreshZone()
        {
            // Lengths are recomputed first so UpdateZone reads the new ones; for a custom span the
            // stored spacing text is then rebuilt, which also refreshes the remainder in slot 1.
            // UpdateZone does the same when Kinds says Custom, while this check goes by BarNumbers
            // through GetBarKind.
            this.m_gSC.ResultSet.UpdateLengths();
            
            int i;
            // i is m_iSpan - 1 whatever TryGetCurrentIndex returns.
            this.TryGetCurrentIndex(out i);
            this.UpdateZone();

            if (this.GetBarKind(i) == BarKinds.BarKind.Custom)
            {
                this.ApplySpacingText(this.m_gSC.ResultSet.GetBarName(i));
            }
        }

        /// <summary>
        /// Maps the stored zone-type number, which is the combo index, to a bar kind: 0, 1 and 3
        /// map to their own kinds, and 2 or any other value maps to Two. A span index at or
        /// past SpanCount gives the kind used for 0. Only the upper bound is checked.
        /// </summary>
        public BarKinds.BarKind GetBarKind(int a_iSpan)
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (a_iSpan < csc.SpanCount())
            {
                switch (csc.BarNumbers[a_iSpan])
                {
                    case 0:
                        return BarKinds.BarKind.One;
                    case 1:
                        return BarKinds.BarKind.Three;
                    case 3:
                        return BarKinds.BarKind.Custom;
                    default:
                        return BarKinds.BarKind.Two;
                }
            }
            return BarKinds.BarKind.One;
        }
        /// <summary>
        /// The value shown in slot 2. The One kind keeps it in PrimaryArea; every other kind
        /// keeps it in Ratios, matching the split in OnValueChanged case 2.
        /// </summary>
        public double GetDisplayValue(int a_iSpan)
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (a_iSpan < csc.SpanCount())
            {
                if (this.GetBarKind(a_iSpan) == BarKinds.BarKind.One)
                {
                    return csc.PrimaryArea[a_iSpan];
                }
                return csc.Ratios[a_iSpan];
            }
            return 0.0;
        }
        /// <summary>
        /// PrimaryArea is the slot 2 value for One and the slot 4 value for the other kinds, as
        /// UpdateZone shows them. Like every per-span getter here, an index at or past SpanCount
        /// gives 0.0.
        /// </summary>
        public double GetPrimaryArea(int a_iSpan)
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (a_iSpan < csc.SpanCount())
            {
                return csc.PrimaryArea[a_iSpan];
            }
            return 0.0;
        }
        /// <summary>
        /// Returns ExtraArea, the array slot 6 writes and UpdateZone shows in slot 6 for kinds
        /// other than One.
        /// </summary>
        public double GetSpanLength(int a_iSpan)
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (a_iSpan < csc.SpanCount())
            {
                return csc.ExtraArea[a_iSpan];
            }
            return 0.0;
        }
        /// <summary>
        /// For One: Depths - Offsets - BottomCoords, for example 5.0 - 0.3 - 0.2 = 4.5. Other
        /// kinds: Flanges - Offsets. Offsets and BottomCoords are the slot 0 and slot 1 values.
        /// </summary>
        public double GetNetLength(int a_iSpan)
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (a_iSpan < csc.SpanCount())
            {
                if (this.GetBarKind(a_iSpan) == BarKinds.BarKind.One)
                {
                    return csc.Depths[a_iSpan] - csc.Offsets[a_iSpan] - csc.BottomCoords[a_iSpan];
                }
                return csc.Flanges[a_iSpan] - csc.Offsets[a_iSpan];
            }
            return 0.0;
        }
        /// <summary>
        /// Only Two subtracts the slot 1 value from Depths.
        /// </summary>
        public double GetReducedLength(int a_iSpan)
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (a_iSpan < csc.SpanCount())
            {
                if (this.GetBarKind(a_iSpan) == BarKinds.BarKind.Two)
                {
                    return csc.Depths[a_iSpan] - csc.BottomCoords[a_iSpan];
                }
                return csc.Depths[a_iSpan];
            }
            return 0.0;
        }
        /// <summary>
        /// Slot 7 value less slot 1 value: Pitch 2.0 with BottomCoords 0.2 gives 1.8.
        /// </summary>
        public double GetNetPitch(int a_iSpan)
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (a_iSpan < csc.SpanCount())
            {
                return csc.Pitch[a_iSpan] - csc.BottomCoords[a_iSpan];
            }
            return 0.0;
        }
        /// <summary>
        /// The slot 0 value, which UpdateZone raises to startMin in the data when it is below it.
        /// </summary>
        public double GetCoverOffset(int a_iSpan)
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (a_iSpan < csc.SpanCount())
            {
                return csc.Offsets[a_iSpan];
            }
            return 0.0;
        }
        /// <summary>
        /// The slot 1 value, raised to endMin by UpdateZone and overwritten with the computed
        /// remainder when OnValueChanged accepts custom spacing text.
        /// </summary>
        public double GetHookOffset(int a_iSpan)
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (a_iSpan < csc.SpanCount())
            {
                return csc.BottomCoords[a_iSpan];
            }
            return 0.0;
        }
        /// <summary>
        /// The stored custom spacing text of the span, or an empty string for an index past
        /// SpanCount; ApplySpacingText clears the stored text when its terms overrun the span.
        /// </summary>
        public string GetZoneLabel(int a_iSpan)
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (a_iSpan < csc.SpanCount())
            {
                return csc.BarNames[a_iSpan];
            }
            return "";
        }
        /// <summary>
        /// The slot 8 value while IsContinuous is set, otherwise 0.0; it is one value of the result
        /// set, not a per-span entry.
        /// </summary>
        public double GetLeftExtension()
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (csc.IsContinuous)
            {
                return csc.MidDepth;
            }
            return 0.0;
        }
        /// <summary>
        /// The slot 10 value while IsCantilever is set, otherwise 0.0.
        /// </summary>
        public double GetRightExtension()
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (csc.IsCantilever)
            {
                return csc.CoverAdjust;
            }
            return 0.0;
        }
        /// <summary>
        /// The slot 9 value while IsContinuous is set, otherwise 0.0.
        /// </summary>
        public double GetLeftCover()
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (csc.IsContinuous)
            {
                return csc.StartDepth;
            }
            return 0.0;
        }
        /// <summary>
        /// The slot 11 value while IsCantilever is set, otherwise 0.0.
        /// </summary>
        public double GetRightCover()
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (csc.IsCantilever)
            {
                return csc.EndDepth;
            }
            return 0.0;
        }

        /// <summary>
        /// Reads the checkbox itself rather than IsContinuous; UpdateZone unchecks the box on every
        /// span but the first, so the two can differ.
        /// </summary>
        public bool LeftEndChecked()
        {
            return this.checkBox1.Checked;
        }
        /// <summary>
        /// Reads the checkbox itself rather than IsCantilever; UpdateZone unchecks the box on every
        /// span but the last.
        /// </summary>
        public bool RightEndChecked()
        {
            return this.checkBox2.Checked;
        }
        /// <summary>
        /// Returns what slot 3 shows: Depths for One and Flanges for the other kinds, matching
        /// UpdateZone.
        /// </summary>
        public double GetStartValue(int a_iSpan)
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (a_iSpan < csc.SpanCount())
            {
                if (this.GetBarKind(a_iSpan) == BarKinds.BarKind.One)
                {
                    return csc.Depths[a_iSpan];
                }
                return csc.Flanges[a_iSpan];
            }
            return 0.0;
        }
        /// <summary>
        /// Depths for every kind: shown in slot 3 for One and in slot 5 for the others, and
        /// recomputed by UpdateDepth.
        /// </summary>
        public double GetTotalLength(int a_iSpan)
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (a_iSpan < csc.SpanCount())
            {
                return csc.Depths[a_iSpan];
            }
            return 0.0;
        }
        /// <summary>
        /// The slot 7 value (Pitch), unreduced.
        /// </summary>
        public double GetMinimumSpacing(int a_iSpan)
        {
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (a_iSpan < csc.SpanCount())
            {
                return csc.Pitch[a_iSpan];
            }
            return 0.0;
        }
		/// <summary>
		/// Redraws the boxes for the zero-based span a_iSpan without making it current; m_iSpan is
		/// restored afterwards, so the spinner and TryGetCurrentIndex keep the previous span.
		/// m_bIsSetting ends true even if it was false before.
		/// </summary>
		public void RefreshIndex(int a_iSpan)
        {
            int previousSpan = this.m_iSpan;
            // a_iSpan 2 gives m_iSpan 3, so UpdateZone works on index 2.
            this.m_iSpan = a_iSpan + 1;
            this.m_bIsSetting = false;
            this.UpdateZone();
            this.m_bIsSetting = true;
            this.m_iSpan = previousSpan;
		}
        #endregion

        #region "Private Functions"
        /// <summary>
        /// This function adds image to combo box
        /// </summary>
        private void FillTypeCombo()
        {
            // Each ImageComboItem takes an image index, so item i shows image i; the item position
            // is the number later stored in BarNumbers: 0 One, 1 Three, 2 Two, 3 Custom, per
            // GetBarKind.
            this.imageList1.Images.Clear();
            this.imageList1.Images.Add(Images.ComboZone1());
            this.imageList1.Images.Add(Images.ComboZone2());
            this.imageList1.Images.Add(Images.ComboZone3());
            this.imageList1.Images.Add(Images.ComboZone4());

            // Clearing first keeps repeated InitializeLayout calls from adding duplicate items.
            this.comboBoxImage1.Items.Clear();
            this.comboBoxImage1.SetImageList(this.imageList1);
            this.comboBoxImage1.Items.Add(new ImageComboItem(0));
            this.comboBoxImage1.Items.Add(new ImageComboItem(1));
            this.comboBoxImage1.Items.Add(new ImageComboItem(2));
            this.comboBoxImage1.Items.Add(new ImageComboItem(3));
        }

        /// <summary>
        /// This functions updates checkbox state
        /// </summary>
        private void UpdateSupportImage()
        {
            // Picks one of four images from the two checkbox states, start box first and end box
            // second; the four branches cover every combination, so an image is always set.
            if (!this.checkBox1.Checked && !this.checkBox2.Checked)
            {
                this.pictureBox1.BackgroundImage = Images.SupportStirr00();
            }
            else if (this.checkBox1.Checked && !this.checkBox2.Checked)
            {
                this.pictureBox1.BackgroundImage = Images.SupportStirr10();
            }
            else if (this.checkBox1.Checked && this.checkBox2.Checked)
            {
                this.pictureBox1.BackgroundImage = Images.SupportStirr11();
            }
            else if (!this.checkBox1.Checked && this.checkBox2.Checked)
            {
                this.pictureBox1.BackgroundImage = Images.SupportStirr01();
            }
        }
        
        /// <summary>
        /// This function limits the span selector to the beam spans
        /// </summary>
        private void InitializeSpanSpinner()
        {
            // The span length box is display only; UpdateZone fills it through slot 12.
            this.edSpanLen.Enabled = false;
            
            // Clamps m_iSpan into 1..GeomNumberSpan: a stored 0 becomes 1, and 7 with five spans
            // becomes 5.
            this.m_iSpan = (this.m_iSpan > 0) ? this.m_iSpan : 1;
            this.m_iSpan = (this.m_iSpan <= this.m_gSC.SpanGeometry.GeomNumberSpan) ? this.m_iSpan : this.m_gSC.SpanGeometry.GeomNumberSpan;
            // Value is set while the range is still 0..300 from InitializeLayout, and the range is
            // narrowed afterwards; since m_iSpan already lies within 1..GeomNumberSpan, the
            // narrowing does not move it.
            this.numericUpDown1.Value = this.m_iSpan;
            this.numericUpDown1.Minimum = 1;
            this.numericUpDown1.Maximum = this.m_gSC.SpanGeometry.GeomNumberSpan;
        }


        /// <summary>
        /// This function sets enable/disable state
        /// </summary>
        /// <param name="a_controls">Control collection</param>
        /// <param name="a_bEnable">True - enabled, false - disabled</param>
        private void SetGroupEnabled(Control.ControlCollection a_controls, bool a_bEnable)
        {
            // Walks the collection recursively and changes only EditBox, Label and ComboBox
            // controls, so the checkbox inside the group stays usable and can switch the group
            // back on. A NumericUpDown and anything inside it are skipped.
            foreach (Control c in a_controls)
            {
                NumericUpDown upDown = c as NumericUpDown;
                if (upDown == null)
                {
                    EditBox editBox = c as EditBox;
                    if (editBox != null)
                    {
                        editBox.Enabled = a_bEnable;
                    }
                    Label label = c as Label;
                    if (label != null)
                    {
                        // Labels are greyed rather than disabled.
                        if (a_bEnable)
                        {
                            label.ForeColor = System.Drawing.SystemColors.ControlText;
                        }
                        else
                        {
                            label.ForeColor = System.Drawing.SystemColors.ControlDark;
                        }
                    }
                    ComboBox comboBox = c as ComboBox;
                    if (comboBox != null)
                    {
                        if (a_bEnable)
                        {
                            comboBox.Enabled = a_bEnable;
                        }
                        else
                        {
                            comboBox.Enabled = a_bEnable;
                            comboBox.BackColor = System.Drawing.SystemColors.Control;
                        }
                    }


                    // A control matching none of the types above is still descended into, which
                    // reaches boxes nested in inner containers.
                    if (c.Controls.Count > 0)
                    {
                        this.SetGroupEnabled(c.Controls, a_bEnable);
                    }
                }
            }
        }

        /// <summary>
        /// This function sets images and enable/disable fields
        /// depending on reinforcement type
        /// </summary>
        /// <param name="a_iSpan">Zero base span number</param>
        private void UpdateZoneType(int a_iSpan)
        {
            // Every box and label is first reset to enabled and normal colour, then each kind
            // switches off what it does not use, so the result depends only on the current kind
            // and not on the one before.
            this.edS1.Enabled = true;
            this.edL1.Enabled = true;
            this.edS2.Enabled = true;
            this.edL2.Enabled = true;
            this.edS3.Enabled = true;
            this.edL3.Enabled = true;
            this.edDr.Enabled = true;
            this.label1.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label15.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label17.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label19.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label20.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label21.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label7.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label6.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label22.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label3.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label4.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label16.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label18.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label23.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label24.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label9.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label10.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label11.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label5.ForeColor = System.Drawing.SystemColors.ControlText;
            this.label13.ForeColor = System.Drawing.SystemColors.ControlText;
            this.edS.Enabled = true;
            // One: among the zone boxes only edS1 (slot 2) stays editable, together with edDl and
            // edDr; edL1 shows Depths, and the second and third zone pairs and the spacing text
            // are off.
            if (this.GetBarKind(a_iSpan) == BarKinds.BarKind.One)
            {
                this.edL1.Enabled = false;
                this.edS2.Enabled = false;
                this.edL2.Enabled = false;
                this.edS3.Enabled = false;
                this.edL3.Enabled = false;
                this.edS1.OnDisableAction = EditBox.EOnDisable.Default;
                this.edL1.OnDisableAction = EditBox.EOnDisable.Default;
                this.edS2.OnDisableAction = EditBox.EOnDisable.Clear;
                this.edL2.OnDisableAction = EditBox.EOnDisable.Clear;
                this.edS3.OnDisableAction = EditBox.EOnDisable.Clear;
                this.edL3.OnDisableAction = EditBox.EOnDisable.Clear;
                this.label1.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label15.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label17.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label19.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label20.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label21.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label3.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label4.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label16.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label18.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label23.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label24.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label5.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label13.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.edS.Enabled = false;
                this.edS.OnDisableAction = EditBox.EOnDisable.Clear;
                this.pictureBox2.BackgroundImage = Images.SpanStirr1();
            }
            else if (this.GetBarKind(a_iSpan) == BarKinds.BarKind.Three)
            {
                this.edS1.OnDisableAction = EditBox.EOnDisable.Default;
                this.edL2.Enabled = false;
                this.edL2.OnDisableAction = EditBox.EOnDisable.Default;
                this.pictureBox2.BackgroundImage = Images.SpanStirr2();
                this.label5.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label13.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.edS.OnDisableAction = EditBox.EOnDisable.Clear;
                this.edS.Enabled = false;
            }
            else if (this.GetBarKind(a_iSpan) == BarKinds.BarKind.Custom)
            {
                this.edS1.Enabled = false;
                this.edL1.Enabled = false;
                this.edS2.Enabled = false;
                this.edL2.Enabled = false;
                this.edS3.Enabled = false;
                this.edL3.Enabled = false;
                this.edDr.Enabled = false;

                this.edS1.OnDisableAction = EditBox.EOnDisable.Clear;
                this.edL1.OnDisableAction = EditBox.EOnDisable.Clear;
                this.edS2.OnDisableAction = EditBox.EOnDisable.Clear;
                this.edL2.OnDisableAction = EditBox.EOnDisable.Clear;
                this.edS3.OnDisableAction = EditBox.EOnDisable.Clear;
                this.edL3.OnDisableAction = EditBox.EOnDisable.Clear;
                this.label1.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label15.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label17.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label19.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label20.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label21.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label7.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label6.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label22.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label9.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label10.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label11.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label3.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label4.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label16.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label18.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label23.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label24.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.pictureBox2.BackgroundImage = Images.SpanStirr4();
            }
            else
            {
                this.edL2.Enabled = false;
                this.edS3.Enabled = false;
                this.edL3.Enabled = false;
                this.edS1.OnDisableAction = EditBox.EOnDisable.Default;
                this.edL2.OnDisableAction = EditBox.EOnDisable.Default;
                this.edS3.OnDisableAction = EditBox.EOnDisable.Clear;
                this.edL3.OnDisableAction = EditBox.EOnDisable.Clear;
                this.label3.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label4.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label16.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label18.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label23.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label24.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label5.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.label13.ForeColor = System.Drawing.SystemColors.ControlDark;
                this.edS.Enabled = false;
                this.edS.OnDisableAction = EditBox.EOnDisable.Clear;
                this.pictureBox2.BackgroundImage = Images.SpanStirr3();
            }
        }

        /// <summary>
        /// Input data modified event handling
        /// It stores the changed value in the zone data of the current span
        /// </summary>
        /// <param name="sender">Event owner</param>
        /// <param name="index">Index of the changed value</param>
        /// <param name="what">Changed value description</param>
        private void OnValueChanged(object sender, int index, string what)
        {
            // Starts unmodified, so slot 12, which has no case, and the skipped branches of slots
            // 4 and 5 leave the flag false and OnValueEdited sends no notification.
            this.m_bDataModified = false;
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            int ni;
            // Nothing is stored when no span is current.
            if (this.TryGetCurrentIndex(out ni))
            {
                switch (index)
                {
                    case 0:
                        {
                            // For a custom span the spacing text is rebuilt, because the remainder
                            // ApplySpacingText writes to slot 1 subtracts Offsets.
                            csc.Offsets[ni] = this.m_ObjZone.GetValue(index);
                            this.m_bDataModified = true;
                            if (csc.Kinds[ni] == BarKinds.BarKind.Custom)
                            {
                                this.ApplySpacingText(csc.BarNames[ni]);
                            }
                            break;
                        }
                    case 1:
                        {
                            csc.BottomCoords[ni] = this.m_ObjZone.GetValue(index);
                            this.m_bDataModified = true;
                            break;
                        }
                    case 2:
                        {
                            // Slot 2 writes to a different array depending on the kind:
                            // PrimaryArea for One, Ratios for the others. GetDisplayValue
                            // reads it back with the same split.
                            if (this.GetBarKind(ni) == BarKinds.BarKind.One)
                            {
                                csc.PrimaryArea[ni] = this.m_ObjZone.GetValue(index);
                            }
                            else
                            {
                                csc.Ratios[ni] = this.m_ObjZone.GetValue(index);
                            }
                            this.m_bDataModified = true;
                            break;
                        }
                    case 3:
                        {
                            // UpdateDepth then recomputes Depths from the span data and writes it
                            // to slot 3 or 5, so the shown depth follows this edit.
                            csc.Flanges[ni] = this.m_ObjZone.GetValue(index);
                            this.UpdateDepth();

                            this.m_bDataModified = true;
                            break;
                        }
                    case 4:
                        {
                            // Slots 4 and 5 belong to the second zone, which One does not
                            // use. For that kind slot 3 already displays Depths, so storing these
                            // would overwrite it.
                            if (this.GetBarKind(ni) != BarKinds.BarKind.One)
                            {
                                csc.PrimaryArea[ni] = this.m_ObjZone.GetValue(index);
                                this.m_bDataModified = true;
                            }
                            break;
                        }
                    case 5:
                        {
                            if (this.GetBarKind(ni) != BarKinds.BarKind.One)
                            {
                                csc.Depths[ni] = this.m_ObjZone.GetValue(index);
                                this.m_bDataModified = true;
                            }
                            break;
                        }
                    case 6:
                        {
                            csc.ExtraArea[ni] = this.m_ObjZone.GetValue(index);
                            this.m_bDataModified = true;
                            break;
                        }
                    case 7:
                        {
                            // As with slot 3, Depths is recomputed after Pitch changes.
                            csc.Pitch[ni] = this.m_ObjZone.GetValue(index);
                            this.UpdateDepth();

                            this.m_bDataModified = true;
                            break;
                        }
                    case 8:
                        {
                            // Slots 8 to 11 write single values of the result set rather than
                            // per-span entries.
                            csc.MidDepth = this.m_ObjZone.GetValue(index);
                            this.m_bDataModified = true;
                            break;
                        }
                    case 9:
                        {
                            csc.StartDepth = this.m_ObjZone.GetValue(index);
                            this.m_bDataModified = true;
                            break;
                        }
                    case 10:
                        {
                            csc.CoverAdjust = this.m_ObjZone.GetValue(index);
                            this.m_bDataModified = true;
                            break;
                        }
                    case 11:
                        {
                            csc.EndDepth = this.m_ObjZone.GetValue(index);
                            this.m_bDataModified = true;
                            break;
                        }

                    case 13:
                        {
                            // On a successful parse the remainder goes to slot 1 first. A
                            // remainder of zero or more also stores the normalized text and the
                            // remainder and colours edS green; a negative one colours it red and
                            // keeps the old text in BarNames. For example 6.0 - 0.3 - 6.0 - 0.2 -
                            // 0.2 = -0.7 is rejected.
                            double remainder;
                            string text;
                            if (this.TryParseSpacingText(out text, out remainder))
                            {
                                this.m_ObjZone.SetValue(1, remainder);
                                if (remainder >= 0.0)
                                {
                                    csc.BarNames[ni] = text;
                                    this.edS.BackColor = System.Drawing.Color.LightGreen;
                                    this.m_ObjZone.SetValue(1, remainder);
                                    csc.BottomCoords[ni] = remainder;
                                }
                                else
                                {
                                    this.edS.BackColor = System.Drawing.Color.LightCoral;
                                }
                            }
                            else if (csc.Kinds[ni] == BarKinds.BarKind.Custom)
                            {
                                this.edS.BackColor = System.Drawing.Color.LightCoral;
                                this.m_ObjZone.SetValue(1, remainder);
                                csc.BottomCoords[ni] = remainder;
                            }
                            // The flag is set whichever branch ran, so OnValueEdited always
                            // follows up on slot 13 when the page is settled.
                            this.m_bDataModified = true;

                            break;
                        }
                }
            }
        }

        /// <summary>
        /// Zone layout event handling
        /// It calls some function for refreshing
        /// </summary>
        /// <param name="sender">Event owner</param>
        /// <param name="propertyIndex">Index of the edited value</param>
        private void OnValueEdited(object sender, int propertyIndex)
        {
            // Slots 0 to 11 and 13 share one condition: notify only when the page is settled and
            // OnValueChanged has just stored a value; slot 12 has no case.
            int ni;
            if (this.TryGetCurrentIndex(out ni))
            {
                switch (propertyIndex)
                {
                    case 0:
                    case 1:
                    case 2:
                    case 3:
                    case 4:
                    case 5:
                    case 6:
                    case 7:
                        {
                            if (this.m_bIsSetting && this.m_bDataModified)
                            {
                                ((BeamReinforcementExtension)this.ThisExtension).GetLayoutHost().SelectRegion(2);
                            }
                            break;
                        }
                    case 8:
                    case 9:
                    case 10:
                    case 11:
                        {
                            if (this.m_bIsSetting && this.m_bDataModified)
                            {
                                ((BeamReinforcementExtension)this.ThisExtension).GetLayoutHost().SelectRegion(2);
                            }
                            break;
                        }
                    case 13:
                        {
                            if (this.m_bIsSetting && this.m_bDataModified)
                            {
                                ((BeamReinforcementExtension)this.ThisExtension).GetLayoutHost().SelectRegion(2);
                                // On slot 13 the text is parsed again and, if it parses, rewritten
                                // in normalized form by ApplySpacingText, which also puts the
                                // remainder in slot 1; on failure a custom span gets the
                                // TryParseSpacingText sum, as in OnValueChanged. Skipped while a
                                // parse is running.
                                if (!this.m_bParsing)
                                {
                                    BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
                                    string text;
                                    double remainder;
                                    if (this.TryParseSpacingText(out text, out remainder))
                                    {
                                        this.ApplySpacingText(text);
                                        this.m_bDataModified = true;
                                    }
                                    else if (csc.Kinds[ni] == BarKinds.BarKind.Custom)
                                    {
                                        this.m_ObjZone.SetValue(1, remainder);
                                        csc.BottomCoords[ni] = remainder;
                                    }
                                }
                            }
                            break;
                        }
                }
                // Reset so the next edit event needs a newly stored change.
                this.m_bDataModified = false;
            }
        }

        /// <summary>
        /// Type combobox changed event handling 
        /// </summary>
        /// <param name="sender">Event owner</param>
        /// <param name="e">Event parameters</param>
        private void OnTypeChanged(object sender, System.EventArgs e)
        {
            int ni;
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            if (this.TryGetCurrentIndex(out ni))
            {
                // Stores the combo position and the kind derived from it, so Kinds and BarNumbers
                // agree for this span.
                csc.BarNumbers[ni] = this.comboBoxImage1.SelectedIndex;
                csc.Kinds[ni] = this.GetBarKind(ni);
                // UpdateZone itself sets SelectedIndex during a span change, with the flag false;
                // skipping it then avoids rerunning the whole refresh from inside it. When run, it
                // reapplies the slot limits and values for the new kind.
                if (this.m_bIsSetting) {
                    this.UpdateZone();
                }
                // Runs in both cases, so the enabled boxes and the picture match the new kind even
                // during a span change.
                this.UpdateZoneType(ni);
            }
            if (this.m_bIsSetting) {
                ((BeamReinforcementExtension)this.ThisExtension).GetLayoutHost().SelectRegion(2);
            }
        }

        /// <summary>
        /// Span number changed event handling
        /// </summary>
        /// <param name="sender">Event owner</param>
        /// <param name="e">Event parameters</param>
        private void OnSpanChanged(object sender, System.EventArgs e)
        {
            int span = (int)this.numericUpDown1.Value;
            // Non-positive values, such as the 0 set at the start of InitializeLayout, are
            // ignored.
            if (span > 0)
            {
                this.m_iSpan = span;
                // UpdateZone sets the combo and the checkboxes, whose handlers see the flag false
                // and skip SelectRegion; the flag is set true at the end without regard to its
                // earlier value.
                this.m_bIsSetting = false;
                this.UpdateZone();
                BeamReinforcementExtension extension = (BeamReinforcementExtension)this.ThisExtension;
                extension.GetLayoutHost();
                // The other controls take the zero-based index, hence m_iSpan - 1.
                extension.GetBarsAddControl().SetSpanIndex(this.m_iSpan - 1);
                extension.GetBarsControl().SelectSpan(this.m_iSpan - 1);
                // Only when the current layout is named L3 does region 2 get the new span as its
                // value.
                if (extension.Layout.Current.Name == "L3") {
                    extension.GetLayoutHost().SetRegionValue(2, this.m_iSpan - 1);
                }
                this.m_bIsSetting = true;
            }
        }

        /// <summary>
        /// Open/close start edit box checkbox changed event handling
        /// </summary>
        /// <param name="sender">Event owner</param>
        /// <param name="e">Event parameters</param>
        private void OnStartCheckedChanged(object sender, System.EventArgs e)
        {
            int ni;
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            // Only the first span owns IsContinuous; on other spans UpdateZone unchecks the box
            // and this leaves the stored flag unchanged. On the first span with a first-support
            // position of 0.0, the forced uncheck stores false here.
            if (this.TryGetCurrentIndex(out ni) && ni == 0) {
                csc.IsContinuous = checkBox1.Checked;
            }
            // The start group's boxes and labels follow the checkbox; the checkbox is not a type
            // SetGroupEnabled touches.
            this.SetGroupEnabled(this.groupBox4.Controls, this.checkBox1.Checked);
            this.UpdateSupportImage();
            if (this.m_bIsSetting) {
                ((BeamReinforcementExtension)this.ThisExtension).GetLayoutHost().SelectRegion(2);
            }
        }

        /// <summary>
        /// Open/close end edit box checkbox changed event handling
        /// </summary>
        /// <param name="sender">Event owner</param>
        /// <param name="e">Event parameters</param>
        private void OnEndCheckedChanged(object sender, System.EventArgs e)
        {
            int ni;
            BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
            // Only the last span owns IsCantilever: index GeomNumberSpan - 1, for example 4 with
            // five spans.
            if (this.TryGetCurrentIndex(out ni) && ni == (this.m_gSC.SpanGeometry.GeomNumberSpan - 1))
            {
                csc.IsCantilever = checkBox2.Checked;
            }
            this.SetGroupEnabled(this.groupBox5.Controls, this.checkBox2.Checked);
            this.UpdateSupportImage();
            if (this.m_bIsSetting)
            {
                ((BeamReinforcementExtension)this.ThisExtension).GetLayoutHost().SelectRegion(2);
            }
        }

        /// <summary>
        /// Recomputes the depth from the span data and shows it. The box is slot 3 for One
        /// and slot 5 for the other kinds, which matches the slots UpdateZone uses for Depths.
        /// </summary>
        private void UpdateDepth()
        {
            int ni;
            if (this.TryGetCurrentIndex(out ni))
            {
                BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
                // The old Depths entry is replaced by the value the result set computes for this
                // index.
                csc.Depths[ni] = csc.NetSpanValue(ni);
                if (this.GetBarKind(ni) == BarKinds.BarKind.One)
                {
                    this.m_ObjZone.SetValue(3, csc.Depths[ni]);
                }
                else
                {
                    this.m_ObjZone.SetValue(5, csc.Depths[ni]);
                }
            }
        }
        /// <summary>
        /// This function runs layer update
        /// </summary>
        private void UpdateZone()
        {
            int ni;
            if (this.TryGetCurrentIndex(out ni))
            {
                BeamDesignData.BeamResultSet csc = this.m_gSC.ResultSet;
                // ValidateSpan runs on the result set before any limit or value below is read for
                // this span.
                csc.ValidateSpan(ni);

                // The lower limit for an end length at an outer support of zero position:
                // GetSpacingValue() plus half of GetMainBarItem().GetDiameter(), less 5E-06. For example, 0.05 +
                // 0.5 * 0.02 - 0.000005 = 0.059995. The small margin lets a value equal to the
                // limit pass the comparison.
                double supportLimit = ((BeamReinforcementExtension)this.ThisExtension).GetBeamControl().GetSpacingValue() + 0.5 * 
                              ((BeamReinforcementExtension)this.ThisExtension).GetBeamControl().GetMainBarItem().GetDiameter() - 5E-06;
                double startMin = 0.0;
                double endMin = 0.0;
                // startMin applies only on the first span and only when the first support's
                // position is 0.0; otherwise it stays 0.0. endMin works the same way for the last
                // support on the last span.
                if (this.m_gSC.GetSupportPosition(0) == 0.0 && ni == 0)
                {
                    startMin = supportLimit;
                }
                if (this.m_gSC.GetSupportPosition(this.m_gSC.SpanGeometry.GeomNumberSupp - 1) == 0.0 && ni == this.m_gSC.SpanGeometry.GeomNumberSpan - 1)
                {
                    endMin = supportLimit;
                }

                this.m_ObjZone.SetMinValue(0, true, startMin);
                this.m_ObjZone.SetMinValue(1, true, endMin);
                // Minimums of slots 2 to 7 come from the result set for this span; slots 3 and 5
                // share GetMinAnchorLength.
                this.m_ObjZone.SetMinValue(2, true, csc.GetMaxSpacing(ni));
                this.m_ObjZone.SetMinValue(3, true, csc.GetMinAnchorLength(ni));
                this.m_ObjZone.SetMinValue(4, true, csc.GetMinSpacing(ni));
                this.m_ObjZone.SetMinValue(5, true, csc.GetMinAnchorLength(ni));
                this.m_ObjZone.SetMinValue(6, true, csc.GetMinPitch(ni));
                this.m_ObjZone.SetMinValue(7, true, csc.GetMinOffset(ni));
                double upper = csc.GetSpanDepth(ni);

                // The maximum is raised to the minimum when it would fall below it, so the range
                // is never empty: a span depth of 0.04 with startMin 0.059995 gives the range
                // 0.059995 to 0.059995.
                if (upper < startMin)
                {
                    upper = startMin;
                }
                this.m_ObjZone.SetMaxValue(0, true, upper);
                upper = csc.GetSpanWidth(ni);
                if (upper < endMin)
                {
                    upper = endMin;
                }
                this.m_ObjZone.SetMaxValue(1, true, upper);

                if (this.GetBarKind(ni) == BarKinds.BarKind.One)
                {
                    // For One only slots 2 and 3 get limits, because that kind has no second
                    // zone.
                    this.m_ObjZone.SetMaxValue(2, true, csc.GetLeftCover(ni));
                    this.m_ObjZone.SetMaxValue(3, false, csc.GetRightCover(ni));
                }
                else
                {
                    this.m_ObjZone.SetMaxValue(2, true, csc.GetTopCover(ni));
                    this.m_ObjZone.SetMaxValue(3, true, csc.GetRightCover(ni));
                    this.m_ObjZone.SetMaxValue(4, true, csc.GetLeftCover(ni));
                    this.m_ObjZone.SetMaxValue(5, false, csc.GetRightCover(ni));
                    this.m_ObjZone.SetMaxValue(6, true, csc.GetBottomCover(ni));
                    this.m_ObjZone.SetMaxValue(7, true, csc.GetSideCover(ni));
                }
                // Values follow the same split as the limits: for One slot 2 shows PrimaryArea and
                // slot 3 Depths; the other kinds show six arrays across slots 2 to 7, matching the
                // writes in OnValueChanged.
                if (this.GetBarKind(ni) == BarKinds.BarKind.One)
                {
                    this.m_ObjZone.SetValue(2, csc.PrimaryArea[ni]);
                    this.m_ObjZone.SetValue(3, csc.Depths[ni]);
                }
                else
                {
                    this.m_ObjZone.SetValue(2, csc.Ratios[ni]);
                    this.m_ObjZone.SetValue(3, csc.Flanges[ni]);
                    this.m_ObjZone.SetValue(4, csc.PrimaryArea[ni]);
                    this.m_ObjZone.SetValue(5, csc.Depths[ni]);
                    this.m_ObjZone.SetValue(6, csc.ExtraArea[ni]);
                    this.m_ObjZone.SetValue(7, csc.Pitch[ni]);
                }
                // The stored end values are raised to their minimums in the data itself before
                // being shown, so a change in the supports can alter Offsets and BottomCoords
                // without any edit.
                if (csc.Offsets[ni] < startMin)
                {
                    csc.Offsets[ni] = startMin;
                }
                if (csc.BottomCoords[ni] < endMin)
                {
                    csc.BottomCoords[ni] = endMin;
                }
                this.m_ObjZone.SetValue(0, csc.Offsets[ni]);
                this.m_ObjZone.SetValue(1, csc.BottomCoords[ni]);
                // Slot 12 shows the span value from the beam data and has no case in
                // OnValueChanged.
                this.m_ObjZone.SetValue(12, this.m_gSC.GetSpanSupportValue(ni));
                double unlimited = 9.999999999999E+11;
                double lower = csc.MinWidth();
                upper = csc.MaxWidth();
                // For slots 8 to 11 the maximum is first opened to 9.999999999999E+11 with the
                // flag false, then the minimum is set, and the real maximum only when it exceeds
                // the minimum; with minimum 0.3 and maximum 0.25 the slot keeps the wide bound.
                this.m_ObjZone.SetMaxValue(8, false, unlimited);
                this.m_ObjZone.SetMinValue(8, true, lower);
                if (upper > lower)
                {
                    this.m_ObjZone.SetMaxValue(8, true, csc.MaxWidth());
                }
                // Slots 9 and 11 take startMin and endMin as their minimum, so these are 0.0
                // except on an outer span whose support position is 0.0.
                lower = startMin;
                upper = csc.NetWidth();
                this.m_ObjZone.SetMaxValue(9, false, unlimited);
                this.m_ObjZone.SetMinValue(9, true, lower);
                if (upper > lower)
                {
                    this.m_ObjZone.SetMaxValue(9, true, upper);
                }
                lower = csc.MinHeight();
                upper = csc.MaxHeight();
                this.m_ObjZone.SetMaxValue(10, false, unlimited);
                this.m_ObjZone.SetMinValue(10, true, lower);
                if (upper > lower)
                {
                    this.m_ObjZone.SetMaxValue(10, true, upper);
                }
                lower = endMin;
                upper = csc.NetHeight();
                this.m_ObjZone.SetMaxValue(11, false, unlimited);
                this.m_ObjZone.SetMinValue(11, true, lower);
                if (upper > lower)
                {
                    this.m_ObjZone.SetMaxValue(11, true, upper);
                }
                // The start checkbox is usable only on the first span when the first support's
                // position is not 0.0; otherwise it is forced off. A change of Checked fires
                // OnStartCheckedChanged, which updates the group, the picture and, on the first
                // span, IsContinuous.
                if (this.m_gSC.GetSupportPosition(0) == 0.0 || ni != 0)
                {
                    this.checkBox1.Checked = false;
                    this.checkBox1.Enabled = false;
                }
                else
                {
                    // Slots 8 and 9 are filled only when the box is usable.
                    this.m_ObjZone.SetValue(8, csc.MidDepth);
                    this.m_ObjZone.SetValue(9, csc.StartDepth);
                    this.checkBox1.Enabled = true;
                    this.checkBox1.Checked = csc.IsContinuous;
                }
                // The end checkbox follows the same rule for the last support on the last span,
                // with slots 10 and 11 filled only when it is usable.
                if (this.m_gSC.GetSupportPosition(this.m_gSC.SpanGeometry.GeomNumberSupp - 1) == 0.0 || ni != this.m_gSC.SpanGeometry.GeomNumberSpan - 1)
                {
                    this.checkBox2.Checked = false;
                    this.checkBox2.Enabled = false;
                }
                else
                {
                    this.m_ObjZone.SetValue(10, csc.CoverAdjust);
                    this.m_ObjZone.SetValue(11, csc.EndDepth);
                    this.checkBox2.Enabled = true;
                    this.checkBox2.Checked = csc.IsCantilever;
                }
                // A stored number outside the four items leaves the combo selection as it was. A
                // change of SelectedIndex fires OnTypeChanged, which stores the same number back
                // and refreshes the enabled boxes.
                if (csc.BarNumbers[ni] < this.comboBoxImage1.Items.Count)
                {
                    this.comboBoxImage1.SelectedIndex = csc.BarNumbers[ni];
                }
                // Custom spans have their spacing text rebuilt, which also refreshes the remainder
                // in slot 1.
                if (csc.Kinds[ni] == BarKinds.BarKind.Custom) {
                    this.ApplySpacingText(csc.BarNames[ni]);
                }
            }
        }

        /// <summary>
        /// Converts the one-based m_iSpan to a zero-based index, so m_iSpan 3 gives 2. Returns
        /// false only for m_iSpan 0 or less; no upper bound is checked.
        /// </summary>
        public bool TryGetCurrentIndex(out int ni)
        {
            ni = this.m_iSpan - 1;
            if (0 <= ni)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Parses the custom spacing text and computes the remaining length of the span
        /// </summary>
        /// <param name="text">Normalized spacing text</param>
        /// <param name="sum">Remaining length of the span</param>
        /// <returns>True if the text was parsed</returns>
        private bool TryParseSpacingText(out string text, out double sum) {
            text = "";
            sum = 0.0;
            string str;
            // The text is trimmed; an empty result takes the else branch, which still computes the
            // free length with no terms and returns false.
            str = this.edS.Text.Trim();
            this.m_bParsing = true;
            BeamReinforcementExtension extension = (BeamReinforcementExtension)this.ThisExtension;
            if (str.Length > 0) {
                List<double> spacings = new List<double>();
                List<int> counts;
                List<string> terms;
                // The result set splits the text into counts and term strings in matching order;
                // each term must be non-empty and convertible by TryParseLength, or the method
                // returns false with sum 0.0.
                if (this.m_gSC.ResultSet.TryParseLabelTerms(str, out counts, out terms)) {
                    double spacing = 0.0;
                    double total = 0.0;
                    int termIndex = 0;
                    foreach (string term in terms) {
                        if (term.Length == 0) {
                            return false;
                        }
                        if (!this.TryParseLength(term, out spacing)) {
                            return false;
                        }
                        spacings.Add(spacing);
                        // Terms 3 at 0.1 and 4 at 0.2 give total 0.3 + 0.8 = 1.1.
                        total += spacing * counts[termIndex];
                        termIndex++;
                    }
                    this.m_bParsing = false;
                    // The text handed back is rebuilt from the parsed numbers by FormatTerms, not
                    // taken from what was typed.
                    text = this.m_gSC.ResultSet.FormatTerms(counts, spacings);
                    DesignModes.DesignMode mode = extension.GetBeamControl().GetArrangement();
                    // Free length = span - start length - terms - half of each adjacent support.
                    // For example, 6.0 - 0.3 - 0.7 - 0.2 - 0.2 = 4.6. In these two design modes,
                    // GetMainBarItem().GetDiameter() is subtracted as well.
                    if (mode == DesignModes.DesignMode.ClosedStirrupGroups || mode == DesignModes.DesignMode.Default2) {
                        // GeomSpan is indexed by the zero-based span and GeomSupp by the supports
                        // on either side, m_iSpan - 1 and m_iSpan, so GeomSupp needs one more
                        // entry than GeomSpan.
                        sum = this.m_gSC.SpanGeometry.GeomSpan[this.m_iSpan - 1] - (this.m_gSC.ResultSet.Offsets[this.m_iSpan - 1])
                                - total - 0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan - 1] - 0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan]
                                - extension.GetBeamControl().GetMainBarItem().GetDiameter();
                    } else {
                        sum = this.m_gSC.SpanGeometry.GeomSpan[this.m_iSpan - 1] - (this.m_gSC.ResultSet.Offsets[this.m_iSpan - 1])
                                - total - 0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan - 1] - 0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan];
                    }
                    bool hasFlange = extension.GetBeamControl().IsStirrupUsed();
                    bool isSymmetric = extension.GetBeamControl().IsDifferentAddStirrup();
                    // When IsStirrupUsed() is true and IsDifferentAddStirrup() is false, half the sum of the two
                    // GetDiameter() values is subtracted as well.
                    if (hasFlange && !isSymmetric) {
                        double correction = 0.5 * (extension.GetBeamControl().GetMainBarItem().GetDiameter() + 
                                  extension.GetBeamControl().GetSideBarItem().GetDiameter());
                        sum -= correction;
                    }
                    return true;
                }
            } else {
                // Empty text uses the same formula without terms; with the numbers above, 6.0 -
                // 0.3 - 0.2 - 0.2 = 5.3 before any diameter is subtracted.
                DesignModes.DesignMode mode = extension.GetBeamControl().GetArrangement();
                if (mode == DesignModes.DesignMode.ClosedStirrupGroups || mode == DesignModes.DesignMode.Default2) {
                    sum = this.m_gSC.SpanGeometry.GeomSpan[this.m_iSpan - 1] - (this.m_gSC.ResultSet.Offsets[this.m_iSpan - 1])
                            - (0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan - 1]) - 0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan]
                            - extension.GetBeamControl().GetMainBarItem().GetDiameter();
                } else {
                    sum = this.m_gSC.SpanGeometry.GeomSpan[this.m_iSpan - 1] - (this.m_gSC.ResultSet.Offsets[this.m_iSpan - 1])
                            - (0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan - 1]) - 0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan];
                }
                bool hasFlange = extension.GetBeamControl().IsStirrupUsed();
                bool isSymmetric = extension.GetBeamControl().IsDifferentAddStirrup();
                if (hasFlange && !isSymmetric) {
                    double correction = 0.5 * (extension.GetBeamControl().GetMainBarItem().GetDiameter() + 
                              extension.GetBeamControl().GetSideBarItem().GetDiameter());
                    sum -= correction;
                }
            }
            this.m_bParsing = false;
            return false;
        }

        private bool TryParseLength(string a_text, out double a_value)
        {
            a_value = 0;
            // The text goes through the unit-aware redStmp; only its Default state counts as a
            // valid number, and the value is then read back in base units through DFM.
            this.redStmp.SetValue(a_text.Trim());
            if (this.redStmp.GetState() == Autodesk.REX.Controls.Common.EControlState.Default)
            {
                a_value = this.ThisExtension.DFM.GetDataBase(this.redStmp);
                return true;
            }
            else
                return false;
        }

        private string FormatLength(double a_value)
        {
            // The reverse of TryParseLength: the base value is written into redStmp and its
            // display text is read back, or an empty string when the state is not Default.
            this.ThisExtension.DFM.SetDataBase(this.redStmp, a_value);
            if (this.redStmp.GetState() == Autodesk.REX.Controls.Common.EControlState.Default)
            {
                return this.redStmp.Text;
            }
            else
            {
                return "";
            }
        }

        private bool FitsSpan(int a_iSpan, ref List<double> a_spacings, ref List<int> a_counts)
        {
            // a_iSpan is one-based here. The clear span is the span less half of each adjacent
            // support, without Offsets: 6.0 - 0.2 - 0.2 = 5.6. Terms 10 at 0.3 plus 10 at 0.3
            // total 6.0 > 5.6, so both lists are emptied and false returned; a total exactly equal
            // still fits.
            double clearSpan = this.m_gSC.SpanGeometry.GeomSpan[a_iSpan - 1] - 0.5 * 
                                    this.m_gSC.SpanGeometry.GeomSupp[a_iSpan - 1] - 0.5 * 
                                    this.m_gSC.SpanGeometry.GeomSupp[a_iSpan];
            double total = 0.0;
            for (int i = 0; i < a_spacings.Count; i++)
            {
                total += (a_spacings[i] * a_counts[i]);
            }
            if (total > clearSpan)
            {
                a_spacings.Clear();
                a_counts.Clear();
                return false;
            }
            return true;
        }

        private bool ApplySpacingText(string a_text)
        {
            this.m_bParsing = true;
            if (a_text.Length > 0)
            {
                List<int> counts;
                List<double> spacings;
                // The lists produced here are checked against the span next; the method's own
                // return value is not used.
                this.m_gSC.ResultSet.TryParseTerms(a_text, out counts, out spacings);
                // When the terms overrun the span the stored text is cleared and the lists come
                // back empty, so the loop adds nothing, edS becomes empty and slot 1 gets the free
                // length without terms.
                if (!this.FitsSpan(this.m_iSpan, ref spacings, ref counts))
                {
                    this.m_gSC.ResultSet.BarNames[this.m_iSpan-1] = "";
                }
                string text = "";
                double d = 0.0;
                // Each term is appended as its count, the times symbol and the spacing in display
                // units, each followed by a space, with the plus symbol between terms; d sums
                // count times spacing as total does in TryParseSpacingText.
                for (int i = 0; i < spacings.Count; i++)
                {
                    double spacing = spacings[i];
                    d += spacing * (double)counts[i];
                    string spacingText = this.FormatLength(spacing);
                    // A spacing that cannot be formatted stops the rebuild with false before edS
                    // is changed.
                    if (spacingText.Length == 0)
                    {
                        return false;
                    }
                    text = string.Concat(new string[]
					{
						text, 
						counts[i].ToString(), 
						" ", 
						this.m_gSC.ResultSet.TimesSymbol(), 
						" ", 
						spacingText, 
						" "
					});
                    if (i < spacings.Count - 1)
                    {
                        text = text + this.m_gSC.ResultSet.PlusSymbol() + " ";
                    }
                }
                this.edS.SetValue(text);
                BeamReinforcementExtension extension = (BeamReinforcementExtension)this.ThisExtension;
                DesignModes.DesignMode mode = extension.GetBeamControl().GetArrangement();
                double remainder;
                if (mode == DesignModes.DesignMode.ClosedStirrupGroups ||
                    mode == DesignModes.DesignMode.Default2)
                {
                    // Same free-length formula as in TryParseSpacingText, with d in place of
                    // total.
                    remainder = this.m_gSC.SpanGeometry.GeomSpan[this.m_iSpan - 1] - (this.m_gSC.ResultSet.Offsets[this.m_iSpan - 1])
                            - d - 0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan - 1] - 0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan]
                            - extension.GetBeamControl().GetMainBarItem().GetDiameter();
                }
                else
                {
                    remainder = this.m_gSC.SpanGeometry.GeomSpan[this.m_iSpan - 1] - (this.m_gSC.ResultSet.Offsets[this.m_iSpan - 1])
                            - d - 0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan - 1] - 0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan];
                }
                bool hasFlange = extension.GetBeamControl().IsStirrupUsed();
                bool isSymmetric = extension.GetBeamControl().IsDifferentAddStirrup();
                if (hasFlange && !isSymmetric)
                {
                    double correction = 0.5 * (extension.GetBeamControl().GetMainBarItem().GetDiameter()
                        + extension.GetBeamControl().GetSideBarItem().GetDiameter());
                    remainder -= correction;
                }
                // The free length goes to slot 1 (edDr), the box UpdateZoneType disables for
                // custom spans.
                this.m_ObjZone.SetValue(1, remainder);
                this.m_bParsing = false;
                return true;
            }

            // Empty text clears edS and puts the full free length in slot 1; the method returns
            // false even though slot 1 was updated.
            this.edS.SetValue("");
            BeamReinforcementExtension fm = (BeamReinforcementExtension)this.ThisExtension;
            DesignModes.DesignMode designMode = fm.GetBeamControl().GetArrangement();
            double emptyRemainder;
            if (designMode == DesignModes.DesignMode.ClosedStirrupGroups ||
                designMode == DesignModes.DesignMode.Default2)
            {
                emptyRemainder = this.m_gSC.SpanGeometry.GeomSpan[this.m_iSpan - 1] - (this.m_gSC.ResultSet.Offsets[this.m_iSpan - 1])
                        - (0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan - 1]) - 0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan]
                        - fm.GetBeamControl().GetMainBarItem().GetDiameter();
            }
            else
            {
                emptyRemainder = this.m_gSC.SpanGeometry.GeomSpan[this.m_iSpan - 1] - (this.m_gSC.ResultSet.Offsets[this.m_iSpan - 1])
                        - (0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan - 1]) - 0.5 * this.m_gSC.SpanGeometry.GeomSupp[this.m_iSpan];
            }
            bool flange = fm.GetBeamControl().IsStirrupUsed();
            bool symmetric = fm.GetBeamControl().IsDifferentAddStirrup();
            if (flange && !symmetric)
            {
                double flangeCorrection = 0.5 * (fm.GetBeamControl().GetMainBarItem().GetDiameter() 
                        + fm.GetBeamControl().GetSideBarItem().GetDiameter());
                emptyRemainder -= flangeCorrection;
            }
            this.m_ObjZone.SetValue(1, emptyRemainder);
            this.m_bParsing = false;
            return false;
        }
        
		/// <summary>
		/// Disposes the designer's component container, which owns imageList1, then the base
		/// control.
		/// </summary>
		protected override void Dispose(bool disposing)
        {
            if (disposing && this.components != null) {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }
		#endregion

		#region "Designer Code"

		/// <summary>
		/// Builds the layout: creates the controls, nests them into groupBox2 (zone boxes, type
		/// combo, spacing text, redStmp), groupBox1 (support picture and the start and end groups 4
		/// and 5) and groupBox3 (span spinner), loads texts and positions from resources, and wires
		/// the combo, both checkboxes and the spinner to their handlers. Both checkboxes start
		/// checked, so the first UpdateZone that forces one off fires its handler.
		/// </summary>
		private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = 
                                new System.ComponentModel.ComponentResourceManager(typeof(StirrupZoneControl));
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.label5 = new System.Windows.Forms.Label();
            this.edS = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.label13 = new System.Windows.Forms.Label();
            this.edDr = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edDl = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edL3 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edS3 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edL2 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edS2 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edL1 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edS1 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.pictureBox2 = new Autodesk.REX.Controls.REXPictureBox();
            this.label32 = new System.Windows.Forms.Label();
            this.label30 = new System.Windows.Forms.Label();
            this.label29 = new System.Windows.Forms.Label();
            this.label28 = new System.Windows.Forms.Label();
            this.label27 = new System.Windows.Forms.Label();
            this.label24 = new System.Windows.Forms.Label();
            this.label23 = new System.Windows.Forms.Label();
            this.label19 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.label18 = new System.Windows.Forms.Label();
            this.label17 = new System.Windows.Forms.Label();
            this.label16 = new System.Windows.Forms.Label();
            this.label15 = new System.Windows.Forms.Label();
            this.label7 = new System.Windows.Forms.Label();
            this.label6 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.label3 = new System.Windows.Forms.Label();
            this.comboBoxImage1 = new ImageComboControls.ImageComboBox();
            this.label22 = new System.Windows.Forms.Label();
            this.label21 = new System.Windows.Forms.Label();
            this.label20 = new System.Windows.Forms.Label();
            this.label11 = new System.Windows.Forms.Label();
            this.label10 = new System.Windows.Forms.Label();
            this.label9 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.label33 = new System.Windows.Forms.Label();
            this.redStmp = new Autodesk.REX.Controls.REXEditBox();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.pictureBox1 = new Autodesk.REX.Controls.REXPictureBox();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.edSr = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edAr = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.checkBox2 = new System.Windows.Forms.CheckBox();
            this.label53 = new System.Windows.Forms.Label();
            this.label52 = new System.Windows.Forms.Label();
            this.label51 = new System.Windows.Forms.Label();
            this.label50 = new System.Windows.Forms.Label();
            this.label49 = new System.Windows.Forms.Label();
            this.label48 = new System.Windows.Forms.Label();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.edSl = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.edAl = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.checkBox1 = new System.Windows.Forms.CheckBox();
            this.label45 = new System.Windows.Forms.Label();
            this.label44 = new System.Windows.Forms.Label();
            this.label43 = new System.Windows.Forms.Label();
            this.label42 = new System.Windows.Forms.Label();
            this.label41 = new System.Windows.Forms.Label();
            this.label40 = new System.Windows.Forms.Label();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.rilSpanLen = new REX.Common.Engine.Controls.REXIndexLabel();
            this.edSpanLen = new Autodesk.REX.Controls.CREXEditbox.EditBox();
            this.label54 = new System.Windows.Forms.Label();
            this.label55 = new System.Windows.Forms.Label();
            this.numericUpDown1 = new System.Windows.Forms.NumericUpDown();
            this.groupBox2.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).BeginInit();
            this.groupBox1.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.groupBox5.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.groupBox3.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown1)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.label5);
            this.groupBox2.Controls.Add(this.edS);
            this.groupBox2.Controls.Add(this.label13);
            this.groupBox2.Controls.Add(this.edDr);
            this.groupBox2.Controls.Add(this.edDl);
            this.groupBox2.Controls.Add(this.edL3);
            this.groupBox2.Controls.Add(this.edS3);
            this.groupBox2.Controls.Add(this.edL2);
            this.groupBox2.Controls.Add(this.edS2);
            this.groupBox2.Controls.Add(this.edL1);
            this.groupBox2.Controls.Add(this.edS1);
            this.groupBox2.Controls.Add(this.pictureBox2);
            this.groupBox2.Controls.Add(this.label32);
            this.groupBox2.Controls.Add(this.label30);
            this.groupBox2.Controls.Add(this.label29);
            this.groupBox2.Controls.Add(this.label28);
            this.groupBox2.Controls.Add(this.label27);
            this.groupBox2.Controls.Add(this.label24);
            this.groupBox2.Controls.Add(this.label23);
            this.groupBox2.Controls.Add(this.label19);
            this.groupBox2.Controls.Add(this.label1);
            this.groupBox2.Controls.Add(this.label18);
            this.groupBox2.Controls.Add(this.label17);
            this.groupBox2.Controls.Add(this.label16);
            this.groupBox2.Controls.Add(this.label15);
            this.groupBox2.Controls.Add(this.label7);
            this.groupBox2.Controls.Add(this.label6);
            this.groupBox2.Controls.Add(this.label4);
            this.groupBox2.Controls.Add(this.label3);
            this.groupBox2.Controls.Add(this.comboBoxImage1);
            this.groupBox2.Controls.Add(this.label22);
            this.groupBox2.Controls.Add(this.label21);
            this.groupBox2.Controls.Add(this.label20);
            this.groupBox2.Controls.Add(this.label11);
            this.groupBox2.Controls.Add(this.label10);
            this.groupBox2.Controls.Add(this.label9);
            this.groupBox2.Controls.Add(this.label2);
            this.groupBox2.Controls.Add(this.label33);
            this.groupBox2.Controls.Add(this.redStmp);
            resources.ApplyResources(this.groupBox2, "groupBox2");
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.TabStop = false;
            // 
            // label5
            // 
            resources.ApplyResources(this.label5, "label5");
            this.label5.Name = "label5";
            // 
            // edS
            // 
            this.edS.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edS.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edS.CorrectValue = "";
            this.edS.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.RectArray;
            this.edS.Epsilon = 0;
            this.edS.InvalidCharacters = "";
            resources.ApplyResources(this.edS, "edS");
            this.edS.Name = "edS";
            this.edS.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Default;
            this.edS.RangeMax = 0;
            this.edS.RangeMin = 0;
            this.edS.RememberCorrect = true;
            this.edS.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.Full;
            this.edS.RoundingIncrement = 1E-08;
            this.edS.Separator = ".";
            this.edS.Tag = "UC_Text";
            // 
            // label13
            // 
            resources.ApplyResources(this.label13, "label13");
            this.label13.Name = "label13";
            // 
            // edDr
            // 
            this.edDr.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edDr.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edDr.CorrectValue = "";
            this.edDr.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Normal;
            this.edDr.Epsilon = 0;
            this.edDr.InvalidCharacters = "";
            resources.ApplyResources(this.edDr, "edDr");
            this.edDr.Name = "edDr";
            this.edDr.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Default;
            this.edDr.RangeMax = 0;
            this.edDr.RangeMin = 0;
            this.edDr.RememberCorrect = true;
            this.edDr.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.Full;
            this.edDr.RoundingIncrement = 0.01;
            this.edDr.Separator = ".";
            this.edDr.Tag = "UC_SectionDim";
            // 
            // edDl
            // 
            this.edDl.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edDl.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edDl.CorrectValue = "";
            this.edDl.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Normal;
            this.edDl.Epsilon = 0;
            this.edDl.InvalidCharacters = "";
            resources.ApplyResources(this.edDl, "edDl");
            this.edDl.Name = "edDl";
            this.edDl.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Default;
            this.edDl.RangeMax = 0;
            this.edDl.RangeMin = 0;
            this.edDl.RememberCorrect = true;
            this.edDl.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.Full;
            this.edDl.RoundingIncrement = 0.01;
            this.edDl.Separator = ".";
            this.edDl.Tag = "UC_SectionDim";
            // 
            // edL3
            // 
            this.edL3.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edL3.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edL3.CorrectValue = "";
            this.edL3.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Normal;
            this.edL3.Epsilon = 0;
            this.edL3.InvalidCharacters = "";
            resources.ApplyResources(this.edL3, "edL3");
            this.edL3.Name = "edL3";
            this.edL3.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Default;
            this.edL3.RangeMax = 0;
            this.edL3.RangeMin = 0;
            this.edL3.RememberCorrect = true;
            this.edL3.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.Full;
            this.edL3.RoundingIncrement = 0.01;
            this.edL3.Separator = ".";
            this.edL3.Tag = "UC_StructureDim";
            // 
            // edS3
            // 
            this.edS3.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edS3.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edS3.CorrectValue = "";
            this.edS3.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Normal;
            this.edS3.Epsilon = 0;
            this.edS3.InvalidCharacters = "";
            resources.ApplyResources(this.edS3, "edS3");
            this.edS3.Name = "edS3";
            this.edS3.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Default;
            this.edS3.RangeMax = 0;
            this.edS3.RangeMin = 0;
            this.edS3.RememberCorrect = true;
            this.edS3.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.Full;
            this.edS3.RoundingIncrement = 0.01;
            this.edS3.Separator = ".";
            this.edS3.Tag = "UC_Spacing";
            // 
            // edL2
            // 
            this.edL2.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edL2.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edL2.CorrectValue = "";
            this.edL2.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Normal;
            this.edL2.Epsilon = 0;
            this.edL2.InvalidCharacters = "";
            resources.ApplyResources(this.edL2, "edL2");
            this.edL2.Name = "edL2";
            this.edL2.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Default;
            this.edL2.RangeMax = 0;
            this.edL2.RangeMin = 0;
            this.edL2.RememberCorrect = true;
            this.edL2.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.Full;
            this.edL2.RoundingIncrement = 0.01;
            this.edL2.Separator = ".";
            this.edL2.Tag = "UC_StructureDim";
            // 
            // edS2
            // 
            this.edS2.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edS2.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edS2.CorrectValue = "";
            this.edS2.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Normal;
            this.edS2.Epsilon = 0;
            this.edS2.InvalidCharacters = "";
            resources.ApplyResources(this.edS2, "edS2");
            this.edS2.Name = "edS2";
            this.edS2.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Default;
            this.edS2.RangeMax = 0;
            this.edS2.RangeMin = 0;
            this.edS2.RememberCorrect = true;
            this.edS2.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.Full;
            this.edS2.RoundingIncrement = 0.01;
            this.edS2.Separator = ".";
            this.edS2.Tag = "UC_Spacing";
            // 
            // edL1
            // 
            this.edL1.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edL1.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edL1.CorrectValue = "";
            this.edL1.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Normal;
            this.edL1.Epsilon = 0;
            this.edL1.InvalidCharacters = "";
            resources.ApplyResources(this.edL1, "edL1");
            this.edL1.Name = "edL1";
            this.edL1.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Default;
            this.edL1.RangeMax = 0;
            this.edL1.RangeMin = 0;
            this.edL1.RememberCorrect = true;
            this.edL1.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.Full;
            this.edL1.RoundingIncrement = 0.01;
            this.edL1.Separator = ".";
            this.edL1.Tag = "UC_StructureDim";
            // 
            // edS1
            // 
            this.edS1.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edS1.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edS1.CorrectValue = "";
            this.edS1.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Normal;
            this.edS1.Epsilon = 0;
            this.edS1.InvalidCharacters = "";
            resources.ApplyResources(this.edS1, "edS1");
            this.edS1.Name = "edS1";
            this.edS1.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Default;
            this.edS1.RangeMax = 0;
            this.edS1.RangeMin = 0;
            this.edS1.RememberCorrect = true;
            this.edS1.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.Full;
            this.edS1.RoundingIncrement = 0.01;
            this.edS1.Separator = ".";
            this.edS1.Tag = "UC_Spacing";
            // 
            // pictureBox2
            // 
            resources.ApplyResources(this.pictureBox2, "pictureBox2");
            this.pictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBox2.Name = "pictureBox2";
            this.pictureBox2.TabStop = false;
            // 
            // label32
            // 
            resources.ApplyResources(this.label32, "label32");
            this.label32.Name = "label32";
            // 
            // label30
            // 
            resources.ApplyResources(this.label30, "label30");
            this.label30.Name = "label30";
            // 
            // label29
            // 
            resources.ApplyResources(this.label29, "label29");
            this.label29.Name = "label29";
            // 
            // label28
            // 
            resources.ApplyResources(this.label28, "label28");
            this.label28.Name = "label28";
            // 
            // label27
            // 
            resources.ApplyResources(this.label27, "label27");
            this.label27.Name = "label27";
            // 
            // label24
            // 
            resources.ApplyResources(this.label24, "label24");
            this.label24.Name = "label24";
            // 
            // label23
            // 
            resources.ApplyResources(this.label23, "label23");
            this.label23.Name = "label23";
            // 
            // label19
            // 
            resources.ApplyResources(this.label19, "label19");
            this.label19.Name = "label19";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // label18
            // 
            resources.ApplyResources(this.label18, "label18");
            this.label18.Name = "label18";
            // 
            // label17
            // 
            resources.ApplyResources(this.label17, "label17");
            this.label17.Name = "label17";
            // 
            // label16
            // 
            resources.ApplyResources(this.label16, "label16");
            this.label16.Name = "label16";
            // 
            // label15
            // 
            resources.ApplyResources(this.label15, "label15");
            this.label15.Name = "label15";
            // 
            // label7
            // 
            resources.ApplyResources(this.label7, "label7");
            this.label7.Name = "label7";
            // 
            // label6
            // 
            resources.ApplyResources(this.label6, "label6");
            this.label6.Name = "label6";
            // 
            // label4
            // 
            resources.ApplyResources(this.label4, "label4");
            this.label4.Name = "label4";
            // 
            // label3
            // 
            resources.ApplyResources(this.label3, "label3");
            this.label3.Name = "label3";
            // 
            // comboBoxImage1
            // 
            this.comboBoxImage1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
            this.comboBoxImage1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxImage1.FormattingEnabled = true;
            resources.ApplyResources(this.comboBoxImage1, "comboBoxImage1");
            this.comboBoxImage1.Name = "comboBoxImage1";
            this.comboBoxImage1.SelectedIndexChanged += new System.EventHandler(this.OnTypeChanged);
            // 
            // label22
            // 
            resources.ApplyResources(this.label22, "label22");
            this.label22.Name = "label22";
            // 
            // label21
            // 
            resources.ApplyResources(this.label21, "label21");
            this.label21.Name = "label21";
            // 
            // label20
            // 
            resources.ApplyResources(this.label20, "label20");
            this.label20.Name = "label20";
            // 
            // label11
            // 
            resources.ApplyResources(this.label11, "label11");
            this.label11.Name = "label11";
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
            // label2
            // 
            resources.ApplyResources(this.label2, "label2");
            this.label2.Name = "label2";
            // 
            // label33
            // 
            resources.ApplyResources(this.label33, "label33");
            this.label33.BackColor = System.Drawing.Color.Transparent;
            this.label33.Name = "label33";
            // 
            // redStmp
            // 
            this.redStmp.BackColor = System.Drawing.SystemColors.Window;
            this.redStmp.ColorBackgroundDisabled = System.Drawing.Color.LightGray;
            this.redStmp.Complex = false;
            this.redStmp.ComplexSeparator = ",";
            this.redStmp.ComplexSpaceSeparator = false;
            this.redStmp.ComplexUnitOnEnd = false;
            this.redStmp.CorrectValue = "";
            this.redStmp.DataType = Autodesk.REX.Controls.Common.EControlType.RectArray;
            this.redStmp.Epsilon = 0;
            this.redStmp.InvalidCharacters = "";
            resources.ApplyResources(this.redStmp, "redStmp");
            this.redStmp.MaxTokens = 0;
            this.redStmp.MinTokens = 0;
            this.redStmp.Name = "redStmp";
            this.redStmp.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Default;
            this.redStmp.OriginalTextOnEnter = false;
            this.redStmp.RangeMax = 0;
            this.redStmp.RangeMin = 0;
            this.redStmp.RememberCorrect = false;
            this.redStmp.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.Full;
            this.redStmp.RoundingIncrement = 1E-08;
            this.redStmp.Separator = ".";
            // 
            // imageList1
            // 
            this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
            resources.ApplyResources(this.imageList1, "imageList1");
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.pictureBox1);
            this.groupBox1.Controls.Add(this.groupBox5);
            this.groupBox1.Controls.Add(this.groupBox4);
            resources.ApplyResources(this.groupBox1, "groupBox1");
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.TabStop = false;
            // 
            // pictureBox1
            // 
            resources.ApplyResources(this.pictureBox1, "pictureBox1");
            this.pictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.TabStop = false;
            // 
            // groupBox5
            // 
            this.groupBox5.Controls.Add(this.edSr);
            this.groupBox5.Controls.Add(this.edAr);
            this.groupBox5.Controls.Add(this.checkBox2);
            this.groupBox5.Controls.Add(this.label53);
            this.groupBox5.Controls.Add(this.label52);
            this.groupBox5.Controls.Add(this.label51);
            this.groupBox5.Controls.Add(this.label50);
            this.groupBox5.Controls.Add(this.label49);
            this.groupBox5.Controls.Add(this.label48);
            resources.ApplyResources(this.groupBox5, "groupBox5");
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.TabStop = false;
            // 
            // edSr
            // 
            this.edSr.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edSr.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edSr.CorrectValue = "";
            this.edSr.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Normal;
            this.edSr.Epsilon = 0;
            this.edSr.InvalidCharacters = "";
            resources.ApplyResources(this.edSr, "edSr");
            this.edSr.Name = "edSr";
            this.edSr.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Clear;
            this.edSr.RangeMax = 0;
            this.edSr.RangeMin = 0;
            this.edSr.RememberCorrect = true;
            this.edSr.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.Full;
            this.edSr.RoundingIncrement = 0.01;
            this.edSr.Separator = ".";
            this.edSr.Tag = "UC_Spacing";
            // 
            // edAr
            // 
            this.edAr.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edAr.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edAr.CorrectValue = "";
            this.edAr.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Normal;
            this.edAr.Epsilon = 0;
            this.edAr.InvalidCharacters = "";
            resources.ApplyResources(this.edAr, "edAr");
            this.edAr.Name = "edAr";
            this.edAr.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Clear;
            this.edAr.RangeMax = 0;
            this.edAr.RangeMin = 0;
            this.edAr.RememberCorrect = true;
            this.edAr.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.Full;
            this.edAr.RoundingIncrement = 0.01;
            this.edAr.Separator = ".";
            this.edAr.Tag = "UC_SectionDim";
            // 
            // checkBox2
            // 
            resources.ApplyResources(this.checkBox2, "checkBox2");
            this.checkBox2.Checked = true;
            this.checkBox2.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBox2.Name = "checkBox2";
            this.checkBox2.UseVisualStyleBackColor = true;
            this.checkBox2.CheckedChanged += new System.EventHandler(this.OnEndCheckedChanged);
            // 
            // label53
            // 
            resources.ApplyResources(this.label53, "label53");
            this.label53.Name = "label53";
            // 
            // label52
            // 
            resources.ApplyResources(this.label52, "label52");
            this.label52.Name = "label52";
            // 
            // label51
            // 
            resources.ApplyResources(this.label51, "label51");
            this.label51.Name = "label51";
            // 
            // label50
            // 
            resources.ApplyResources(this.label50, "label50");
            this.label50.Name = "label50";
            // 
            // label49
            // 
            resources.ApplyResources(this.label49, "label49");
            this.label49.Name = "label49";
            // 
            // label48
            // 
            resources.ApplyResources(this.label48, "label48");
            this.label48.Name = "label48";
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.edSl);
            this.groupBox4.Controls.Add(this.edAl);
            this.groupBox4.Controls.Add(this.checkBox1);
            this.groupBox4.Controls.Add(this.label45);
            this.groupBox4.Controls.Add(this.label44);
            this.groupBox4.Controls.Add(this.label43);
            this.groupBox4.Controls.Add(this.label42);
            this.groupBox4.Controls.Add(this.label41);
            this.groupBox4.Controls.Add(this.label40);
            resources.ApplyResources(this.groupBox4, "groupBox4");
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.TabStop = false;
            // 
            // edSl
            // 
            this.edSl.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edSl.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edSl.CorrectValue = "";
            this.edSl.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Normal;
            this.edSl.Epsilon = 0;
            this.edSl.InvalidCharacters = "";
            resources.ApplyResources(this.edSl, "edSl");
            this.edSl.Name = "edSl";
            this.edSl.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Clear;
            this.edSl.RangeMax = 0;
            this.edSl.RangeMin = 0;
            this.edSl.RememberCorrect = true;
            this.edSl.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.Full;
            this.edSl.RoundingIncrement = 0.01;
            this.edSl.Separator = ".";
            this.edSl.Tag = "UC_Spacing";
            // 
            // edAl
            // 
            this.edAl.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edAl.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edAl.CorrectValue = "";
            this.edAl.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Normal;
            this.edAl.Epsilon = 0;
            this.edAl.InvalidCharacters = "";
            resources.ApplyResources(this.edAl, "edAl");
            this.edAl.Name = "edAl";
            this.edAl.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Clear;
            this.edAl.RangeMax = 0;
            this.edAl.RangeMin = 0;
            this.edAl.RememberCorrect = true;
            this.edAl.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.Full;
            this.edAl.RoundingIncrement = 0.01;
            this.edAl.Separator = ".";
            this.edAl.Tag = "UC_SectionDim";
            // 
            // checkBox1
            // 
            resources.ApplyResources(this.checkBox1, "checkBox1");
            this.checkBox1.Checked = true;
            this.checkBox1.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBox1.Name = "checkBox1";
            this.checkBox1.UseVisualStyleBackColor = true;
            this.checkBox1.CheckedChanged += new System.EventHandler(this.OnStartCheckedChanged);
            // 
            // label45
            // 
            resources.ApplyResources(this.label45, "label45");
            this.label45.Name = "label45";
            // 
            // label44
            // 
            resources.ApplyResources(this.label44, "label44");
            this.label44.Name = "label44";
            // 
            // label43
            // 
            resources.ApplyResources(this.label43, "label43");
            this.label43.Name = "label43";
            // 
            // label42
            // 
            resources.ApplyResources(this.label42, "label42");
            this.label42.Name = "label42";
            // 
            // label41
            // 
            resources.ApplyResources(this.label41, "label41");
            this.label41.Name = "label41";
            // 
            // label40
            // 
            resources.ApplyResources(this.label40, "label40");
            this.label40.Name = "label40";
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.rilSpanLen);
            this.groupBox3.Controls.Add(this.edSpanLen);
            this.groupBox3.Controls.Add(this.label54);
            this.groupBox3.Controls.Add(this.label55);
            this.groupBox3.Controls.Add(this.numericUpDown1);
            resources.ApplyResources(this.groupBox3, "groupBox3");
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.TabStop = false;
            // 
            // rilSpanLen
            // 
            this.rilSpanLen.IndexCoeff = 0.9;
            this.rilSpanLen.LeftAlign = false;
            resources.ApplyResources(this.rilSpanLen, "rilSpanLen");
            this.rilSpanLen.Name = "rilSpanLen";
            // 
            // edSpanLen
            // 
            this.edSpanLen.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
            this.edSpanLen.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
            this.edSpanLen.CorrectValue = "";
            this.edSpanLen.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.Normal;
            this.edSpanLen.Epsilon = 0;
            this.edSpanLen.InvalidCharacters = "";
            resources.ApplyResources(this.edSpanLen, "edSpanLen");
            this.edSpanLen.Name = "edSpanLen";
            this.edSpanLen.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.Default;
            this.edSpanLen.RangeMax = 0;
            this.edSpanLen.RangeMin = 0;
            this.edSpanLen.RememberCorrect = false;
            this.edSpanLen.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.Full;
            this.edSpanLen.RoundingIncrement = 0.01;
            this.edSpanLen.Separator = ".";
            this.edSpanLen.Tag = "UC_StructureDim";
            // 
            // label54
            // 
            resources.ApplyResources(this.label54, "label54");
            this.label54.Name = "label54";
            // 
            // label55
            // 
            resources.ApplyResources(this.label55, "label55");
            this.label55.Name = "label55";
            // 
            // numericUpDown1
            // 
            resources.ApplyResources(this.numericUpDown1, "numericUpDown1");
            this.numericUpDown1.Name = "numericUpDown1";
            this.numericUpDown1.ValueChanged += new System.EventHandler(this.OnSpanChanged);
            // 
            // $this
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBox3);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.groupBox2);
            this.Name = "UserControlStirrupZone";
            this.groupBox2.ResumeLayout(false);
            this.groupBox2.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).EndInit();
            this.groupBox1.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.groupBox5.ResumeLayout(false);
            this.groupBox5.PerformLayout();
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox3.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDown1)).EndInit();
            this.ResumeLayout(false);

		}
		#endregion
	}
}
