/*
 * A WinForms settings panel for beam stirrups. LoadStirrupData reads BeamDesignData.Concrete into
 * combo boxes and edit boxes, the SelectedIndexChanged handlers copy each choice into private
 * fields, and StoreStirrupData writes those fields back. LoadStirrupData must run first, because
 * it sets designData and binder; until then StoreStirrupData does nothing. The spacing control
 * acts as a plain edit box or as a unit combo, depending on the product type. Edits also reach
 * sibling controls of the extension (support control, add control, layout host), and redraws wait
 * until isLoaded is set at the end of loading.
 */
using BarComboControls;
using BarItems;
using BeamParameters;
using CoverTypes;
using DesignModes;
using RebarHooks;
using RebarMaterials;
using ExtensionLaunching;
namespace Stirrup
{
	using System;
	using System.Collections.ObjectModel;
	using System.Drawing;
	using System.Windows.Forms;

	using Autodesk.REX.Common;
	using Autodesk.REX.Controls;
	using Autodesk.REX.Controls.CREXEditbox;

	using BeamDesign;
	using BeamReinforcement;
	using ReinforcedBeamBars;
	using REX.Common.Engine.Controls;
	using ImageComboControls;
	using REX.DReinfBeam.Resources.Images;

	internal class StirrupSettingsControl : REX.Common.REXExtensionControl
	{
		/// <summary>
		/// Copied from material.SpanNumber on load and written back unchanged on store.
		/// </summary>
		private int spanNumber;
		/// <summary>
		/// Set when a typed spacing above 0.0001 is accepted; edMainStirCover_Leave reads it and
		/// then resets it.
		/// </summary>
		private bool coverChanged;
		/// <summary>
		/// True for ID_ICE from the constructor, and set true for other products when the design
		/// data is locked; FillLists uses it to enable comboBox4, comboBox7 and comboBox10.
		/// </summary>
		private bool materialsEditable;
		/// <summary>
		/// True for ID_ICE and ID_RELEASE, where edMainStirCover is used as a plain edit box
		/// instead of a list of joints.
		/// </summary>
		private bool coverTextMode;
		private bool isLoaded;
		/// <summary>
		/// Index 0..3 chosen in comboBoxImage1; drives the pictures, the hook pair shown and
		/// GetArrangement.
		/// </summary>
		private int stirrupType;
		/// <summary>
		/// comboBox1 and comboBox3 are shared: they edit topHook/sideHook when stirrupType is not
		/// 3, and bottomHook/bottomSideHook when it is 3.
		/// </summary>
		private HookItem topHook;
		private HookItem sideHook;
		private HookItem bottomHook;
		private HookItem bottomSideHook;
		/// <summary>
		/// Bar and material pairs: span (comboBox2/comboBox4), middle (comboBox5/comboBox7) and end
		/// (comboBox8/comboBox10).
		/// </summary>
		private BarItem spanBar;
		private MaterialItem spanMaterial;
		private BarItem middleBar;
		private MaterialItem middleMaterial;
		private BarItem endBar;
		private MaterialItem endMaterial;
		private HookItem topBarHook;
		/// <summary>
		/// Current middle spacing; in text mode this is a CoverTypeInfo with an empty name that
		/// wraps the typed value.
		/// </summary>
		private CoverTypeInfo coverType;
		private BeamDesignData designData;
		/// <summary>
		/// Rebuilt on each LoadStirrupData with six slots, 0..5, bound to edit boxes.
		/// </summary>
		private ParameterBinder binder;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.GroupBox groupBox1;
		private ImageComboBox comboBoxImage1;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.Label label1;
		private BarComboBox comboBox4;
		private BarComboBox comboBox1;
		private BarComboBox comboBox2;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.CheckBox checkBox1;
		private BarComboBox comboBox10;
		private BarComboBox comboBox8;
		private BarComboBox comboBox7;
		private BarComboBox comboBox5;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label22;
		private System.Windows.Forms.Label label21;
		private System.Windows.Forms.Label label20;
		private System.Windows.Forms.Label label19;
		private System.Windows.Forms.Label label18;
		private Autodesk.REX.Controls.REXPictureBox pictureBox1;
		private System.Windows.Forms.ImageList imageList1;
		private System.Windows.Forms.ImageList imageList2;
		private Autodesk.REX.Controls.REXPictureBox pictureBox2;
		private System.Windows.Forms.Label label24;
		private BarComboBox comboBox11;
		private Autodesk.REX.Controls.REXComboBox edMainStirCover;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edMainStirA;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edMainStirDiam;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edAddStirDiam;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edAddBarDiam;
		private System.Windows.Forms.GroupBox grpAntiShrinkDistr;
		private System.Windows.Forms.CheckBox chkDifAddStirDistr;
		private Autodesk.REX.Controls.CREXEditbox.EditBox edAddStirSa;
		private System.Windows.Forms.Label label9;
		private BarComboBox comboBox3;
		private REX.Common.Engine.Controls.REXIndexLabel rexIndexLabel1;
		public StirrupSettingsControl(REX.Common.REXExtension Ext) : base(Ext)
		{
			// Computed before InitializeComponent so the flag is ready before any control exists;
			// LoadStirrupData may widen it later.
			materialsEditable = (ThisExtension.Context.Product.Type == REXInterfaceType.ID_ICE);
			InitializeComponent();
			// Runs after InitializeComponent, because the inner EditBox of the combo only exists
			// once the designer code has run.
			edMainStirCover.EditBox.TextAlign = HorizontalAlignment.Right;
		}
		public void ShowSettingsDialog()
		{
			ExtensionLauncher.ApplyLabels((BeamReinforcementExtension) ThisExtension, this);
		}
		public void LoadStirrupData()
		{
			BeamReinforcementExtension extension = (BeamReinforcementExtension) ThisExtension;
			designData = extension.GetBeamData();
			// Outside ID_ICE, locked design data makes the material combos editable; nothing here
			// sets the flag back to false.
			if ((ThisExtension.Context.Product.Type != REXInterfaceType.ID_ICE) && designData.GetLocked())
			{
				materialsEditable = true;
			}
			// Six slots, matching the Bind calls 0..5 below.
			binder = new ParameterBinder(extension, 6, extension.ThisApplication.Context2.Product.Type);
			BeamDesignData.ConcreteMaterial material = designData.Concrete;
			spanNumber = material.SpanNumber;
			// In text mode the unit conversion and the min/max range are attached to the inner
			// EditBox, and the control is made narrower (0x55 wide instead of 0x7f); otherwise
			// they are attached to the combo itself.
			if ((extension.ThisApplication.Context2.Product.Type == REXInterfaceType.ID_ICE) || (extension.ThisApplication.Context2.Product.Type == REXInterfaceType.ID_RELEASE))
			{
				coverTextMode = true;
				edMainStirCover.TextBoxMode = true;
				edMainStirCover.Size = new Size(0x55, 0x15);
				// Gives the inner edit box the combo's tab position so keyboard order is kept.
				edMainStirCover.EditBox.TabIndex = edMainStirCover.TabIndex;
				ThisExtension.DFM.AddUnitObject(edMainStirCover.EditBox, REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
				ThisExtension.DFM.SetBaseMaxValue(edMainStirCover.EditBox, true, material.GetMaxMiddleSpacing());
				ThisExtension.DFM.SetBaseMinValue(edMainStirCover.EditBox, true, material.GetMinMiddleSpacing());
			}
			else
			{
				edMainStirCover.TextBoxMode = false;
				edMainStirCover.Size = new Size(0x7f, 0x15);
				ThisExtension.DFM.AddUnitObject(edMainStirCover, REX.Common.REXUnits.EnumUnits.Dimensions_SectionDim, 1);
				ThisExtension.DFM.SetBaseMaxValue(edMainStirCover, true, material.GetMaxMiddleSpacing());
				ThisExtension.DFM.SetBaseMinValue(edMainStirCover, true, material.GetMinMiddleSpacing());
			}
			// A throwaway edit box fills slot 0, so slots 1..5 line up with the visible boxes used
			// elsewhere by index.
			EditBox edbox = new EditBox();
			edbox.Name = "tmp1";
			binder.Bind(0, edbox);
			binder.Bind(1, edMainStirA);
			binder.Bind(2, edMainStirDiam);
			binder.Bind(3, edAddBarDiam);
			binder.Bind(4, edAddStirDiam);
			binder.Bind(5, edAddStirSa);
			// Slot 1 (edMainStirA) is limited to the end spacing range, while the cover control
			// uses the middle spacing range.
			binder.SetMaxValue(1, true, material.GetMaxEndSpacing());
			binder.SetMinValue(1, true, material.GetMinEndSpacing());
			if (coverTextMode)
			{
				ThisExtension.DFM.SetDataBase(edMainStirCover.EditBox, material.MiddleSpacing);
			}
			else if (!designData.FillUnitComboBox(edMainStirCover, designData.Results.GetJoints(), material.LinkSet))
			{
				ThisExtension.DFM.SetDataBase(edMainStirCover, material.MiddleSpacing);
			}
			binder.SetValue(1, material.EndSpacing);
			binder.SetValue(5, material.LinkSpacing);
			// FillLists clears and refills the combos, so it must run before any SelectItem call
			// below. FillHookComboBoxes selects using whatever hook fields hold at this point, and
			// those fields are reloaded from material right after.
			FillLists();
			FillHookComboBoxes();
			topHook = material.TopGroup;
			sideHook = material.SideGroup;
			bottomHook = material.BottomGroup;
			bottomSideHook = material.BottomSideGroup;
			spanBar = material.SpanBarSet;
			spanMaterial = material.SpanStirrups;
			middleBar = material.MiddleBarSet;
			middleMaterial = material.MiddleStirrups;
			endBar = material.EndBarSet;
			endMaterial = material.EndStirrups;
			topBarHook = material.TopBarGroup;
			// In text mode the spacing is rebuilt from the value just put into the box, not from
			// LinkSet.
			if (coverTextMode)
			{
				coverType = new CoverTypeInfo("", ThisExtension.DFM.GetDataBase(edMainStirCover.EditBox));
			}
			else
			{
				coverType = material.LinkSet;
			}
			// Each SelectItem can fire the matching SelectedIndexChanged handler, which updates
			// the field and refills the material combo through FillMaterials; empty lists are
			// skipped.
			if (comboBox2.Items.Count > 0)
			{
				comboBox2.SelectItem(spanBar);
			}
			if (comboBox5.Items.Count > 0)
			{
				comboBox5.SelectItem(middleBar);
			}
			if (comboBox8.Items.Count > 0)
			{
				comboBox8.SelectItem(endBar);
			}
			if (comboBox11.Items.Count > 0)
			{
				comboBox11.SelectItem(topBarHook);
			}
			// BarOption is accepted only within 0..Count-1 (0..3 with the four image items);
			// otherwise stirrupType keeps its previous value, which is 0 on first load.
			if ((material.BarOption < comboBoxImage1.Items.Count) && (material.BarOption >= 0))
			{
				stirrupType = material.BarOption;
			}
			if (comboBoxImage1.Items.Count > 0)
			{
				// Changing SelectedIndex runs comboBoxImage1_SelectedIndexChanged and so
				// UpdateStirrupType; with isLoaded still false there, no redraw happens.
				comboBoxImage1.SelectedIndex = stirrupType;
			}
			// Forcing true first means a stored false always produces a CheckedChanged event, so
			// UpdateAdditionalStirrups greys out the additional stirrup controls even if the box
			// was already unchecked.
			checkBox1.Checked = true;
			checkBox1.Checked = material.IsLocked;
			chkDifAddStirDistr.Checked = material.HasSecondLayer;
			binder.ValueChanged += new ParameterBinder.CellValueChangedHandler(binder_ValueChanged);
			binder.Edited += new ParameterBinder.CellEditedHandler(binder_Edited);
			// Set last, so the handlers fired during loading skip RebuildDrawing and the other
			// refreshes gated on it.
			isLoaded = true;
		}
		public void StoreStirrupData()
		{
			// Guards against being called before LoadStirrupData has set designData and binder.
			if ((designData != null) && (binder != null))
			{
				BeamDesignData.ConcreteMaterial material = designData.Concrete;
				material.SpanNumber = spanNumber;
				// Index getters store each choice as a position in the designData.Results lists,
				// next to the object itself and, further down, its key.
				material.TopGroupIndex = GetTopHookIndex();
				material.BottomGroupIndex = GetBottomHookIndex();
				material.SpanBarIndex = GetSpanBarIndex();
				material.SideGroupIndex = GetSideHookIndex();
				material.BottomSideIndex = GetBottomSideHookIndex();
				material.SpanBarStyle = GetSpanBarStyle();
				material.MiddleBarIndex = GetMiddleBarIndex();
				material.MiddleBarStyle = GetMiddleBarStyle();
				material.EndBarIndex = GetEndBarIndex();
				material.EndBarStyle = GetEndBarStyle();
				material.TopBarIndex = GetTopBarHookIndex();
				material.BarOption = stirrupType;
				material.LayoutKind = GetArrangement();
				material.TopGroup = topHook;
				material.SideGroup = sideHook;
				material.BottomGroup = bottomHook;
				material.BottomSideGroup = bottomSideHook;
				material.TopBarGroup = topBarHook;
				material.SpanBarSet = spanBar;
				material.MiddleBarSet = middleBar;
				material.EndBarSet = endBar;
				material.SpanStirrups = spanMaterial;
				material.MiddleStirrups = middleMaterial;
				material.EndStirrups = endMaterial;
				material.IsLocked = checkBox1.Checked;
				// Slot 1 is edMainStirA.
				material.EndSpacing = binder.GetValue(1);
				// Middle spacing comes from the edit box in text mode, else from coverType; if
				// coverType is null in combo mode, the stored value stays unchanged.
				if (coverTextMode)
				{
					material.MiddleSpacing = ThisExtension.DFM.GetDataBase(edMainStirCover.EditBox);
				}
				else if (coverType != null)
				{
					material.MiddleSpacing = coverType.Value;
				}
				material.LinkSet = coverType;
				material.LinkIndex = GetCoverTypeIndex();
				// LinkKey is written only in combo mode, where coverType is a real joint from the
				// results rather than a wrapped typed value.
				if (!coverTextMode && (coverType != null))
				{
					material.LinkKey = coverType.GetKey();
				}
				if (topHook != null)
				{
					material.TopGroupKey = topHook.GetKey();
				}
				if (sideHook != null)
				{
					material.SideGroupKey = sideHook.GetKey();
				}
				if (bottomHook != null)
				{
					material.BottomGroupKey = bottomHook.GetKey();
				}
				if (bottomSideHook != null)
				{
					material.BottomSideKey = bottomSideHook.GetKey();
				}
				if (topBarHook != null)
				{
					material.TopBarKey = topBarHook.GetKey();
				}
				if (spanBar != null)
				{
					material.SpanBarKey = spanBar.GetKey();
				}
				if (middleBar != null)
				{
					material.MiddleBarKey = middleBar.GetKey();
				}
				if (endBar != null)
				{
					material.EndBarKey = endBar.GetKey();
				}
				// Only the grade name of each chosen material is stored as its spec.
				if (spanMaterial != null)
				{
					material.SpanBarSpec = spanMaterial.GetGrade().GetName();
				}
				if (middleMaterial != null)
				{
					material.MiddleBarSpec = middleMaterial.GetGrade().GetName();
				}
				if (endMaterial != null)
				{
					material.EndBarSpec = endMaterial.GetGrade().GetName();
				}
				material.HasSecondLayer = chkDifAddStirDistr.Checked;
				// Read from the edit box directly, though the same box is bound to slot 5.
				material.LinkSpacing = binder.GetEditValue(edAddStirSa);
			}
		}
		/// <summary>
		/// Enabling turns every direct child back on and then reloads all values through
		/// LoadStirrupData. Disabling only touches direct children, and in WinForms a disabled
		/// group box also disables what it contains.
		/// </summary>
		public void SetControlsEnabled(bool enabled)
		{
			if (enabled)
			{
				foreach (Control control in this.Controls)
				{
					control.Enabled = true;
				}
				LoadStirrupData();
			}
			else
			{
				foreach (Control control in this.Controls)
				{
					control.Enabled = false;
					if (!(control is GroupBox))
					{
						control.BackColor = SystemColors.Window;
					}
				}
			}
		}
		/// <summary>
		/// Position of the chosen material within the span bar's own material list.
		/// </summary>
		private int GetSpanBarStyle()
		{
			return spanBar.IndexOfMaterial(spanMaterial);
		}
		private int GetMiddleBarStyle()
		{
			return middleBar.IndexOfMaterial(middleMaterial);
		}
		private int GetEndBarStyle()
		{
			return endBar.IndexOfMaterial(endMaterial);
		}
		/// <summary>
		/// Hook indexes are looked up in the results' connection list, bar indexes in the section
		/// list, and the cover index in the joint list.
		/// </summary>
		private int GetTopHookIndex()
		{
			return designData.Results.IndexOfConnection(topHook);
		}
		private int GetBottomHookIndex()
		{
			return designData.Results.IndexOfConnection(bottomHook);
		}
		private int GetSideHookIndex()
		{
			return designData.Results.IndexOfConnection(sideHook);
		}
		private int GetBottomSideHookIndex()
		{
			return designData.Results.IndexOfConnection(bottomSideHook);
		}
		private int GetTopBarHookIndex()
		{
			return designData.Results.IndexOfConnection(topBarHook);
		}
		private int GetSpanBarIndex()
		{
			return designData.Results.IndexOfSection(spanBar);
		}
		private int GetMiddleBarIndex()
		{
			return designData.Results.IndexOfSection(middleBar);
		}
		private int GetEndBarIndex()
		{
			return designData.Results.IndexOfSection(endBar);
		}
		private int GetCoverTypeIndex()
		{
			return designData.Results.IndexOfJoint(coverType);
		}
		/// <summary>
		/// The span bar is returned as the main bar; GetSideBarItem returns the end bar.
		/// </summary>
		public BarItem GetMainBarItem()
		{
			return spanBar;
		}
		/// <summary>
		/// Maps stirrupType 1 to Open, 2 to Closed and 3 to Default2; 0 and any other value give
		/// Default.
		/// </summary>
		public DesignMode GetArrangement()
		{
			switch (stirrupType)
			{
				case 1:
					return DesignModes.DesignMode.Open;

				case 2:
					return DesignModes.DesignMode.Closed;

				case 3:
					return DesignModes.DesignMode.Default2;
			}
			return DesignModes.DesignMode.Default;
		}
		/// <summary>
		/// Prefers the typed value in text mode, then the selected joint's value, then the combo's
		/// own value.
		/// </summary>
		public double GetSpacingValue()
		{
			if (edMainStirCover.TextBoxMode)
			{
				return ThisExtension.DFM.GetDataBase(edMainStirCover.EditBox);
			}
			if (coverType != null)
			{
				return coverType.Value;
			}
			return ThisExtension.DFM.GetDataBase(edMainStirCover);
		}
		public bool IsStirrupUsed()
		{
			return checkBox1.Checked;
		}
		public bool IsDifferentAddStirrup()
		{
			return chkDifAddStirDistr.Checked;
		}
		public BarItem GetSideBarItem()
		{
			return endBar;
		}
		/// <summary>
		/// imageList1 gets four images, which back the four items of comboBoxImage1 with image
		/// indexes 0..3. The material combos 4, 7 and 10 are only cleared here; FillMaterials fills
		/// them later.
		/// </summary>
		private void FillLists()
		{
			imageList1.Images.Clear();
			imageList2.Images.Clear();
			imageList1.Images.Add(Images.ComboStirr1());
			imageList1.Images.Add(Images.ComboStirr2());
			imageList1.Images.Add(Images.ComboStirr3());
			imageList1.Images.Add(Images.ComboStirr4());
			imageList2.Images.Add(Images.StirrAdd11());
			imageList2.Images.Add(Images.StirrAdd12());
			imageList2.Images.Add(Images.StirrAdd21());
			imageList2.Images.Add(Images.StirrAdd22());
			imageList2.Images.Add(Images.StirrAdd31());
			imageList2.Images.Add(Images.StirrAdd32());
			imageList2.Images.Add(Images.StirrAdd42());
			imageList2.Images.Add(Images.StirrAdd42());
			comboBox2.Items.Clear();
			comboBox4.Items.Clear();
			comboBox5.Items.Clear();
			comboBox7.Items.Clear();
			comboBox8.Items.Clear();
			comboBox10.Items.Clear();
			comboBoxImage1.Items.Clear();
			comboBoxImage1.SetImageList(imageList1);
			comboBoxImage1.Items.Add(new ImageComboItem(0));
			comboBoxImage1.Items.Add(new ImageComboItem(1));
			comboBoxImage1.Items.Add(new ImageComboItem(2));
			comboBoxImage1.Items.Add(new ImageComboItem(3));
			// The diameter boxes are read-only displays; FillMaterials writes them through binder
			// slots 2..4.
			edMainStirDiam.Enabled = false;
			edAddBarDiam.Enabled = false;
			edAddStirDiam.Enabled = false;
			comboBox4.Enabled = materialsEditable;
			comboBox7.Enabled = materialsEditable;
			comboBox10.Enabled = materialsEditable;
			comboBox4.BackColor = SystemColors.Window;
			comboBox7.BackColor = SystemColors.Window;
			comboBox10.BackColor = SystemColors.Window;
			label5.ForeColor = SystemColors.ControlText;
			label6.ForeColor = SystemColors.ControlText;
			// comboBox11 lists hooks (connections); comboBox2, comboBox5 and comboBox8 list bars
			// (sections).
			ReadOnlyCollection<HookItem> col = designData.Results.GetConnections();
			comboBox11.AddHooks(col);
			ReadOnlyCollection<BarItem> col2 = designData.Results.GetSections();
			comboBox2.AddBars(col2);
			comboBox5.AddBars(col2);
			comboBox8.AddBars(col2);
		}
		/// <summary>
		/// Types 0 and 1 disable edMainStirA and grey label8; types 2 and 3 keep them enabled. Each
		/// type shows its own picture. The hook combos are then refilled because type 3 swaps which
		/// hook pair they edit.
		/// </summary>
		private void UpdateStirrupType()
		{
			BeamReinforcementExtension extension = (BeamReinforcementExtension) ThisExtension;
			BarsMainControl mainControl = extension.GetSupportControl();
			edMainStirA.Enabled = true;
			label8.ForeColor = SystemColors.ControlText;
			if (stirrupType == 0)
			{
				edMainStirA.Enabled = false;
				label8.ForeColor = SystemColors.ControlDark;
				pictureBox2.BackgroundImage = Images.StirrType1();
			}
			else if (stirrupType == 1)
			{
				edMainStirA.Enabled = false;
				label8.ForeColor = SystemColors.ControlDark;
				pictureBox2.BackgroundImage = Images.StirrType2();
			}
			else if (stirrupType == 2)
			{
				pictureBox2.BackgroundImage = Images.StirrType3();
			}
			else if (stirrupType == 3)
			{
				pictureBox2.BackgroundImage = Images.StirrType4();
			}
			UpdateAdditionalStirrups();
			FillHookComboBoxes();
			mainControl.ClampCountMinimums();
			// Cross-control refreshes are skipped during LoadStirrupData, before isLoaded is set.
			if (isLoaded)
			{
				extension.GetLayoutHost().RebuildDrawing();
				extension.GetBarsAddControl().NormalizeSpanValues();
				extension.GetBarsControl().RefreshIncrements();
			}
		}
		/// <summary>
		/// Refills materialComboBox from the bar selected in barComboBox and writes that bar's
		/// diameter into binder slot valueIndex. For example, comboBox5 passes slot 3, so the
		/// middle bar's diameter appears in edAddBarDiam. With no bar selected, the material list
		/// stays empty and no diameter is written.
		/// </summary>
		private void FillMaterials(BarComboBox barComboBox, BarComboBox materialComboBox, MaterialItem selectedMaterial, int valueIndex)
		{
			BarItem bar = barComboBox.GetSelectedItem() as BarItem;
			materialComboBox.Items.Clear();
			if (bar != null)
			{
				double diameter = 0.0;
				// With no sections in the results, the diameter is shown as 0 and no materials are
				// listed.
				if (designData.Results.SectionCount() > 0)
				{
					diameter = bar.GetDiameter();
					materialComboBox.AddMaterials(bar.GetMaterials());
				}
				binder.SetValue(valueIndex, diameter);
				// Tries the remembered material first and falls back to the first item, so a
				// non-empty list always ends up with a selection.
				if ((selectedMaterial != null) && (materialComboBox.Items.Count > 0))
				{
					materialComboBox.SelectItem(selectedMaterial);
				}
				if ((materialComboBox.GetSelectedItem() == null) && (materialComboBox.Items.Count > 0))
				{
					materialComboBox.SelectedIndex = 0;
				}
			}
		}
		/// <summary>
		/// For type 3 the first fill is skipped and the empty-check fill adds the connections, so
		/// both combos list the connections whichever type is chosen. The type only decides which
		/// stored pair of hooks is selected.
		/// </summary>
		private void FillHookComboBoxes()
		{
			comboBox1.Items.Clear();
			comboBox3.Items.Clear();
			if (stirrupType != 3)
			{
				comboBox1.AddHooks(designData.Results.GetConnections());
				comboBox3.AddHooks(designData.Results.GetConnections());
			}
			if (comboBox1.Items.Count == 0)
			{
				comboBox1.AddHooks(designData.Results.GetConnections());
				comboBox3.AddHooks(designData.Results.GetConnections());
			}
			if (stirrupType != 3)
			{
				comboBox1.SelectItem(topHook);
				comboBox3.SelectItem(sideHook);
			}
			else
			{
				comboBox1.SelectItem(bottomHook);
				comboBox3.SelectItem(bottomSideHook);
			}
		}
		private void binder_ValueChanged(object sender, int index, string value)
		{
		}
		private void binder_Edited(object sender, int index)
		{
		}
		private void comboBoxImage1_SelectedIndexChanged(object sender, EventArgs e)
		{
			stirrupType = comboBoxImage1.SelectedIndex;
			UpdateStirrupType();
		}
		/// <summary>
		/// A negative index, for example after the list is cleared, leaves the stored hook
		/// unchanged.
		/// </summary>
		private void comboBox1_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (comboBox1.SelectedIndex >= 0)
			{
				if (stirrupType != 3)
				{
					topHook = comboBox1.GetSelectedItem() as HookItem;
				}
				else
				{
					bottomHook = comboBox1.GetSelectedItem() as HookItem;
				}
			}
		}
		/// <summary>
		/// A negative index keeps spanBar, but FillMaterials still reads the combo's selection
		/// (null then) and so empties comboBox4. Span lengths on the sibling controls are refreshed
		/// only when those report they are ready.
		/// </summary>
		private void comboBox2_SelectedIndexChanged(object sender, EventArgs e)
		{
			BeamReinforcementExtension extension = (BeamReinforcementExtension) ThisExtension;
			BarsMainControl mainControl = extension.GetSupportControl();
			ReinforcementBarsUI.BarsAddControl barsAddControl = extension.GetBarsAddControl();
			if (comboBox2.SelectedIndex >= 0)
			{
				spanBar = comboBox2.GetSelectedItem() as BarItem;
			}
			FillMaterials(comboBox2, comboBox4, spanMaterial, 2);
			if (barsAddControl.IsReady())
			{
				barsAddControl.RefreshSpanLength();
			}
			if (mainControl.IsDataLoaded())
			{
				mainControl.UpdateLengthValues();
			}
			if (isLoaded)
			{
				extension.GetLayoutHost().RebuildDrawing();
			}
		}
		private void comboBox3_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (comboBox3.SelectedIndex >= 0)
			{
				if (stirrupType != 3)
				{
					sideHook = comboBox3.GetSelectedItem() as HookItem;
				}
				else
				{
					bottomSideHook = comboBox3.GetSelectedItem() as HookItem;
				}
			}
		}
		/// <summary>
		/// The same pattern as the span bar: the middle bar fills comboBox7 and writes slot 3
		/// (edAddBarDiam).
		/// </summary>
		private void comboBox5_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (comboBox5.SelectedIndex >= 0)
			{
				middleBar = comboBox5.GetSelectedItem() as BarItem;
			}
			FillMaterials(comboBox5, comboBox7, middleMaterial, 3);
		}
		/// <summary>
		/// The end bar fills comboBox10 and writes slot 4 (edAddStirDiam).
		/// </summary>
		private void comboBox8_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (comboBox8.SelectedIndex >= 0)
			{
				endBar = comboBox8.GetSelectedItem() as BarItem;
			}
			FillMaterials(comboBox8, comboBox10, endMaterial, 4);
		}
		private void comboBox11_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (comboBox11.SelectedIndex >= 0)
			{
				topBarHook = comboBox11.GetSelectedItem() as HookItem;
			}
		}
		private void comboBox4_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (comboBox4.SelectedIndex >= 0)
			{
				spanMaterial = comboBox4.GetSelectedItem() as MaterialItem;
			}
		}
		private void comboBox7_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (comboBox7.SelectedIndex >= 0)
			{
				middleMaterial = comboBox7.GetSelectedItem() as MaterialItem;
			}
		}
		private void comboBox10_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (comboBox10.SelectedIndex >= 0)
			{
				endMaterial = comboBox10.GetSelectedItem() as MaterialItem;
			}
		}
		/// <summary>
		/// The drawing is rebuilt only when the box is checked after loading; unchecking only greys
		/// the controls.
		/// </summary>
		private void checkBox1_CheckedChanged(object sender, EventArgs e)
		{
			UpdateAdditionalStirrups();
			if (isLoaded && checkBox1.Checked)
			{
				((BeamReinforcementExtension) ThisExtension).GetLayoutHost().RebuildDrawing();
			}
		}
		/// <summary>
		/// Applies only in combo mode. It writes MiddleSpacing into designData at once, without
		/// waiting for StoreStirrupData, and redraws only when the value actually differs.
		/// </summary>
		private void edMainStirCover_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!edMainStirCover.TextBoxMode)
			{
				if (edMainStirCover.SelectedIndex >= 0)
				{
					coverType = designData.Results.GetJoint(edMainStirCover.SelectedIndex);
					if (isLoaded && (designData.Concrete.MiddleSpacing != coverType.Value))
					{
						designData.Concrete.MiddleSpacing = coverType.Value;
						((BeamReinforcementExtension) ThisExtension).GetLayoutHost().RebuildDrawing();
					}
				}
			}
		}
		/// <summary>
		/// Both branches read the current value. Values at or below 0.0001, such as empty or zero
		/// text, are ignored and the previous coverType is kept. An accepted value becomes a
		/// nameless CoverTypeInfo and sets coverChanged.
		/// </summary>
		private void edMainStirCover_TextChanged(object sender, EventArgs e)
		{
			double value;
			BeamReinforcementExtension extension = (BeamReinforcementExtension) ThisExtension;
			if (coverTextMode)
			{
				value = ThisExtension.DFM.GetDataBase(edMainStirCover.EditBox);
				if (value > 0.0001)
				{
					coverType = new CoverTypeInfo("", ThisExtension.DFM.GetDataBase(edMainStirCover.EditBox));
					BarsMainControl mainControl = extension.GetSupportControl();
					ReinforcementBarsUI.BarsAddControl barsAddControl = extension.GetBarsAddControl();
					coverChanged = true;
					if (barsAddControl.IsReady())
					{
						barsAddControl.RefreshSpanLength();
					}
					if (mainControl.IsDataLoaded())
					{
						mainControl.UpdateLengthValues();
					}
				}
			}
			else
			{
				value = ThisExtension.DFM.GetDataBase(edMainStirCover);
				if (value > 0.0001)
				{
					coverType = new CoverTypeInfo("", ThisExtension.DFM.GetDataBase(edMainStirCover));
					BarsMainControl mainControl = extension.GetSupportControl();
					ReinforcementBarsUI.BarsAddControl barsAddControl = extension.GetBarsAddControl();
					coverChanged = true;
					if (barsAddControl.IsReady())
					{
						barsAddControl.RefreshSpanLength();
					}
					if (mainControl.IsDataLoaded())
					{
						mainControl.UpdateLengthValues();
					}
				}
			}
			// Shared by both modes: after loading, a changed value is pushed into designData and
			// the drawing is rebuilt.
			if (((coverType != null) && isLoaded) && (designData.Concrete.MiddleSpacing != coverType.Value))
			{
				designData.Concrete.MiddleSpacing = coverType.Value;
				extension.GetLayoutHost().RebuildDrawing();
			}
		}
		/// <summary>
		/// Selects region 1 in the layout host once focus leaves, and only if the spacing changed
		/// since the last leave.
		/// </summary>
		private void edMainStirCover_Leave(object sender, EventArgs e)
		{
			if (coverChanged)
			{
				((BeamReinforcementExtension) ThisExtension).GetLayoutHost().SelectRegion(1);
			}
			coverChanged = false;
		}
		/// <summary>
		/// Driven by checkBox1. The picture depends on both the type and the check state (the …1
		/// images when checked, the …2 images when unchecked). The additional bar, hook and
		/// distribution controls are enabled or disabled to match.
		/// </summary>
		private void UpdateAdditionalStirrups()
		{
			bool actionEnabled = checkBox1.Checked;
			// edAddStirSa clears its text whenever it is disabled, in both branches.
			edAddStirSa.OnDisableAction = EditBox.EOnDisable.OnDisableClear;
			if (actionEnabled)
			{
				if (stirrupType == 0)
				{
					pictureBox1.BackgroundImage = Images.StirrAdd11();
				}
				if (stirrupType == 1)
				{
					pictureBox1.BackgroundImage = Images.StirrAdd21();
				}
				if (stirrupType == 2)
				{
					pictureBox1.BackgroundImage = Images.StirrAdd31();
				}
				if (stirrupType == 3)
				{
					pictureBox1.BackgroundImage = Images.StirrAdd41();
				}
				label2.ForeColor = SystemColors.ControlText;
				label20.ForeColor = SystemColors.ControlText;
				label24.ForeColor = SystemColors.ControlText;
				label18.ForeColor = SystemColors.ControlText;
				label19.ForeColor = SystemColors.ControlText;
				label21.ForeColor = SystemColors.ControlText;
				label22.ForeColor = SystemColors.ControlText;
				edAddBarDiam.OnDisableAction = EditBox.EOnDisable.OnDisableKeepLastValue;
				edAddStirDiam.OnDisableAction = EditBox.EOnDisable.OnDisableKeepLastValue;
				comboBox5.Enabled = true;
				comboBox8.Enabled = true;
				comboBox11.Enabled = true;
				// Material combos 7 and 10 are toggled here only in text mode; otherwise their
				// Enabled state comes from materialsEditable in FillLists.
				if (coverTextMode)
				{
					comboBox7.Enabled = true;
					comboBox10.Enabled = true;
				}
				// Restores the remembered selections, which the unchecked branch below had removed
				// from the combos but not from the fields.
				if (comboBox5.Items.Count > 0)
				{
					comboBox5.SelectItem(middleBar);
				}
				if (comboBox8.Items.Count > 0)
				{
					comboBox8.SelectItem(endBar);
				}
				if (comboBox11.Items.Count > 0)
				{
					comboBox11.SelectItem(topBarHook);
				}
				comboBox5.BackColor = SystemColors.Window;
				comboBox8.BackColor = SystemColors.Window;
				comboBox11.BackColor = SystemColors.Window;
				comboBox7.BackColor = SystemColors.Window;
				comboBox10.BackColor = SystemColors.Window;
				chkDifAddStirDistr.Enabled = true;
				grpAntiShrinkDistr.Enabled = true;
				// The spacing box follows chkDifAddStirDistr, exactly as in
				// chkDifAddStirDistr_CheckedChanged.
				if (chkDifAddStirDistr.Checked)
				{
					edAddStirSa.Enabled = true;
					rexIndexLabel1.Enabled = true;
				}
				else
				{
					edAddStirSa.Enabled = false;
					rexIndexLabel1.Enabled = false;
				}
			}
			else
			{
				if (stirrupType == 0)
				{
					pictureBox1.BackgroundImage = Images.StirrAdd12();
				}
				if (stirrupType == 1)
				{
					pictureBox1.BackgroundImage = Images.StirrAdd22();
				}
				if (stirrupType == 2)
				{
					pictureBox1.BackgroundImage = Images.StirrAdd32();
				}
				if (stirrupType == 3)
				{
					pictureBox1.BackgroundImage = Images.StirrAdd42();
				}
				label2.ForeColor = SystemColors.ControlDark;
				label20.ForeColor = SystemColors.ControlDark;
				label24.ForeColor = SystemColors.ControlDark;
				label18.ForeColor = SystemColors.ControlDark;
				label19.ForeColor = SystemColors.ControlDark;
				label21.ForeColor = SystemColors.ControlDark;
				label22.ForeColor = SystemColors.ControlDark;
				edAddBarDiam.OnDisableAction = EditBox.EOnDisable.OnDisableClear;
				edAddStirDiam.OnDisableAction = EditBox.EOnDisable.OnDisableClear;
				comboBox5.BackColor = SystemColors.Control;
				comboBox8.BackColor = SystemColors.Control;
				comboBox11.BackColor = SystemColors.Control;
				comboBox7.BackColor = SystemColors.Control;
				comboBox10.BackColor = SystemColors.Control;
				comboBox5.Enabled = false;
				comboBox8.Enabled = false;
				comboBox11.Enabled = false;
				if (coverTextMode)
				{
					comboBox7.Enabled = false;
					comboBox10.Enabled = false;
				}
				// Setting the index to -1 leaves middleBar, endBar and topBarHook unchanged,
				// because the handlers ignore negative indexes. FillMaterials still empties
				// comboBox7 and comboBox10, since no bar is selected.
				comboBox5.SelectedIndex = -1;
				comboBox8.SelectedIndex = -1;
				comboBox11.SelectedIndex = -1;
				edAddStirSa.Enabled = false;
				chkDifAddStirDistr.Enabled = false;
				grpAntiShrinkDistr.Enabled = false;
			}
		}
		/// <summary>
		/// Enables the separate spacing box only when the second distribution is checked, and
		/// redraws after loading.
		/// </summary>
		private void chkDifAddStirDistr_CheckedChanged(object sender, EventArgs e)
		{
			if (chkDifAddStirDistr.Checked)
			{
				edAddStirSa.Enabled = true;
				rexIndexLabel1.Enabled = true;
			}
			else
			{
				edAddStirSa.Enabled = false;
				rexIndexLabel1.Enabled = false;
			}
			if (isLoaded)
			{
				((BeamReinforcementExtension) ThisExtension).GetLayoutHost().RebuildDrawing();
			}
		}
		protected override void Dispose(bool disposing)
		{
			if (disposing && (this.components != null))
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}
		/// <summary>
		/// Designer layout. The SelectedIndexChanged, CheckedChanged, TextChanged and Leave
		/// subscriptions that drive the fields are wired here, and checkBox1 starts checked.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StirrupSettingsControl));
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.label9 = new System.Windows.Forms.Label();
			this.comboBox3 = new BarComboBox();
			this.edMainStirDiam = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edMainStirA = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edMainStirCover = new Autodesk.REX.Controls.REXComboBox();
			this.pictureBox2 = new Autodesk.REX.Controls.REXPictureBox();
			this.comboBoxImage1 = new ImageComboBox();
			this.label8 = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.label6 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.comboBox4 = new BarComboBox();
			this.comboBox1 = new BarComboBox();
			this.comboBox2 = new BarComboBox();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.grpAntiShrinkDistr = new System.Windows.Forms.GroupBox();
			this.rexIndexLabel1 = new REX.Common.Engine.Controls.REXIndexLabel();
			this.chkDifAddStirDistr = new System.Windows.Forms.CheckBox();
			this.edAddStirSa = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edAddStirDiam = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edAddBarDiam = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.label24 = new System.Windows.Forms.Label();
			this.comboBox11 = new BarComboBox();
			this.pictureBox1 = new Autodesk.REX.Controls.REXPictureBox();
			this.label22 = new System.Windows.Forms.Label();
			this.label21 = new System.Windows.Forms.Label();
			this.label20 = new System.Windows.Forms.Label();
			this.label19 = new System.Windows.Forms.Label();
			this.label18 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.comboBox10 = new BarComboBox();
			this.comboBox8 = new BarComboBox();
			this.comboBox7 = new BarComboBox();
			this.comboBox5 = new BarComboBox();
			this.checkBox1 = new System.Windows.Forms.CheckBox();
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.imageList2 = new System.Windows.Forms.ImageList(this.components);
			this.groupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).BeginInit();
			this.groupBox2.SuspendLayout();
			this.grpAntiShrinkDistr.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
			this.SuspendLayout();
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.label9);
			this.groupBox1.Controls.Add(this.comboBox3);
			this.groupBox1.Controls.Add(this.edMainStirDiam);
			this.groupBox1.Controls.Add(this.edMainStirA);
			this.groupBox1.Controls.Add(this.edMainStirCover);
			this.groupBox1.Controls.Add(this.pictureBox2);
			this.groupBox1.Controls.Add(this.comboBoxImage1);
			this.groupBox1.Controls.Add(this.label8);
			this.groupBox1.Controls.Add(this.label7);
			this.groupBox1.Controls.Add(this.label6);
			this.groupBox1.Controls.Add(this.label5);
			this.groupBox1.Controls.Add(this.label4);
			this.groupBox1.Controls.Add(this.label3);
			this.groupBox1.Controls.Add(this.label1);
			this.groupBox1.Controls.Add(this.comboBox4);
			this.groupBox1.Controls.Add(this.comboBox1);
			this.groupBox1.Controls.Add(this.comboBox2);
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// label9
			// 
			resources.ApplyResources(this.label9, "label9");
			this.label9.Name = "label9";
			// 
			// comboBox3
			// 
			this.comboBox3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBox3.FormattingEnabled = true;
			resources.ApplyResources(this.comboBox3, "comboBox3");
			this.comboBox3.Name = "comboBox3";
			this.comboBox3.SelectedIndexChanged += new System.EventHandler(this.comboBox3_SelectedIndexChanged);
			// 
			// edMainStirDiam
			// 
			this.edMainStirDiam.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edMainStirDiam.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edMainStirDiam.CorrectValue = "";
			this.edMainStirDiam.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.SimpleNumberInput;
			this.edMainStirDiam.Epsilon = 0;
			this.edMainStirDiam.InvalidCharacters = "";
			resources.ApplyResources(this.edMainStirDiam, "edMainStirDiam");
			this.edMainStirDiam.Name = "edMainStirDiam";
			this.edMainStirDiam.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableKeepLastValue;
			this.edMainStirDiam.RangeMax = 0;
			this.edMainStirDiam.RangeMin = 0;
			this.edMainStirDiam.RememberCorrect = true;
			this.edMainStirDiam.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.eroundNone;
			this.edMainStirDiam.RoundingIncrement = 0.01;
			this.edMainStirDiam.Separator = ".";
			this.edMainStirDiam.Tag = "UC_SectionDiam";
			// 
			// edMainStirA
			// 
			this.edMainStirA.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edMainStirA.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edMainStirA.CorrectValue = "";
			this.edMainStirA.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.SimpleNumberInput;
			this.edMainStirA.Epsilon = 0;
			this.edMainStirA.InvalidCharacters = "";
			resources.ApplyResources(this.edMainStirA, "edMainStirA");
			this.edMainStirA.Name = "edMainStirA";
			this.edMainStirA.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableClear;
			this.edMainStirA.RangeMax = 0;
			this.edMainStirA.RangeMin = 0;
			this.edMainStirA.RememberCorrect = true;
			this.edMainStirA.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.eroundNone;
			this.edMainStirA.RoundingIncrement = 0.01;
			this.edMainStirA.Separator = ".";
			this.edMainStirA.Tag = "UC_SectionDim";
			// 
			// edMainStirCover
			// 
			this.edMainStirCover.BackColor = System.Drawing.Color.LightCoral;
			this.edMainStirCover.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edMainStirCover.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edMainStirCover.Complex = false;
			this.edMainStirCover.ComplexSeparator = ",";
			this.edMainStirCover.ComplexSpaceSeparator = false;
			this.edMainStirCover.ComplexUnitOnEnd = false;
			this.edMainStirCover.CorrectValue = "";
			this.edMainStirCover.DataType = Autodesk.REX.Controls.Common.EControlType.SimpleNumberInput;
			this.edMainStirCover.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.edMainStirCover.DropDownWidthLimit = 400;
			this.edMainStirCover.Epsilon = 0;
			this.edMainStirCover.InvalidCharacters = "";
			resources.ApplyResources(this.edMainStirCover, "edMainStirCover");
			this.edMainStirCover.MaxTokens = 0;
			this.edMainStirCover.MinTokens = 0;
			this.edMainStirCover.Name = "edMainStirCover";
			this.edMainStirCover.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.OnDisableKeepLastValue;
			this.edMainStirCover.OriginalTextOnEnter = false;
			this.edMainStirCover.RangeMax = 0;
			this.edMainStirCover.RangeMin = 0;
			this.edMainStirCover.RememberCorrect = true;
			this.edMainStirCover.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.eroundNone;
			this.edMainStirCover.RoundingIncrement = 0.01;
			this.edMainStirCover.Separator = ".";
			this.edMainStirCover.Tag = "UC_SectionDim";
			this.edMainStirCover.TextBoxMode = false;
			this.edMainStirCover.SelectedIndexChanged += new System.EventHandler(this.edMainStirCover_SelectedIndexChanged);
			this.edMainStirCover.Leave += new System.EventHandler(this.edMainStirCover_Leave);
			this.edMainStirCover.TextChanged += new System.EventHandler(this.edMainStirCover_TextChanged);
			// 
			// pictureBox2
			// 
			resources.ApplyResources(this.pictureBox2, "pictureBox2");
			this.pictureBox2.Name = "pictureBox2";
			this.pictureBox2.TabStop = false;
			// 
			// comboBoxImage1
			// 
			this.comboBoxImage1.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed;
			this.comboBoxImage1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBoxImage1.FormattingEnabled = true;
			resources.ApplyResources(this.comboBoxImage1, "comboBoxImage1");
			this.comboBoxImage1.Name = "comboBoxImage1";
			this.comboBoxImage1.SelectedIndexChanged += new System.EventHandler(this.comboBoxImage1_SelectedIndexChanged);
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
			// label6
			// 
			resources.ApplyResources(this.label6, "label6");
			this.label6.Name = "label6";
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
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// comboBox4
			// 
			this.comboBox4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBox4.FormattingEnabled = true;
			resources.ApplyResources(this.comboBox4, "comboBox4");
			this.comboBox4.Name = "comboBox4";
			this.comboBox4.Tag = "Material";
			this.comboBox4.SelectedIndexChanged += new System.EventHandler(this.comboBox4_SelectedIndexChanged);
			// 
			// comboBox1
			// 
			this.comboBox1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBox1.FormattingEnabled = true;
			resources.ApplyResources(this.comboBox1, "comboBox1");
			this.comboBox1.Name = "comboBox1";
			this.comboBox1.SelectedIndexChanged += new System.EventHandler(this.comboBox1_SelectedIndexChanged);
			// 
			// comboBox2
			// 
			this.comboBox2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBox2.FormattingEnabled = true;
			resources.ApplyResources(this.comboBox2, "comboBox2");
			this.comboBox2.Name = "comboBox2";
			this.comboBox2.SelectedIndexChanged += new System.EventHandler(this.comboBox2_SelectedIndexChanged);
			// 
			// groupBox2
			// 
			this.groupBox2.Controls.Add(this.grpAntiShrinkDistr);
			this.groupBox2.Controls.Add(this.edAddStirDiam);
			this.groupBox2.Controls.Add(this.edAddBarDiam);
			this.groupBox2.Controls.Add(this.label24);
			this.groupBox2.Controls.Add(this.comboBox11);
			this.groupBox2.Controls.Add(this.pictureBox1);
			this.groupBox2.Controls.Add(this.label22);
			this.groupBox2.Controls.Add(this.label21);
			this.groupBox2.Controls.Add(this.label20);
			this.groupBox2.Controls.Add(this.label19);
			this.groupBox2.Controls.Add(this.label18);
			this.groupBox2.Controls.Add(this.label2);
			this.groupBox2.Controls.Add(this.comboBox10);
			this.groupBox2.Controls.Add(this.comboBox8);
			this.groupBox2.Controls.Add(this.comboBox7);
			this.groupBox2.Controls.Add(this.comboBox5);
			this.groupBox2.Controls.Add(this.checkBox1);
			resources.ApplyResources(this.groupBox2, "groupBox2");
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.TabStop = false;
			// 
			// grpAntiShrinkDistr
			// 
			this.grpAntiShrinkDistr.Controls.Add(this.rexIndexLabel1);
			this.grpAntiShrinkDistr.Controls.Add(this.chkDifAddStirDistr);
			this.grpAntiShrinkDistr.Controls.Add(this.edAddStirSa);
			resources.ApplyResources(this.grpAntiShrinkDistr, "grpAntiShrinkDistr");
			this.grpAntiShrinkDistr.Name = "grpAntiShrinkDistr";
			this.grpAntiShrinkDistr.TabStop = false;
			// 
			// rexIndexLabel1
			// 
			this.rexIndexLabel1.IndexCoeff = 0.9D;
			this.rexIndexLabel1.LeftAlign = false;
			resources.ApplyResources(this.rexIndexLabel1, "rexIndexLabel1");
			this.rexIndexLabel1.Name = "rexIndexLabel1";
			// 
			// chkDifAddStirDistr
			// 
			resources.ApplyResources(this.chkDifAddStirDistr, "chkDifAddStirDistr");
			this.chkDifAddStirDistr.Name = "chkDifAddStirDistr";
			this.chkDifAddStirDistr.UseVisualStyleBackColor = true;
			this.chkDifAddStirDistr.CheckedChanged += new System.EventHandler(this.chkDifAddStirDistr_CheckedChanged);
			// 
			// edAddStirSa
			// 
			this.edAddStirSa.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edAddStirSa.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edAddStirSa.CorrectValue = "";
			this.edAddStirSa.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.SimpleNumberInput;
			this.edAddStirSa.Epsilon = 0;
			this.edAddStirSa.InvalidCharacters = "";
			resources.ApplyResources(this.edAddStirSa, "edAddStirSa");
			this.edAddStirSa.Name = "edAddStirSa";
			this.edAddStirSa.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableKeepLastValue;
			this.edAddStirSa.RangeMax = 0;
			this.edAddStirSa.RangeMin = 0;
			this.edAddStirSa.RememberCorrect = true;
			this.edAddStirSa.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.eroundNone;
			this.edAddStirSa.RoundingIncrement = 0.01;
			this.edAddStirSa.Separator = ".";
			this.edAddStirSa.Tag = "UC_Spacing";
			// 
			// edAddStirDiam
			// 
			this.edAddStirDiam.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edAddStirDiam.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edAddStirDiam.CorrectValue = "";
			this.edAddStirDiam.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.SimpleNumberInput;
			this.edAddStirDiam.Epsilon = 0;
			this.edAddStirDiam.InvalidCharacters = "";
			resources.ApplyResources(this.edAddStirDiam, "edAddStirDiam");
			this.edAddStirDiam.Name = "edAddStirDiam";
			this.edAddStirDiam.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableClear;
			this.edAddStirDiam.RangeMax = 0;
			this.edAddStirDiam.RangeMin = 0;
			this.edAddStirDiam.RememberCorrect = true;
			this.edAddStirDiam.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.eroundNone;
			this.edAddStirDiam.RoundingIncrement = 0.01;
			this.edAddStirDiam.Separator = ".";
			this.edAddStirDiam.Tag = "UC_SectionDiam";
			// 
			// edAddBarDiam
			// 
			this.edAddBarDiam.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edAddBarDiam.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edAddBarDiam.CorrectValue = "";
			this.edAddBarDiam.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.SimpleNumberInput;
			this.edAddBarDiam.Epsilon = 0;
			this.edAddBarDiam.InvalidCharacters = "";
			resources.ApplyResources(this.edAddBarDiam, "edAddBarDiam");
			this.edAddBarDiam.Name = "edAddBarDiam";
			this.edAddBarDiam.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.OnDisableClear;
			this.edAddBarDiam.RangeMax = 0;
			this.edAddBarDiam.RangeMin = 0;
			this.edAddBarDiam.RememberCorrect = true;
			this.edAddBarDiam.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.eroundNone;
			this.edAddBarDiam.RoundingIncrement = 0.01;
			this.edAddBarDiam.Separator = ".";
			this.edAddBarDiam.Tag = "UC_SectionDiam";
			// 
			// label24
			// 
			resources.ApplyResources(this.label24, "label24");
			this.label24.Name = "label24";
			// 
			// comboBox11
			// 
			this.comboBox11.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBox11.FormattingEnabled = true;
			resources.ApplyResources(this.comboBox11, "comboBox11");
			this.comboBox11.Name = "comboBox11";
			this.comboBox11.SelectedIndexChanged += new System.EventHandler(this.comboBox11_SelectedIndexChanged);
			// 
			// pictureBox1
			// 
			resources.ApplyResources(this.pictureBox1, "pictureBox1");
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.TabStop = false;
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
			// label19
			// 
			resources.ApplyResources(this.label19, "label19");
			this.label19.Name = "label19";
			// 
			// label18
			// 
			resources.ApplyResources(this.label18, "label18");
			this.label18.Name = "label18";
			// 
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			// 
			// comboBox10
			// 
			this.comboBox10.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBox10.FormattingEnabled = true;
			resources.ApplyResources(this.comboBox10, "comboBox10");
			this.comboBox10.Name = "comboBox10";
			this.comboBox10.Tag = "Material";
			this.comboBox10.SelectedIndexChanged += new System.EventHandler(this.comboBox10_SelectedIndexChanged);
			// 
			// comboBox8
			// 
			this.comboBox8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBox8.FormattingEnabled = true;
			resources.ApplyResources(this.comboBox8, "comboBox8");
			this.comboBox8.Name = "comboBox8";
			this.comboBox8.SelectedIndexChanged += new System.EventHandler(this.comboBox8_SelectedIndexChanged);
			// 
			// comboBox7
			// 
			this.comboBox7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBox7.FormattingEnabled = true;
			resources.ApplyResources(this.comboBox7, "comboBox7");
			this.comboBox7.Name = "comboBox7";
			this.comboBox7.Tag = "Material";
			this.comboBox7.SelectedIndexChanged += new System.EventHandler(this.comboBox7_SelectedIndexChanged);
			// 
			// comboBox5
			// 
			this.comboBox5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBox5.FormattingEnabled = true;
			resources.ApplyResources(this.comboBox5, "comboBox5");
			this.comboBox5.Name = "comboBox5";
			this.comboBox5.SelectedIndexChanged += new System.EventHandler(this.comboBox5_SelectedIndexChanged);
			// 
			// checkBox1
			// 
			resources.ApplyResources(this.checkBox1, "checkBox1");
			this.checkBox1.Checked = true;
			this.checkBox1.CheckState = System.Windows.Forms.CheckState.Checked;
			this.checkBox1.Name = "checkBox1";
			this.checkBox1.UseVisualStyleBackColor = true;
			this.checkBox1.CheckedChanged += new System.EventHandler(this.checkBox1_CheckedChanged);
			// 
			// imageList1
			// 
			this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
			resources.ApplyResources(this.imageList1, "imageList1");
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// imageList2
			// 
			this.imageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
			resources.ApplyResources(this.imageList2, "imageList2");
			this.imageList2.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// UserControlStirrup
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.groupBox2);
			this.Controls.Add(this.groupBox1);
			this.Name = "UserControlStirrup";
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox2)).EndInit();
			this.groupBox2.ResumeLayout(false);
			this.groupBox2.PerformLayout();
			this.grpAntiShrinkDistr.ResumeLayout(false);
			this.grpAntiShrinkDistr.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
			this.ResumeLayout(false);

		}
	}
}
