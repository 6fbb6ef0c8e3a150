/*
 * Edits the stirrup and tie layout of a reinforced column: the section arrangement, the zone
 * pattern, the hooks, the main bar set and bar, the cover, and the spacings and lengths along the
 * column. InitializeFromSettings copies the extension's BarLayout into the controls and binds the
 * edit boxes to a DimensionManager under the Item* ids. The event handlers keep the private
 * selection fields in step with the combos, and SaveSettings writes those fields and the manager's
 * values back into BarLayout. Whenever the cover, the zone pattern or the tie height changes, the
 * allowed maxima are rebuilt from the column geometry, and any current value above its new maximum
 * is pulled down. isInitializeOk holds back several handlers until loading has finished, and
 * isSpiralRC (ETABS only) switches the cover entry from a list to typed text.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Common;
using REX.Common;
using REX.Common.Engine.Controls;
using Autodesk.REX.Controls;
using Autodesk.REX.Controls.CREXEditbox;
using Autodesk.REX.Controls.Common;
using App.Roles;
using App.Steps;
using ColumnReinforcement.Calculation;
using ComboBinding;
using ControlHelpers;
using CoverModel;
using GroupedUnitModel;
using ImageComboControls;
using DimensionEditing;
using PlainUnitModel;
using RebarModel;
using ReinforcedColumn;
using SortOrder = App.SortOrders.SortOrder;
using ResImages = REX.DReinfColumn.Resources.Images.Images;
namespace RebarStirrupDesign
{
	internal class StirrupPanel : REXExtensionControl
	{
		/// <summary>
		/// These are keys into pUnitManagerOfExt, not positions on the form. ChangeLocalFactoryData
		/// reacts to id 0 (ItemStirrupDiameter) and id 3 (ItemZoneLength), so renumbering them
		/// changes which edits trigger a recalculation.
		/// </summary>
		private const int ItemStirrupDiameter = 0;
		private const int ItemSpacing = 1;
		private const int ItemZoneSpacing = 2;
		private const int ItemZoneLength = 3;
		private const int ItemTieDistance = 4;
		private const int ItemMiddleLength = 5;
		private const int ItemBarDiameter = 6;

		/// <summary>
		/// Two pairs of hook selections. Section arrangement index 3 shows and edits
		/// pDNominal_stirrups and pBarExposure_stirrups, and every other index uses
		/// pDiametersOfStirrup and pDiaAnchor_stirrups. All four are saved whichever pair is shown.
		/// </summary>
		private RebarHook pDiametersOfStirrup;
		private RebarHook pDiaAnchor_stirrups;
		private RebarHook pDNominal_stirrups;
		private RebarHook pBarExposure_stirrups;
		/// <summary>
		/// pBarSet follows cmbBarDiamFlatlegs and pBarBend follows cmbBarBend. SaveSettings
		/// dereferences both, so they must be set before saving.
		/// </summary>
		private BarSet pBarSet;
		private RebarBend pBarBend;
		/// <summary>
		/// currentSectionIndex is the selected position in imageCbxDimSection, and
		/// currentStirrupType is the position in imageCbxDiaStirups (0 to 2). Both are saved as
		/// StirrupCount and TieCount.
		/// </summary>
		private int currentSectionIndex;
		private int currentStirrupType;
		/// <summary>
		/// Set only at the end of InitializeFromSettings. Until then RefreshContent,
		/// ResetArrangement, UpdateDesignValue and the cover handlers do nothing.
		/// </summary>
		private bool isInitializeOk;
		/// <summary>
		/// True only for the ETABS product. It decides whether the cover is read from
		/// rexComboBox1.EditBox (typed) or from rexComboBox1 itself (list).
		/// </summary>
		private bool isSpiralRC;
		/// <summary>
		/// Current cover. It is either taken from TopBarSet by combo position or built from a typed
		/// value, and it can stay null until either happens.
		/// </summary>
		private CoverDistance pActualKK1;
		private ColumnReinforcementData pControlDataModel;
		private DimensionManager pUnitManagerOfExt;

		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.GroupBox groupBox1;
		private BindableComboBox cmbBarsDiamLongitudi;
		private BindableComboBox cmbBarDiamFlatlegs;
		private BindableComboBox cmbBarBend;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.Label label2;
		private Autodesk.REX.Controls.REXPictureBox ImageBox1;
		private ImageComboBox imageCbxDimSection;
		private ImageComboBox imageCbxDiaStirups;
		private System.Windows.Forms.ImageList imageListStirupDims;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.Label lblRnfBarCover;
		private System.Windows.Forms.Label lblDiaTiesFlatlegs;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label lblSpacingBeamLevelChange;
		private System.Windows.Forms.Label label24;
		private System.Windows.Forms.Label label23;
		private System.Windows.Forms.Label label22;
		private System.Windows.Forms.Label label21;
		private System.Windows.Forms.Label label20;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.Label label28;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.Label label27;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.Label label26;
		private Autodesk.REX.Controls.CREXEditbox.EditBox txtDiaAnchorSlab;
		private Autodesk.REX.Controls.REXComboBox rexComboBox1;
		private Autodesk.REX.Controls.CREXEditbox.EditBox txtBarDiameter;
		private Autodesk.REX.Controls.CREXEditbox.EditBox txtComplemLongiRnf;
		private Autodesk.REX.Controls.CREXEditbox.EditBox txtDiaAnchor;
		private Autodesk.REX.Controls.CREXEditbox.EditBox txtRnfConcreteCover;
		private Autodesk.REX.Controls.CREXEditbox.EditBox txtNumCompleTwx;
		private System.Windows.Forms.ImageList imageListAny;
		private System.Windows.Forms.CheckBox chkSpiral;
		private System.Windows.Forms.CheckBox chkRnfUpToBeam;
		private System.Windows.Forms.Label label12;
		private BindableComboBox cmbBarsDiamStirups;
		private System.Windows.Forms.RadioButton rdoTiesUpToSlab;
		private System.Windows.Forms.RadioButton rdoTiesUpToBeam;

		public StirrupPanel(REXExtension Ext) : base(Ext)
		{
			//
			// The InitializeComponent() call is required for Windows Forms designer support.
			//
			InitializeComponent();
			((TextBox)rexComboBox1.EditBox).TextAlign = HorizontalAlignment.Right;
			// The resource title must contain '/'. Everything from the first '/' onward is cut
			// off, and without one Remove receives -1 and throws.
			groupBox2.Text = groupBox2.Text.Remove(groupBox2.Text.IndexOf('/'));
		}

		public void RefreshContent()
		{
			// Labels are reapplied on every refresh. The zone controls are only touched once
			// InitializeFromSettings has created pUnitManagerOfExt.
			ControlUtilities.ApplyUserControlLabels((ColumnReinforcementExtension)ThisExtension, this);

			if (isInitializeOk == true)
			{
				UpdateZoneControls();
			}

		}

		/// <summary>
		/// Loads the panel from BarLayout, and it runs again on every SetControlsEnabled(true),
		/// each time with a new DimensionManager. Combo lists are filled before stored indices are
		/// applied, because those indices are range-checked against the item counts.
		/// </summary>
		public void InitializeFromSettings()
		{
			ColumnReinforcementExtension aExt = (ColumnReinforcementExtension)ThisExtension;
			pControlDataModel = aExt.GetExtensionData();

			pUnitManagerOfExt = new DimensionManager(aExt, 7, aExt.ThisApplication.Context2.Product.Type);
			ColumnReinforcementData.BarLayoutParams loc_Layout = pControlDataModel.BarLayout;
			// With ETABS the cover is typed. Only the inner edit box is registered with DFM and
			// given the edge-distance limits, and its tab index is copied so keyboard order stays
			// with the combo.
			if (aExt.ThisApplication.Context2.Product.Type == REXInterfaceType.REX_INTERFACE_ETABS)
			{
				isSpiralRC = true;
				chkSpiral.Visible = true;
				rexComboBox1.TextBoxMode = true;
				rexComboBox1.Size = new Size(85, 21);
				ThisExtension.DFM.AddUnitObject((IUnitObject)rexComboBox1.EditBox, REXUnits.EnumUnits.Dimensions_SectionDim, 1);
				ThisExtension.DFM.SetBaseMaxValue((IUnitObject)rexComboBox1.EditBox, true, loc_Layout.GetMaxEdgeDistance());
				ThisExtension.DFM.SetBaseMinValue((IUnitObject)rexComboBox1.EditBox, true, loc_Layout.GetMinEdgeDistance());
				((TextBox)rexComboBox1.EditBox).TabIndex = rexComboBox1.TabIndex;
			}
			else
			{
				chkSpiral.Visible = false;
				rexComboBox1.TextBoxMode = false;
				rexComboBox1.Size = new Size(127, 21);
				// With other products the whole combo is the unit object, and the cover is picked
				// from a list.
				ThisExtension.DFM.AddUnitObject((IUnitObject)rexComboBox1, REXUnits.EnumUnits.Dimensions_SectionDim, 1);
				ThisExtension.DFM.SetBaseMaxValue((IUnitObject)rexComboBox1, true, loc_Layout.GetMaxEdgeDistance());
				ThisExtension.DFM.SetBaseMinValue((IUnitObject)rexComboBox1, true, loc_Layout.GetMinEdgeDistance());
			}
			// The dummy edit box gives ItemStirrupDiameter a slot in the manager without appearing
			// on the form. GetUpToBeamControlBoundaries reads it as the cover for non-ETABS
			// products.
			EditBox aDummyEditBox = new EditBox();
			aDummyEditBox.Name = "temp1";
			pUnitManagerOfExt.AddUnitItem(ItemStirrupDiameter, aDummyEditBox);
			pUnitManagerOfExt.AddUnitItem(ItemSpacing, txtNumCompleTwx);
			pUnitManagerOfExt.AddUnitItem(ItemZoneSpacing, txtDiaAnchor);
			pUnitManagerOfExt.AddUnitItem(ItemZoneLength, txtComplemLongiRnf);
			pUnitManagerOfExt.AddUnitItem(ItemTieDistance, txtDiaAnchorSlab);
			pUnitManagerOfExt.AddUnitItem(ItemMiddleLength, txtRnfConcreteCover);
			pUnitManagerOfExt.AddUnitItem(ItemBarDiameter, txtBarDiameter);

			// Maxima are set first. Each minimum is applied only when it is strictly below its
			// maximum, so a range where min is at least max gets no lower bound.
			pUnitManagerOfExt.SetBaseMaxValue(ItemSpacing, true, loc_Layout.GetMaxRegularSpacing());
			pUnitManagerOfExt.SetBaseMaxValue(ItemZoneSpacing, true, loc_Layout.GetMaxDenseSpacing());
			pUnitManagerOfExt.SetBaseMaxValue(ItemZoneLength, true, loc_Layout.GetMaxDenseZoneLength());
			pUnitManagerOfExt.SetBaseMaxValue(ItemTieDistance, true, loc_Layout.GetMaxTieOffset());

			//min values
			if (loc_Layout.GetMinRegularSpacing() < loc_Layout.GetMaxRegularSpacing())
			{
				pUnitManagerOfExt.SetBaseMinValue(ItemSpacing, true, loc_Layout.GetMinRegularSpacing());
			}
			if (loc_Layout.GetMinDenseSpacing() < loc_Layout.GetMaxDenseSpacing())
			{
				pUnitManagerOfExt.SetBaseMinValue(ItemZoneSpacing, true, loc_Layout.GetMinDenseSpacing());
			}
			if (loc_Layout.GetMinDenseZoneLength() < loc_Layout.GetMaxDenseZoneLength())
			{
				pUnitManagerOfExt.SetBaseMinValue(ItemZoneLength, true, loc_Layout.GetMinDenseZoneLength());
			}
			if (loc_Layout.GetMinTieOffset() < loc_Layout.GetMaxTieOffset())
			{
				pUnitManagerOfExt.SetBaseMinValue(ItemTieDistance, true, loc_Layout.GetMinTieOffset());
			}

			// For list mode, FillBarCombo is tried first. Only when it returns false is the stored
			// edge distance written straight into the combo's value.
			if (isSpiralRC == true)
			{
				ThisExtension.DFM.SetDataBase((IUnitObject)rexComboBox1.EditBox, loc_Layout.EdgeDistance);
			}
			else
			{
				if (!pControlDataModel.FillBarCombo(rexComboBox1, pControlDataModel.TopBarSet.Areas(), loc_Layout.Cover))
				{
					ThisExtension.DFM.SetDataBase((IUnitObject)rexComboBox1, loc_Layout.EdgeDistance);
				}
			}

			pUnitManagerOfExt.SetDataBase(ItemTieDistance, loc_Layout.TieOffset);
			pUnitManagerOfExt.SetDataBase(ItemSpacing, loc_Layout.RegularSpacing);
			pUnitManagerOfExt.SetDataBase(ItemZoneSpacing, loc_Layout.DenseSpacing);
			pUnitManagerOfExt.SetDataBase(ItemZoneLength, loc_Layout.DenseZoneLength);
			// The middle length is derived, never entered directly. It is recomputed from the zone
			// length and the tie height here and after each relevant change.
			pUnitManagerOfExt.SetDataBase(ItemMiddleLength, Get_SpacingOfRebars());
			UpdateImageComboBoxSection();
			// A stored count outside the combo's range (negative, or at least Items.Count) is
			// ignored, and the index set by FillSectionCombo is kept. For example, SectType 7
			// gives one item, so a stored 2 leaves index 0.
			if (loc_Layout.StirrupCount < imageCbxDimSection.Items.Count && loc_Layout.StirrupCount >= 0)
			{
				currentSectionIndex = loc_Layout.StirrupCount;
			}
			if (loc_Layout.TieCount < imageCbxDiaStirups.Items.Count && loc_Layout.TieCount >= 0)
			{
				currentStirrupType = loc_Layout.TieCount;
			}
			// The hooks must be assigned before UpdateCombosLongigBarsDiam, which selects exactly
			// these objects in the two hook combos.
			pDiametersOfStirrup = loc_Layout.FirstStirrupHook;
			pDNominal_stirrups = loc_Layout.FirstTieHook;
			pDiaAnchor_stirrups = loc_Layout.SecondStirrupHook;
			pBarExposure_stirrups = loc_Layout.SecondTieHook;
			pBarSet = loc_Layout.MainBarSet;
			pBarBend = loc_Layout.MainBar;
			pActualKK1 = loc_Layout.Cover;
			UpdateCombosLongigBarsDiam();
			// Setting these selections fires the SelectedIndexChanged handlers. These call
			// UpdateSectionControls and UpdateZoneControls, which need pUnitManagerOfExt to
			// already exist, as it does by now.
			if (cmbBarDiamFlatlegs.Items.Count > 0) cmbBarDiamFlatlegs.SetSelectedRecord(pBarSet);
			if (imageCbxDimSection.Items.Count > 0) imageCbxDimSection.SelectedIndex = currentSectionIndex;
			if (imageCbxDiaStirups.Items.Count > 0) imageCbxDiaStirups.SelectedIndex = currentStirrupType;
			// Subscribed only after all values above are loaded. Because InitializeFromSettings
			// can run again, the handler is added to each new manager.
			pUnitManagerOfExt.AfterResetData += new DimensionManager.ValueChangedHandler(ChangeLocalFactoryData);
			chkSpiral.Checked = pControlDataModel.BarLayout.SecondaryOption;
			if (pControlDataModel.BarLayout.UseBeamDepth)
			{
				this.rdoTiesUpToBeam.Checked = true;
			}
			else
			{
				this.rdoTiesUpToSlab.Checked = true;
			}
			// Set last, so handlers fired by the loads above take their uninitialized paths.
			isInitializeOk = true;
		}

		public void SaveSettings()
		{
			// Nothing is saved if InitializeFromSettings never ran.
			if (pControlDataModel != null && pUnitManagerOfExt != null)
			{
				ColumnReinforcementData.BarLayoutParams aLayout = pControlDataModel.BarLayout;
				// These index fields receive positions of the selected objects inside TopBarSet's
				// lists, found by the Get*Index helpers. The names stored further down keep a
				// second way to match them.
				aLayout.TopBarIndex = GetDiametersOfStirrupIndex();
				aLayout.BottomBarIndex = GetDNominalIndex();
				aLayout.SideBarIndex = GetDiaAnchorIndex();
				aLayout.SideBarCount = GetBarExposureIndex();
				aLayout.TopCount = GetBarSetIndex();
				aLayout.BottomCount = GetBendIndex();
				aLayout.StirrupCount = currentSectionIndex;
				aLayout.TieCount = currentStirrupType;
				// In ETABS mode the typed value is stored. Otherwise the edge distance comes from
				// the current cover, and it is left unchanged when no cover was chosen.
				if (isSpiralRC == true)
				{
					aLayout.EdgeDistance = ThisExtension.DFM.GetDataBase((IUnitObject)rexComboBox1.EditBox);
				}
				else
				{
					if (pActualKK1 != null)
					{
						aLayout.EdgeDistance = pActualKK1.Distance;
					}
				}
				aLayout.TieOffset = pUnitManagerOfExt.GetDataBase(ItemTieDistance);
				aLayout.RegularSpacing = pUnitManagerOfExt.GetDataBase(ItemSpacing);
				aLayout.DenseSpacing = pUnitManagerOfExt.GetDataBase(ItemZoneSpacing);
				aLayout.DenseZoneLength = pUnitManagerOfExt.GetDataBase(ItemZoneLength);
				// The two combo positions are saved as enum values converted to int through the
				// two mapping methods below.
				aLayout.LayoutType = (int)GetTieLegCount();
				aLayout.SurfaceType = (int)GetArrangementKind();
				aLayout.MainBarSet = pBarSet;
				aLayout.MainBar = pBarBend;
				aLayout.FirstStirrupHook = pDiametersOfStirrup;
				aLayout.FirstTieHook = pDNominal_stirrups;
				aLayout.SecondStirrupHook = pDiaAnchor_stirrups;
				aLayout.SecondTieHook = pBarExposure_stirrups;
				// pBarSet, pBarBend and all four hooks are dereferenced here, so each must be
				// non-null when saving.
				aLayout.MainBarSetName = pBarSet.GetValue();
				aLayout.MainBarName = pBarBend.GetMaterial().GetName();
				aLayout.FirstStirrupName = pDiametersOfStirrup.GetValue();
				aLayout.FirstTieName = pDNominal_stirrups.GetValue();
				aLayout.SecondStirrupName = pDiaAnchor_stirrups.GetValue();
				aLayout.SecondTieName = pBarExposure_stirrups.GetValue();
				aLayout.UseBeamDepth = rdoTiesUpToBeam.Checked;
				aLayout.SecondaryOption = chkSpiral.Checked;
				aLayout.Cover = pActualKK1;
				aLayout.CoverIndex = GetCoverIndex();
				// A cover name is stored only in list mode, where the cover is a named entry. A
				// typed cover has an empty name.
				if (!isSpiralRC)
				{
					if (pActualKK1 != null)
					{
						aLayout.CoverName = pActualKK1.GetValue();
					}
				}
			}
		}

		/// <summary>
		/// Maps the section arrangement position: 1, 2 and 3 give Results, Calculation and Review.
		/// Position 0, and also -1 when nothing is selected, gives Input.
		/// </summary>
		public StepKind GetTieLegCount()
		{
			switch (currentSectionIndex)
			{
				case 1:
					return StepKind.Results;
				case 2:
					return StepKind.Calculation;
				case 3:
					return StepKind.Review;
				default:
					return StepKind.Input;
			}
		}

		/// <summary>
		/// Maps the zone pattern position: 1 gives Descending and 2 gives Neutral. 0 and any other
		/// value give Ascending, which Get_SpacingOfRebars treats as having no dense zone.
		/// </summary>
		public SortOrder GetArrangementKind()
		{
			switch (currentStirrupType)
			{
				case 1:
					return SortOrder.Descending;
				case 2:
					return SortOrder.Neutral;
				default:
					return SortOrder.Ascending;
			}
		}

		/// <summary>
		/// Returns pBarBend's position within the selected bar set, not within TopBarSet.
		/// </summary>
		int GetBendIndex()
		{
			return pBarSet.IndexOfBar(pBarBend);
		}

		int GetBarSetIndex()
		{
			return pControlDataModel.TopBarSet.IndexOfSection(pBarSet);
		}

		int GetDiametersOfStirrupIndex()
		{
			return pControlDataModel.TopBarSet.IndexOfPoint(pDiametersOfStirrup);
		}

		int GetDNominalIndex()
		{
			return pControlDataModel.TopBarSet.IndexOfPoint(pDNominal_stirrups);
		}

		int GetDiaAnchorIndex()
		{
			return pControlDataModel.TopBarSet.IndexOfPoint(pDiaAnchor_stirrups);
		}

		int GetBarExposureIndex()
		{
			return pControlDataModel.TopBarSet.IndexOfPoint(pBarExposure_stirrups);
		}

		int GetCoverIndex()
		{
			return pControlDataModel.TopBarSet.IndexOfArea(pActualKK1);
		}

		/// <summary>
		/// Rebuilds the maxima for spacing, dense spacing and tie offset from the geometry and the
		/// current cover. Example: B=300, H=500, Height=3000, H_slab=200, cover=30, tie height up
		/// to the slab, picture kind not Language. Then width=300 and height=2800, which gives
		/// spacing max 2740, dense max 0.9×2800−60=2460, and tie offset max 300−60=240.
		/// </summary>
		void GetControlBoundaries()
		{
			ColumnReinforcementExtension aExt = (ColumnReinforcementExtension)ThisExtension;
			double vSectionDimensionWidth = 0.0;
			double vSectionDimensionHeight = 0.0;
			double maxFactorWRTHeight;
			GetSectionWidthAndHeight(out vSectionDimensionWidth, out vSectionDimensionHeight);

			double vDNominal_stirrups;
			// Cover source: the typed value for ETABS. Otherwise the selected cover object,
			// falling back to the combo's own value when no cover object exists yet.
			if (isSpiralRC == true)
			{
				vDNominal_stirrups = ThisExtension.DFM.GetDataBase((IUnitObject)rexComboBox1.EditBox);
			}
			else {
				if (pActualKK1 != null)
				{
					vDNominal_stirrups = pActualKK1.Distance;
				}
				else
				{
					vDNominal_stirrups = ThisExtension.DFM.GetDataBase((IUnitObject)rexComboBox1);
				}
			}

			// The usable height starts at the column Height. It is then lowered to Height minus
			// the beam or slab depth, whichever the radio buttons select, and further to
			// ComputeSpacingHeight when the details picture kind is Language.
			double availableHeightBelow = vSectionDimensionHeight;
			double availableHeightAbove = vSectionDimensionHeight;
			if (rdoTiesUpToBeam.Checked)
			{
				availableHeightBelow = pControlDataModel.Geometry.Height - pControlDataModel.Geometry.H_beam;
			}
			else
			{
				availableHeightBelow = pControlDataModel.Geometry.Height - pControlDataModel.Geometry.H_slab;
			}
			if (aExt.GetReinfDetailsControl().GetPictureKind() == RoleKind.Language)
			{
				availableHeightAbove = aExt.GetReinfDetailsControl().ComputeSpacingHeight();
			}
			if(availableHeightBelow < vSectionDimensionHeight)
			{
				vSectionDimensionHeight = availableHeightBelow;
			}
			if(availableHeightAbove < vSectionDimensionHeight)
			{
				vSectionDimensionHeight = availableHeightAbove;
			}
			maxFactorWRTHeight = vSectionDimensionHeight * 0.9;

			// The tie offset limit comes from the smaller section side and the spacing limit from
			// the usable height. Each subtracts the cover on both faces.
			double vMaxCoverConcreteHeight = vSectionDimensionWidth - 2 * vDNominal_stirrups;
			double vMaxCoverConcreteWidth = vSectionDimensionHeight - 2 * vDNominal_stirrups;
			double vMaxCoverConcreteLimited = maxFactorWRTHeight - 2 * vDNominal_stirrups;
			// Each maximum is floored at twice the model's unit factor, so a cover larger than the
			// dimension cannot produce a zero or negative range.
			if (vMaxCoverConcreteHeight < 2 * pControlDataModel.GetUnitFactor()) vMaxCoverConcreteHeight = 2 * pControlDataModel.GetUnitFactor();
			if (vMaxCoverConcreteLimited < 2 * pControlDataModel.GetUnitFactor()) vMaxCoverConcreteLimited = 2 * pControlDataModel.GetUnitFactor();
			if (vMaxCoverConcreteWidth < 2 * pControlDataModel.GetUnitFactor()) vMaxCoverConcreteWidth = 2 * pControlDataModel.GetUnitFactor();
			// Current values are clamped down before the new maxima are set, so the stored value
			// is already inside the tighter range.
			if (pUnitManagerOfExt.GetDataBase(ItemSpacing) > vMaxCoverConcreteWidth)
			{
				pUnitManagerOfExt.SetDataBase(ItemSpacing, vMaxCoverConcreteWidth);
			}
			if (pUnitManagerOfExt.GetDataBase(ItemZoneSpacing) > vMaxCoverConcreteLimited)
			{
				pUnitManagerOfExt.SetDataBase(ItemZoneSpacing, vMaxCoverConcreteLimited);
			}
			if (pUnitManagerOfExt.GetDataBase(ItemTieDistance) > vMaxCoverConcreteHeight)
			{
				pUnitManagerOfExt.SetDataBase(ItemTieDistance, vMaxCoverConcreteHeight);
			}
			pUnitManagerOfExt.SetBaseMaxValue(ItemSpacing, true, vMaxCoverConcreteWidth);
			pUnitManagerOfExt.SetBaseMaxValue(ItemZoneSpacing, true, vMaxCoverConcreteLimited);
			pUnitManagerOfExt.SetBaseMaxValue(ItemTieDistance, true, vMaxCoverConcreteHeight);

		}

		/// <summary>
		/// Rebuilds the spacing, dense spacing and zone length maxima after a zone pattern change.
		/// Unlike GetControlBoundaries it reads the non-ETABS cover from the ItemStirrupDiameter
		/// slot, and out-of-range values are reset to fixed fractions rather than clamped to the
		/// maximum.
		/// </summary>
		void GetUpToBeamControlBoundaries()
		{
			double vSectionDimensionHeight = pControlDataModel.Geometry.Height;
			double vDNominal_stirrups = isSpiralRC ? ThisExtension.DFM.GetDataBase((IUnitObject)rexComboBox1.EditBox) : pUnitManagerOfExt.GetDataBase(ItemStirrupDiameter);
			ColumnReinforcementExtension aExt = (ColumnReinforcementExtension)ThisExtension;
			double availableHeightBelow = vSectionDimensionHeight;
			double availableHeightAbove = vSectionDimensionHeight;
			if (rdoTiesUpToBeam.Checked)
			{
				availableHeightBelow = pControlDataModel.Geometry.Height - pControlDataModel.Geometry.H_beam;
			}
			else
			{
				availableHeightBelow = pControlDataModel.Geometry.Height - pControlDataModel.Geometry.H_slab;
			}
			if (aExt.GetReinfDetailsControl().GetPictureKind() == RoleKind.Language)
			{
				availableHeightAbove = aExt.GetReinfDetailsControl().ComputeSpacingHeight();
			}
			if(availableHeightBelow < vSectionDimensionHeight)
			{
				vSectionDimensionHeight = availableHeightBelow;
			}
			if(availableHeightAbove < vSectionDimensionHeight)
			{
				vSectionDimensionHeight = availableHeightAbove;
			}
			double vAnchorCotaMax;
			double vComplementaryCotaMax;
			double vAnchorCotaInMidShaft;
			double vAnchorCotaMaxInMidShaft;

			// Neutral (index 2) limits the zone length to 0.4×height and spacing to 0.8×height
			// minus cover. Example: height 2800, cover 30 gives zone max 1120, spacing max 2210
			// and dense max 1090. A zone length of 1500 is reset to 2800/3≈933.3.
			if (GetArrangementKind() == SortOrder.Neutral)
			{
				vAnchorCotaMax = vSectionDimensionHeight*0.4;
				vComplementaryCotaMax = vSectionDimensionHeight * 0.8;

				double vAvailableAnchorCota = vAnchorCotaMax - vDNominal_stirrups;

				double vAvailableComplementaryCota = vComplementaryCotaMax - vDNominal_stirrups;

				if (vAvailableComplementaryCota < 2*pControlDataModel.GetUnitFactor()) vAvailableComplementaryCota = 2*pControlDataModel.GetUnitFactor();
				if (vAvailableAnchorCota < 2*pControlDataModel.GetUnitFactor()) vAvailableAnchorCota = 2*pControlDataModel.GetUnitFactor();
				// The 0.01×height floor only takes effect when the height is negative, since
				// 0.4×height is otherwise larger.
				if (vAnchorCotaMax < vSectionDimensionHeight * 0.01) vAnchorCotaMax = vSectionDimensionHeight * 0.01;

				if (pUnitManagerOfExt.GetDataBase(ItemZoneLength) > vAnchorCotaMax)
				{
					pUnitManagerOfExt.SetDataBase(ItemZoneLength, vSectionDimensionHeight/3.0);
				}
				if (pUnitManagerOfExt.GetDataBase(ItemSpacing) > vAvailableComplementaryCota)
				{
					pUnitManagerOfExt.SetDataBase(ItemSpacing, vComplementaryCotaMax/10.0);
				}
				if (pUnitManagerOfExt.GetDataBase(ItemZoneSpacing) > vAvailableAnchorCota)
				{
					pUnitManagerOfExt.SetDataBase(ItemZoneSpacing, vAnchorCotaMax/10.0);
				}
				pUnitManagerOfExt.SetBaseMaxValue(ItemSpacing, true, vAvailableComplementaryCota);
				pUnitManagerOfExt.SetBaseMaxValue(ItemZoneSpacing, true, vAvailableAnchorCota);
				pUnitManagerOfExt.SetBaseMaxValue(ItemZoneLength, true, vAnchorCotaMax);

			}
			else
			{
				vAnchorCotaMaxInMidShaft = vSectionDimensionHeight*0.9;
				vAnchorCotaInMidShaft = vSectionDimensionHeight*0.9;
				double vAvailableAnchorCota = vAnchorCotaMaxInMidShaft - vDNominal_stirrups;

				double vAvailableMidShaftCota = vAnchorCotaInMidShaft - vDNominal_stirrups;

				if (vAvailableMidShaftCota < 2*pControlDataModel.GetUnitFactor()) vAvailableMidShaftCota = 2*pControlDataModel.GetUnitFactor();
				if (vAvailableAnchorCota < 2*pControlDataModel.GetUnitFactor()) vAvailableAnchorCota = 2*pControlDataModel.GetUnitFactor();
				if (vAnchorCotaMaxInMidShaft < vSectionDimensionHeight * 0.01) vAnchorCotaMaxInMidShaft = vSectionDimensionHeight * 0.01;

				if (pUnitManagerOfExt.GetDataBase(ItemSpacing) > vAvailableMidShaftCota)
				{
					pUnitManagerOfExt.SetDataBase(ItemSpacing, vAnchorCotaInMidShaft/10.0);
				}
				if (pUnitManagerOfExt.GetDataBase(ItemZoneSpacing) > vAvailableAnchorCota)
				{
					pUnitManagerOfExt.SetDataBase(ItemZoneSpacing, vAnchorCotaMaxInMidShaft/10.0);
				}
				pUnitManagerOfExt.SetBaseMaxValue(ItemSpacing, true, vAvailableMidShaftCota);
				pUnitManagerOfExt.SetBaseMaxValue(ItemZoneSpacing, true, vAvailableAnchorCota);
				pUnitManagerOfExt.SetBaseMaxValue(ItemZoneLength, true, vAnchorCotaMaxInMidShaft);
			}
		}

		/// <summary>
		/// The image lists supply the pictures that FillSectionCombo (positions 0 to 6) and the
		/// zone combo (positions 0 to 2) refer to by index, so the order of the Add calls must
		/// match those indices.
		/// </summary>
		void UpdateImageComboBoxSection()
		{
            imageListStirupDims.Images.Clear();
			imageListStirupDims.Images.Add(ResImages.ComboStirr1Bitmap());
			imageListStirupDims.Images.Add(ResImages.ComboStirr2Bitmap());
			imageListStirupDims.Images.Add(ResImages.ComboStirr3Bitmap());
			imageListStirupDims.Images.Add(ResImages.ComboStirr4Bitmap());
			imageListStirupDims.Images.Add(ResImages.ComboStirr5Bitmap());
			imageListStirupDims.Images.Add(ResImages.ComboStirrL1Bitmap());
			imageListStirupDims.Images.Add(ResImages.ComboStirrT1Bitmap());

            imageListAny.Images.Add(ResImages.ComboZone1Bitmap());
            imageListAny.Images.Add(ResImages.ComboZone2Bitmap());
            imageListAny.Images.Add(ResImages.ComboZone3Bitmap());
            // All bar and hook combos are emptied here. UpdateCombosLongigBarsDiam and
            // FillBendCombo refill them later.
            cmbBarsDiamLongitudi.Items.Clear();
            cmbBarDiamFlatlegs.Items.Clear();
            cmbBarsDiamStirups.Items.Clear();
            cmbBarBend.Items.Clear();
            FillSectionCombo();
            imageCbxDiaStirups.Items.Clear();
            imageCbxDiaStirups.SetImageList(imageListAny);
            imageCbxDiaStirups.Items.Add(new ImageComboItem(0));
            imageCbxDiaStirups.Items.Add(new ImageComboItem(1));
            imageCbxDiaStirups.Items.Add(new ImageComboItem(2));
            txtBarDiameter.Enabled = false;

            ColumnReinforcementExtension aExt = (ColumnReinforcementExtension)ThisExtension;
            // The bend combo is editable for ETABS or extended data. Otherwise it is disabled but
            // kept with the window background colour.
            if(aExt.ThisApplication.Context2.Product.Type == REXInterfaceType.REX_INTERFACE_ETABS)
            {
                cmbBarBend.Enabled = true;
            }
            else if(pControlDataModel.IsExtended())
            {
                cmbBarBend.Enabled = true;
            }

            else
            {
                cmbBarBend.Enabled = false;
                cmbBarBend.BackColor = System.Drawing.SystemColors.Window;
            }
            cmbBarDiamFlatlegs.SetUnitRecords(pControlDataModel.TopBarSet.Sections());
		}

		/// <summary>
		/// Lists only the arrangements valid for the section type. Type 7 has one entry and forces
		/// index 0 and enables the spiral check box, types 3 and 4 have one entry each, and type 2
		/// has four. Any other type leaves the combo empty, which is why callers test Items.Count
		/// before selecting.
		/// </summary>
		void FillSectionCombo()
		{

			imageCbxDimSection.Items.Clear();
			imageCbxDimSection.SetImageList(imageListStirupDims);
			switch (pControlDataModel.Geometry.SectType)
			{
				case 7:
					imageCbxDimSection.Items.Add(new ImageComboItem(4));
					currentSectionIndex = 0;
					chkSpiral.Enabled = true;
					break;
				case 2:
					imageCbxDimSection.Items.Add(new ImageComboItem(0));
					imageCbxDimSection.Items.Add(new ImageComboItem(1));
					imageCbxDimSection.Items.Add(new ImageComboItem(2));
					imageCbxDimSection.Items.Add(new ImageComboItem(3));
					chkSpiral.Enabled = false;
					break;
				case 3:
					imageCbxDimSection.Items.Add(new ImageComboItem(5));
					chkSpiral.Enabled = false;
					break;
				case 4:
					imageCbxDimSection.Items.Add(new ImageComboItem(6));
					chkSpiral.Enabled = false;
					break;
			}
		}

		/// <summary>
		/// a becomes the smaller of B and H (for equal sides both branches assign the same value),
		/// and b is the column Height. It also disables the middle length box as a side effect.
		/// </summary>
		void GetSectionWidthAndHeight(out double a, out double b)
		{
			txtRnfConcreteCover.Enabled = false;

			a = 0.0;

			double vSectionDimensionWidth = pControlDataModel.Geometry.B;
			double vSectionDimensionHeight = pControlDataModel.Geometry.H;
			if (vSectionDimensionWidth <= vSectionDimensionHeight)
			{
				a = vSectionDimensionWidth;
			}
			if (vSectionDimensionWidth >= vSectionDimensionHeight)
			{
				a = vSectionDimensionHeight;
			}
			b = pControlDataModel.Geometry.Height;
		}

		/// <summary>
		/// Both hook combos always end up listing TopBarSet.Points. For arrangement 3 the first
		/// block is skipped, the lists stay empty, and the count check below refills them.
		/// </summary>
		void UpdateCombosLongigBarsDiam()
		{

			cmbBarsDiamLongitudi.Items.Clear();
			cmbBarsDiamStirups.Items.Clear();
            if (currentSectionIndex != 3)
            {
				cmbBarsDiamLongitudi.SetPlainUnitRecords(pControlDataModel.TopBarSet.Points());
				cmbBarsDiamStirups.SetPlainUnitRecords(pControlDataModel.TopBarSet.Points());
			}
			if (cmbBarsDiamLongitudi.Items.Count == 0)
			{
				cmbBarsDiamLongitudi.SetPlainUnitRecords(pControlDataModel.TopBarSet.Points());
				cmbBarsDiamStirups.SetPlainUnitRecords(pControlDataModel.TopBarSet.Points());
			}
			// Arrangement 3 shows the second hook pair, matching how OnLongitudinalHookChanged and
			// OnStirrupHookChanged route new selections.
			if (currentSectionIndex != 3)
			{
				cmbBarsDiamLongitudi.SetSelectedRecord(pDiametersOfStirrup);
				cmbBarsDiamStirups.SetSelectedRecord(pDiaAnchor_stirrups);
			}
			else
			{
				cmbBarsDiamLongitudi.SetSelectedRecord(pDNominal_stirrups);
				cmbBarsDiamStirups.SetSelectedRecord(pBarExposure_stirrups);
			}
		}

		/// <summary>
		/// Refills the arrangement list for the current section type and returns to the first
		/// arrangement, so an index left over from another type cannot point past the list.
		/// </summary>
		public void ResetArrangement()
		{
			if (isInitializeOk)
			{
				FillSectionCombo();
				currentSectionIndex = 0;
				if (imageCbxDimSection.Items.Count > 0)
				{
					imageCbxDimSection.SelectedIndex = currentSectionIndex;
				}
				UpdateStirrupImage();
			}
		}

		/// <summary>
		/// Lets other panels request a new middle length after geometry changes. Before
		/// initialization it does nothing.
		/// </summary>
		public void UpdateDesignValue()
		{
			if (isInitializeOk)
			{
				pUnitManagerOfExt.SetDataBase(ItemMiddleLength, Get_SpacingOfRebars());
			}
		}

		void UpdateSectionControls()
		{
			((ColumnReinforcementExtension)ThisExtension).GetExtensionData();
			txtDiaAnchorSlab.Enabled = true;
			label8.ForeColor = SystemColors.ControlText;
			// Arrangements 0 and 1 have no tie distance input, so the box is disabled and its
			// label greyed. Higher indices re-enable them.
			if (currentSectionIndex == 0)
			{
				txtDiaAnchorSlab.Enabled = false;
				label8.ForeColor = SystemColors.ControlDark;
			}
			else if (currentSectionIndex == 1)
			{
				txtDiaAnchorSlab.Enabled = false;
				label8.ForeColor = SystemColors.ControlDark;
			}
			ColumnReinforcementExtension aExt = (ColumnReinforcementExtension)ThisExtension;
			// The details panel is refreshed before the hook combos are reloaded, because the
			// arrangement change may alter what it draws.
			aExt.GetReinfDetailsControl().RefreshIfInitialized();
			UpdateStirrupImage();
			UpdateCombosLongigBarsDiam();
		}

		void UpdateZoneControls()
		{
			txtDiaAnchor.Enabled = true;
			txtComplemLongiRnf.Enabled = true;
			label20.ForeColor = SystemColors.ControlText;
			label21.ForeColor = SystemColors.ControlText;
			label22.ForeColor = SystemColors.ControlText;
			label23.ForeColor = SystemColors.ControlText;
			label24.ForeColor = SystemColors.ControlText;
			lblSpacingBeamLevelChange.ForeColor = SystemColors.ControlText;
			// Pattern 0 has no dense zone, so dense spacing and zone length are disabled and their
			// labels greyed.
			if (currentStirrupType == 0)
			{
				txtDiaAnchor.Enabled = false;
				txtComplemLongiRnf.Enabled = false;
				label20.ForeColor = SystemColors.ControlDark;
				label21.ForeColor = SystemColors.ControlDark;
				label22.ForeColor = SystemColors.ControlDark;
				label23.ForeColor = SystemColors.ControlDark;
				label24.ForeColor = SystemColors.ControlDark;
				lblSpacingBeamLevelChange.ForeColor = SystemColors.ControlDark;
			}
			UpdateStirrupImage();
			// Bounds are recomputed before the middle length because the Neutral branch may reset
			// the zone length that Get_SpacingOfRebars reads.
			GetUpToBeamControlBoundaries();
			pUnitManagerOfExt.SetDataBase(ItemMiddleLength, Get_SpacingOfRebars());
		}

		/// <summary>
		/// Lists the bars of the set selected in source and writes that set's diameter into itemId
		/// (the read-only bar diameter box). When TopBarSet has no points the diameter written is 0
		/// and the target stays empty. The previous bar is reselected when present, otherwise the
		/// first entry is used.
		/// </summary>
		void FillBendCombo(BindableComboBox source, BindableComboBox target, RebarBend selected, int itemId)
		{
			BarSet aBarSet = source.GetSelectedRecord() as BarSet;
			target.Items.Clear();
			if (aBarSet != null)
			{
				double aDiameter = 0.0;
				if (pControlDataModel.TopBarSet.PointCount() > 0)
				{
					aDiameter = aBarSet.Diameter();
					target.SetGroupedUnitRecords(aBarSet.Bars());
				}
				pUnitManagerOfExt.SetDataBase(itemId, aDiameter);
				if (selected != null && target.Items.Count > 0)
				{
					target.SetSelectedRecord(selected);
				}
				if (target.GetSelectedRecord() == null && target.Items.Count > 0)
				{
					target.SelectedIndex = 0;
				}
			}
		}

		void UpdateStirrupImage()
		{
			// Both positions are made one-based and combined into the case key. For example,
			// section index 2 and zone index 0 give "31". Only keys starting with 1 vary by
			// section type. A key not listed, for example from an index of -1, leaves the current
			// picture unchanged.
			int aSection = currentSectionIndex + 1;
			int aStirrup = currentStirrupType + 1;
			string idmSet = REX.Common.Geometry.REXGeomUtilityBase.ConnectTwoString(aSection.ToString(), aStirrup.ToString());

			switch (idmSet)
			{
				case "11":
					switch (pControlDataModel.Geometry.SectType)
					{
						case 7:
							ImageBox1.BackgroundImage = ResImages.StirrZone11WalecBitmap();
							break;
						case 2:
							ImageBox1.BackgroundImage = ResImages.StirrZone11Bitmap();
							break;
						case 4:
							ImageBox1.BackgroundImage = ResImages.StirrZone11TBitmap();
							break;
						case 3:
							ImageBox1.BackgroundImage = ResImages.StirrZone11LBitmap();
							break;
					}
					break;
				case "12":
					switch (pControlDataModel.Geometry.SectType)
					{
						case 7:
							ImageBox1.BackgroundImage = ResImages.StirrZone12WalecBitmap();
							break;
						case 2:
							ImageBox1.BackgroundImage = ResImages.StirrZone12Bitmap();
							break;
						case 4:
							ImageBox1.BackgroundImage = ResImages.StirrZone12TBitmap();
							break;
						case 3:
							ImageBox1.BackgroundImage = ResImages.StirrZone12LBitmap();
							break;
					}
					break;
				case "13":
					switch (pControlDataModel.Geometry.SectType)
					{
						case 7:
							ImageBox1.BackgroundImage = ResImages.StirrZone13WalecBitmap();
							break;
						case 2:
							ImageBox1.BackgroundImage = ResImages.StirrZone13Bitmap();
							break;
						case 4:
							ImageBox1.BackgroundImage = ResImages.StirrZone13TBitmap();
							break;
						case 3:
							ImageBox1.BackgroundImage = ResImages.StirrZone13LBitmap();
							break;
					}
					break;
				case "21":
					ImageBox1.BackgroundImage = ResImages.StirrZone21Bitmap();
					break;
				case "22":
					ImageBox1.BackgroundImage = ResImages.StirrZone22Bitmap();
					break;
				case "23":
					ImageBox1.BackgroundImage = ResImages.StirrZone23Bitmap();
					break;
				case "31":
					ImageBox1.BackgroundImage = ResImages.StirrZone31Bitmap();
					break;
				case "32":
					ImageBox1.BackgroundImage = ResImages.StirrZone32Bitmap();
					break;
				case "33":
					ImageBox1.BackgroundImage = ResImages.StirrZone33Bitmap();
					break;
				case "41":
					ImageBox1.BackgroundImage = ResImages.StirrZone41Bitmap();
					break;
				case "42":
					ImageBox1.BackgroundImage = ResImages.StirrZone42Bitmap();
					break;
				case "43":
					ImageBox1.BackgroundImage = ResImages.StirrZone43Bitmap();
					break;
			}
		}

		/// <summary>
		/// Called by the manager after its data is reset. A change to id 0 (the cover slot)
		/// rebuilds the bounds, a change to id 3 (zone length) recomputes the middle length, and
		/// other ids are ignored.
		/// </summary>
		void ChangeLocalFactoryData(object sender, int id, string key)
		{
			int tempStorage = id;
			switch (tempStorage)
			{
				case 0:
					GetControlBoundaries();
					break;
				case 3:
					pUnitManagerOfExt.SetDataBase(ItemMiddleLength, Get_SpacingOfRebars());
					break;
			}
		}

		void CheckedChangeImageDiamInfo(object sender, System.EventArgs e)
		{
			currentSectionIndex = imageCbxDimSection.SelectedIndex;
			UpdateSectionControls();
		}

		void CheckedChangeStirrupDiamInfo(object sender, System.EventArgs e)
		{
			currentStirrupType = imageCbxDiaStirups.SelectedIndex;
			UpdateZoneControls();
		}

		void OnLongitudinalHookChanged(object sender, System.EventArgs e)
		{
			// A SelectedIndex of -1 occurs while the list is being cleared or refilled. Such
			// events are ignored so the stored hook is not overwritten with null.
			if (cmbBarsDiamLongitudi.SelectedIndex >= 0)
			{
				((ColumnReinforcementExtension)ThisExtension).GetExtensionData();
				if (currentSectionIndex != 3)
				{
					pDiametersOfStirrup = cmbBarsDiamLongitudi.GetSelectedRecord() as RebarHook;
				}
				else
				{
					pDNominal_stirrups = cmbBarsDiamLongitudi.GetSelectedRecord() as RebarHook;
				}
			}
		}

		void OnStirrupHookChanged(object sender, System.EventArgs e)
		{
			if (cmbBarsDiamStirups.SelectedIndex >= 0)
			{
				((ColumnReinforcementExtension)ThisExtension).GetExtensionData();
				if (currentSectionIndex != 3)
				{
					pDiaAnchor_stirrups = cmbBarsDiamStirups.GetSelectedRecord() as RebarHook;
				}
				else
				{
					pBarExposure_stirrups = cmbBarsDiamStirups.GetSelectedRecord() as RebarHook;
				}
			}
		}

		void OnBarSetChanged(object sender, EventArgs e)
		{
			if (cmbBarDiamFlatlegs.SelectedIndex >= 0)
			{
				// The bend combo is rebuilt for the new set, and pBarBend is passed so the
				// previous bar stays selected when the new set contains it.
				pBarSet = cmbBarDiamFlatlegs.GetSelectedRecord() as BarSet;
				FillBendCombo(cmbBarDiamFlatlegs, cmbBarBend, pBarBend, ItemBarDiameter);
			}
		}

		void OnBendChanged(object sender, EventArgs e)
		{
			if (cmbBarBend.SelectedIndex >= 0)
			{
				pBarBend = cmbBarBend.GetSelectedRecord() as RebarBend;
			}
		}

		double Get_SpacingOfRebars()
		{
			double vZoneLength = 0.0;
			if (pUnitManagerOfExt != null)
			{
				vZoneLength = pUnitManagerOfExt.GetDataBase(ItemZoneLength);
			}
			double vSectionDimensionHeight = 0.0;
			if (rdoTiesUpToBeam.Checked)
			{
				vSectionDimensionHeight = pControlDataModel.Geometry.Height - pControlDataModel.Geometry.H_beam;
			}
			else
			{
				vSectionDimensionHeight = pControlDataModel.Geometry.Height - pControlDataModel.Geometry.H_slab;
			}
			ColumnReinforcementExtension aExt = (ColumnReinforcementExtension)ThisExtension;
			if (aExt.GetReinfDetailsControl().GetPictureKind() == RoleKind.Language)
			{
				double aheight = aExt.GetReinfDetailsControl().ComputeSpacingHeight();
				if (aheight < vSectionDimensionHeight)
				{
					vSectionDimensionHeight = aheight;
				}
			}
			if (GetArrangementKind() == SortOrder.Ascending)
			{
				return vSectionDimensionHeight;
			}
			if (GetArrangementKind() == SortOrder.Descending)
			{
				return vSectionDimensionHeight - vZoneLength;
			}
			return vSectionDimensionHeight - (vZoneLength * 2.0);
		}

		void EnableUpToThBeamsChange(object sender, EventArgs e)
		{
		}

		void OnGroupBox2Enter(object sender, System.EventArgs e)
		{
		}

		void OnZoneLengthTextChanged(object sender, EventArgs e)
		{
		}

		void OnStirrupDiameterIndexChanged(object sender, EventArgs e)
		{
			// Applies only to list mode after loading. The cover is taken from TopBarSet at the
			// same position as the selected combo item.
			if (isInitializeOk && !rexComboBox1.TextBoxMode && rexComboBox1.SelectedIndex >= 0)
			{
				pActualKK1 = pControlDataModel.TopBarSet.GetArea(rexComboBox1.SelectedIndex);
			}
		}

		/// <summary>
		/// Values of 0.0001 or less keep the previous cover. Larger values replace it with an
		/// unnamed CoverDistance. In both cases the bounds are rebuilt, because the cover enters
		/// every maximum.
		/// </summary>
		void OnStirrupDiameterTextChanged(object sender, EventArgs e)
		{
			if (isInitializeOk)
			{
				double cNominal;
				if (isSpiralRC == true)
				{
					cNominal = ThisExtension.DFM.GetDataBase((IUnitObject)rexComboBox1.EditBox);

					if (cNominal > 0.0001)
					{
						pActualKK1 = new CoverDistance("", ThisExtension.DFM.GetDataBase((IUnitObject)rexComboBox1.EditBox));
					}
				}
				else
				{
					cNominal = ThisExtension.DFM.GetDataBase((IUnitObject)rexComboBox1);

					if (cNominal > 0.0001)
					{
						pActualKK1 = new CoverDistance("", ThisExtension.DFM.GetDataBase((IUnitObject)rexComboBox1));
					}
				}
				GetControlBoundaries();
			}

		}

		/// <summary>
		/// Both radio buttons switch the tie height between column minus beam and column minus
		/// slab, so either change recomputes the middle length.
		/// </summary>
		void rdoTiesUpToSlabChanged(object sender, EventArgs e)
		{
			pUnitManagerOfExt.SetDataBase(ItemMiddleLength, Get_SpacingOfRebars());
		}

		void rdoTiesUpToBeamChanged(object sender, EventArgs e)
		{
			pUnitManagerOfExt.SetDataBase(ItemMiddleLength, Get_SpacingOfRebars());
		}

		/// <summary>
		/// Enabling re-runs InitializeFromSettings, reloading everything from the data model.
		/// Disabling sets only the panel's direct children; the controls inside the group boxes
		/// follow their parent's Enabled state.
		/// </summary>
		public void SetControlsEnabled(bool a)
		{
			if (a)
			{
				foreach (Control ctr in this.Controls)
				{
					ctr.Enabled = true;
				}
				InitializeFromSettings();
			}
			else
			{
				foreach (Control ctr in this.Controls)
				{
					ctr.Enabled = false;
					if (!(ctr is GroupBox))
					{
						ctr.BackColor = SystemColors.Window;
					}
				}
			}
		}
		#region Disposing
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Only designer components are disposed here. The bitmaps assigned at run time are not
			// tracked in components.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion

		/// <summary>
		/// Designer layout. Resource keys and Name values use designer names such as "comboBox3"
		/// rather than the field names, and the handlers wired here fire whenever code changes a
		/// selection, not only on user input.
		/// </summary>
		void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StirrupPanel));
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.label12 = new System.Windows.Forms.Label();
			this.cmbBarsDiamStirups = new BindableComboBox();
			this.txtDiaAnchorSlab = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.rexComboBox1 = new Autodesk.REX.Controls.REXComboBox();
			this.txtBarDiameter = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.label8 = new System.Windows.Forms.Label();
			this.lblRnfBarCover = new System.Windows.Forms.Label();
			this.lblDiaTiesFlatlegs = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.imageCbxDimSection = new ImageComboBox();
			this.label1 = new System.Windows.Forms.Label();
			this.cmbBarBend = new BindableComboBox();
			this.cmbBarsDiamLongitudi = new BindableComboBox();
			this.cmbBarDiamFlatlegs = new BindableComboBox();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.rdoTiesUpToBeam = new System.Windows.Forms.RadioButton();
			this.rdoTiesUpToSlab = new System.Windows.Forms.RadioButton();
			this.chkRnfUpToBeam = new System.Windows.Forms.CheckBox();
			this.chkSpiral = new System.Windows.Forms.CheckBox();
			this.txtComplemLongiRnf = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.txtDiaAnchor = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.txtRnfConcreteCover = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.txtNumCompleTwx = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.label28 = new System.Windows.Forms.Label();
			this.label27 = new System.Windows.Forms.Label();
			this.label26 = new System.Windows.Forms.Label();
			this.lblSpacingBeamLevelChange = new System.Windows.Forms.Label();
			this.label24 = new System.Windows.Forms.Label();
			this.label23 = new System.Windows.Forms.Label();
			this.label22 = new System.Windows.Forms.Label();
			this.label21 = new System.Windows.Forms.Label();
			this.label20 = new System.Windows.Forms.Label();
			this.label11 = new System.Windows.Forms.Label();
			this.label10 = new System.Windows.Forms.Label();
			this.label9 = new System.Windows.Forms.Label();
			this.imageCbxDiaStirups = new ImageComboBox();
			this.label2 = new System.Windows.Forms.Label();
			this.ImageBox1 = new Autodesk.REX.Controls.REXPictureBox();
			this.imageListStirupDims = new System.Windows.Forms.ImageList(this.components);
			this.imageListAny = new System.Windows.Forms.ImageList(this.components);
			this.groupBox1.SuspendLayout();
			this.groupBox2.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.ImageBox1)).BeginInit();
			this.SuspendLayout();
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.label12);
			this.groupBox1.Controls.Add(this.cmbBarsDiamStirups);
			this.groupBox1.Controls.Add(this.txtDiaAnchorSlab);
			this.groupBox1.Controls.Add(this.rexComboBox1);
			this.groupBox1.Controls.Add(this.txtBarDiameter);
			this.groupBox1.Controls.Add(this.label8);
			this.groupBox1.Controls.Add(this.lblRnfBarCover);
			this.groupBox1.Controls.Add(this.lblDiaTiesFlatlegs);
			this.groupBox1.Controls.Add(this.label5);
			this.groupBox1.Controls.Add(this.label4);
			this.groupBox1.Controls.Add(this.label3);
			this.groupBox1.Controls.Add(this.imageCbxDimSection);
			this.groupBox1.Controls.Add(this.label1);
			this.groupBox1.Controls.Add(this.cmbBarBend);
			this.groupBox1.Controls.Add(this.cmbBarsDiamLongitudi);
			this.groupBox1.Controls.Add(this.cmbBarDiamFlatlegs);
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// label12
			// 
			resources.ApplyResources(this.label12, "label12");
			this.label12.Name = "label12";
			// 
			// comboBox3
			// 
			this.cmbBarsDiamStirups.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbBarsDiamStirups.FormattingEnabled = true;
			resources.ApplyResources(this.cmbBarsDiamStirups, "comboBox3");
			this.cmbBarsDiamStirups.Name = "comboBox3";
			this.cmbBarsDiamStirups.SelectedIndexChanged += new System.EventHandler(this.OnStirrupHookChanged);
			// 
			// editBox3
			// 
			this.txtDiaAnchorSlab.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.txtDiaAnchorSlab.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.txtDiaAnchorSlab.CorrectValue = "";
			this.txtDiaAnchorSlab.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NoClipCheck;
			this.txtDiaAnchorSlab.Epsilon = 0D;
			this.txtDiaAnchorSlab.InvalidCharacters = "";
			resources.ApplyResources(this.txtDiaAnchorSlab, "editBox3");
			this.txtDiaAnchorSlab.Name = "editBox3";
			this.txtDiaAnchorSlab.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.AutoSetBack;
			this.txtDiaAnchorSlab.RangeMax = 0D;
			this.txtDiaAnchorSlab.RangeMin = 0D;
			this.txtDiaAnchorSlab.RememberCorrect = true;
			this.txtDiaAnchorSlab.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.txtDiaAnchorSlab.RoundingIncrement = 0.01D;
			this.txtDiaAnchorSlab.Separator = ".";
			this.txtDiaAnchorSlab.Tag = "UC_SectionDim";
			// 
			// editBox2
			// 
			this.rexComboBox1.BackColor = System.Drawing.Color.LightCoral;
			this.rexComboBox1.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.rexComboBox1.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.rexComboBox1.Complex = false;
			this.rexComboBox1.ComplexSeparator = ",";
			this.rexComboBox1.ComplexSpaceSeparator = false;
			this.rexComboBox1.ComplexUnitOnEnd = false;
			this.rexComboBox1.CorrectValue = "";
			this.rexComboBox1.DataType = Autodesk.REX.Controls.Common.EControlType.NoClipCheck;
			this.rexComboBox1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.rexComboBox1.DropDownWidthLimit = 400;
			this.rexComboBox1.Epsilon = 0D;
			this.rexComboBox1.InvalidCharacters = "";
			resources.ApplyResources(this.rexComboBox1, "editBox2");
			this.rexComboBox1.MaxTokens = 0;
			this.rexComboBox1.MinTokens = 0;
			this.rexComboBox1.Name = "editBox2";
			this.rexComboBox1.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.HandleByCommand;
			this.rexComboBox1.OriginalTextOnEnter = false;
			this.rexComboBox1.RangeMax = 0D;
			this.rexComboBox1.RangeMin = 0D;
			this.rexComboBox1.RememberCorrect = true;
			this.rexComboBox1.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.None;
			this.rexComboBox1.RoundingIncrement = 0.01D;
			this.rexComboBox1.Separator = ".";
			this.rexComboBox1.Tag = "UC_SectionDim";
			this.rexComboBox1.TextBoxMode = false;
			this.rexComboBox1.SelectedIndexChanged += new System.EventHandler(this.OnStirrupDiameterIndexChanged);
			this.rexComboBox1.TextChanged += new System.EventHandler(this.OnStirrupDiameterTextChanged);
			// 
			// editBox1
			// 
			this.txtBarDiameter.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.txtBarDiameter.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.txtBarDiameter.CorrectValue = "";
			this.txtBarDiameter.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NoClipCheck;
			this.txtBarDiameter.Epsilon = 0D;
			this.txtBarDiameter.InvalidCharacters = "";
			resources.ApplyResources(this.txtBarDiameter, "editBox1");
			this.txtBarDiameter.Name = "editBox1";
			this.txtBarDiameter.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.HandleByCommand;
			this.txtBarDiameter.RangeMax = 0D;
			this.txtBarDiameter.RangeMin = 0D;
			this.txtBarDiameter.RememberCorrect = false;
			this.txtBarDiameter.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.txtBarDiameter.RoundingIncrement = 0.01D;
			this.txtBarDiameter.Separator = ".";
			this.txtBarDiameter.Tag = "UC_SectionDiam";
			// 
			// label8
			// 
			resources.ApplyResources(this.label8, "label8");
			this.label8.Name = "label8";
			// 
			// label7
			// 
			resources.ApplyResources(this.lblRnfBarCover, "label7");
			this.lblRnfBarCover.Name = "label7";
			// 
			// label6
			// 
			resources.ApplyResources(this.lblDiaTiesFlatlegs, "label6");
			this.lblDiaTiesFlatlegs.Name = "label6";
			// 
			// label5
			// 
			resources.ApplyResources(this.label5, "label5");
			this.label5.Name = "label5";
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
			this.imageCbxDimSection.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.imageCbxDimSection.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.imageCbxDimSection.FormattingEnabled = true;
			resources.ApplyResources(this.imageCbxDimSection, "comboBoxImage1");
			this.imageCbxDimSection.Name = "comboBoxImage1";
			this.imageCbxDimSection.SelectedIndexChanged += new System.EventHandler(this.CheckedChangeImageDiamInfo);
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// comboBox4
			// 
			this.cmbBarBend.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbBarBend.FormattingEnabled = true;
			resources.ApplyResources(this.cmbBarBend, "comboBox4");
			this.cmbBarBend.Name = "comboBox4";
			this.cmbBarBend.SelectedIndexChanged += new System.EventHandler(this.OnBendChanged);
			// 
			// comboBox1
			// 
			this.cmbBarsDiamLongitudi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbBarsDiamLongitudi.FormattingEnabled = true;
			resources.ApplyResources(this.cmbBarsDiamLongitudi, "comboBox1");
			this.cmbBarsDiamLongitudi.Name = "comboBox1";
			this.cmbBarsDiamLongitudi.SelectedIndexChanged += new System.EventHandler(this.OnLongitudinalHookChanged);
			// 
			// comboBox2
			// 
			this.cmbBarDiamFlatlegs.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cmbBarDiamFlatlegs.FormattingEnabled = true;
			resources.ApplyResources(this.cmbBarDiamFlatlegs, "comboBox2");
			this.cmbBarDiamFlatlegs.Name = "comboBox2";
			this.cmbBarDiamFlatlegs.SelectedIndexChanged += new System.EventHandler(this.OnBarSetChanged);
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.rdoTiesUpToBeam);
			this.groupBox2.Controls.Add(this.rdoTiesUpToSlab);
			this.groupBox2.Controls.Add(this.chkRnfUpToBeam);
			this.groupBox2.Controls.Add(this.chkSpiral);
			this.groupBox2.Controls.Add(this.txtComplemLongiRnf);
			this.groupBox2.Controls.Add(this.txtDiaAnchor);
			this.groupBox2.Controls.Add(this.txtRnfConcreteCover);
			this.groupBox2.Controls.Add(this.txtNumCompleTwx);
			this.groupBox2.Controls.Add(this.label28);
			this.groupBox2.Controls.Add(this.label27);
			this.groupBox2.Controls.Add(this.label26);
			this.groupBox2.Controls.Add(this.lblSpacingBeamLevelChange);
			this.groupBox2.Controls.Add(this.label24);
			this.groupBox2.Controls.Add(this.label23);
			this.groupBox2.Controls.Add(this.label22);
			this.groupBox2.Controls.Add(this.label21);
			this.groupBox2.Controls.Add(this.label20);
			this.groupBox2.Controls.Add(this.label11);
			this.groupBox2.Controls.Add(this.label10);
			this.groupBox2.Controls.Add(this.label9);
			this.groupBox2.Controls.Add(this.imageCbxDiaStirups);
			this.groupBox2.Controls.Add(this.label2);
			resources.ApplyResources(this.groupBox2, "groupBox2");
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.TabStop = false;
			this.groupBox2.Enter += new System.EventHandler(this.OnGroupBox2Enter);
			// 
			// rdoTiesUpToBeam
			// 
			resources.ApplyResources(this.rdoTiesUpToBeam, "rdoTiesUpToBeam");
			this.rdoTiesUpToBeam.BackColor = System.Drawing.Color.Transparent;
			this.rdoTiesUpToBeam.Name = "rdoTiesUpToBeam";
			this.rdoTiesUpToBeam.TabStop = true;
			this.rdoTiesUpToBeam.UseVisualStyleBackColor = false;
			this.rdoTiesUpToBeam.CheckedChanged += new System.EventHandler(this.rdoTiesUpToBeamChanged);
			// 
			// rdoTiesUpToSlab
			// 
			resources.ApplyResources(this.rdoTiesUpToSlab, "rdoTiesUpToSlab");
			this.rdoTiesUpToSlab.BackColor = System.Drawing.Color.Transparent;
			this.rdoTiesUpToSlab.Name = "rdoTiesUpToSlab";
			this.rdoTiesUpToSlab.TabStop = true;
			this.rdoTiesUpToSlab.UseVisualStyleBackColor = false;
			this.rdoTiesUpToSlab.CheckedChanged += new System.EventHandler(this.rdoTiesUpToSlabChanged);
			// 
			// chkRnfUpToBeam
			// 
			resources.ApplyResources(this.chkRnfUpToBeam, "chkRnfUpToBeam");
			this.chkRnfUpToBeam.Name = "chkRnfUpToBeam";
			this.chkRnfUpToBeam.UseVisualStyleBackColor = true;
			this.chkRnfUpToBeam.CheckedChanged += new System.EventHandler(this.EnableUpToThBeamsChange);
			// 
			// chkSpiral
			// 
			resources.ApplyResources(this.chkSpiral, "chkSpiral");
			this.chkSpiral.Name = "chkSpiral";
			this.chkSpiral.UseVisualStyleBackColor = true;
			// 
			// editBox7
			// 
			this.txtComplemLongiRnf.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.txtComplemLongiRnf.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.txtComplemLongiRnf.CorrectValue = "";
			this.txtComplemLongiRnf.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NoClipCheck;
			this.txtComplemLongiRnf.Epsilon = 0D;
			this.txtComplemLongiRnf.InvalidCharacters = "";
			resources.ApplyResources(this.txtComplemLongiRnf, "editBox7");
			this.txtComplemLongiRnf.Name = "editBox7";
			this.txtComplemLongiRnf.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.AutoSetBack;
			this.txtComplemLongiRnf.RangeMax = 0D;
			this.txtComplemLongiRnf.RangeMin = 0D;
			this.txtComplemLongiRnf.RememberCorrect = true;
			this.txtComplemLongiRnf.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.txtComplemLongiRnf.RoundingIncrement = 0.01D;
			this.txtComplemLongiRnf.Separator = ".";
			this.txtComplemLongiRnf.Tag = "UC_StructureDim";
			this.txtComplemLongiRnf.TextChanged += new System.EventHandler(this.OnZoneLengthTextChanged);
			// 
			// editBox6
			// 
			this.txtDiaAnchor.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.txtDiaAnchor.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.txtDiaAnchor.CorrectValue = "";
			this.txtDiaAnchor.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NoClipCheck;
			this.txtDiaAnchor.Epsilon = 0D;
			this.txtDiaAnchor.InvalidCharacters = "";
			resources.ApplyResources(this.txtDiaAnchor, "editBox6");
			this.txtDiaAnchor.Name = "editBox6";
			this.txtDiaAnchor.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.AutoSetBack;
			this.txtDiaAnchor.RangeMax = 0D;
			this.txtDiaAnchor.RangeMin = 0D;
			this.txtDiaAnchor.RememberCorrect = true;
			this.txtDiaAnchor.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.txtDiaAnchor.RoundingIncrement = 0.01D;
			this.txtDiaAnchor.Separator = ".";
			this.txtDiaAnchor.Tag = "UC_SectionDim";
			// 
			// editBox5
			// 
			this.txtRnfConcreteCover.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.txtRnfConcreteCover.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.txtRnfConcreteCover.CorrectValue = "";
			this.txtRnfConcreteCover.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NoClipCheck;
			resources.ApplyResources(this.txtRnfConcreteCover, "editBox5");
			this.txtRnfConcreteCover.Epsilon = 0D;
			this.txtRnfConcreteCover.InvalidCharacters = "";
			this.txtRnfConcreteCover.Name = "editBox5";
			this.txtRnfConcreteCover.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.HandleByCommand;
			this.txtRnfConcreteCover.RangeMax = 0D;
			this.txtRnfConcreteCover.RangeMin = 0D;
			this.txtRnfConcreteCover.RememberCorrect = true;
			this.txtRnfConcreteCover.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.txtRnfConcreteCover.RoundingIncrement = 0.01D;
			this.txtRnfConcreteCover.Separator = ".";
			this.txtRnfConcreteCover.Tag = "UC_StructureDim";
			// 
			// editBox4
			// 
			this.txtNumCompleTwx.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.txtNumCompleTwx.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.txtNumCompleTwx.CorrectValue = "";
			this.txtNumCompleTwx.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NoClipCheck;
			this.txtNumCompleTwx.Epsilon = 0D;
			this.txtNumCompleTwx.InvalidCharacters = "";
			resources.ApplyResources(this.txtNumCompleTwx, "editBox4");
			this.txtNumCompleTwx.Name = "editBox4";
			this.txtNumCompleTwx.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.HandleByCommand;
			this.txtNumCompleTwx.RangeMax = 0D;
			this.txtNumCompleTwx.RangeMin = 0D;
			this.txtNumCompleTwx.RememberCorrect = true;
			this.txtNumCompleTwx.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.None;
			this.txtNumCompleTwx.RoundingIncrement = 0.01D;
			this.txtNumCompleTwx.Separator = ".";
			this.txtNumCompleTwx.Tag = "UC_SectionDim";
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
			// label26
			// 
			resources.ApplyResources(this.label26, "label26");
			this.label26.Name = "label26";
			// 
			// label25
			// 
			resources.ApplyResources(this.lblSpacingBeamLevelChange, "label25");
			this.lblSpacingBeamLevelChange.Name = "label25";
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
			// comboBoxImage2
			// 
			this.imageCbxDiaStirups.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.imageCbxDiaStirups.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.imageCbxDiaStirups.FormattingEnabled = true;
			resources.ApplyResources(this.imageCbxDiaStirups, "comboBoxImage2");
			this.imageCbxDiaStirups.Name = "comboBoxImage2";
			this.imageCbxDiaStirups.SelectedIndexChanged += new System.EventHandler(this.CheckedChangeStirrupDiamInfo);
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// pictureBox1
			// 
			this.ImageBox1.BackColor = System.Drawing.Color.White;
			resources.ApplyResources(this.ImageBox1, "pictureBox1");
			this.ImageBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.ImageBox1.Name = "pictureBox1";
			this.ImageBox1.TabStop = false;
			// 
			// imageList1
			// 
			this.imageListStirupDims.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
			resources.ApplyResources(this.imageListStirupDims, "imageList1");
			this.imageListStirupDims.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// imageList2
			// 
			this.imageListAny.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
			resources.ApplyResources(this.imageListAny, "imageList2");
			this.imageListAny.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// $this
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.ImageBox1);
			this.Controls.Add(this.groupBox2);
			this.Controls.Add(this.groupBox1);
			this.Name = "UserControlStirrup";
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.ImageBox1)).EndInit();
			this.ResumeLayout(false);

		}
	}
}
