/*
 * Edits the additional bars at each end of every span of a multi-span beam, one span at a time,
 * chosen with the span spinner. LoadBarModel gets the beam data and its per-span arrays from the
 * extension, binds nine edit boxes to a ParameterBinder, fills the combo lists and selects a span.
 * After that, each control event writes straight into the shared span arrays. A change on the left
 * side is copied into the previous span's right-side arrays, and a change on the right side into
 * the next span's left-side arrays. The m_isReady flag gates layout refreshes during programmatic
 * updates, and SaveBarModel turns the selected objects back into keys and material names.
 */
using BarComboControls;
using BarItems;
using BeamParameters;
using RebarHooks;
using RebarMaterials;
using ExtensionLaunching;
namespace BarPlacement.Ui
{
	using Autodesk.REX.Common;
	using Autodesk.REX.Controls;
	using Autodesk.REX.Controls.CREXEditbox;
	using BeamDesign;
	using BeamReinforcement;
	using ReinforcedBeamBars;
	using Stirrup;
	using App.SectionDrawing;
	using System;
	using System.Collections.ObjectModel;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;
	using REX.Common.Engine.Controls;

	/// <summary>
	/// Panel whose state lives in m_UC_BarProp, indexed by zero-based span. m_iCurrentSpan is
	/// one-based, so most handlers convert it through TryGetCurrentIndex and do nothing while it is
	/// zero or less.
	/// </summary>
	internal class BarsAddUserControl : REX.Common.REXExtensionControl
	{
		#region Fields

		/// <summary>
		/// Compared with the host product type in the constructor and in LoadBarModel; when it
		/// matches, the material combo boxes may be enabled.
		/// </summary>
		private const REXInterfaceType MaterialEditingProduct = (REXInterfaceType)3;

		/// <summary>
		/// First argument passed to the layout host's SetRegionValue whenever a bar toggle, a
		/// parameter edit or a span change asks for a layout refresh.
		/// </summary>
		private const int LeftRightBarEvent = 4;

		/// <summary>
		/// Set by OnParameterValueChanged only when one of ids 0 to 4 stored a value;
		/// OnParameterEdited reads it to decide on a layout refresh and then clears it.
		/// </summary>
		private bool m_valueEdited;

		/// <summary>
		/// One-based number of the selected span; zero or less means no span, which
		/// TryGetCurrentIndex reports as false.
		/// </summary>
		private int m_iCurrentSpan;

		/// <summary>
		/// Cleared while LoadBarModel and the span handlers update controls; handlers check it
		/// before calling SetRegionValue, and SelectSpan and CheckAllSpans do nothing useful while
		/// it is false.
		/// </summary>
		private bool m_isReady;

		/// <summary>
		/// Whether the material combos may be enabled; read by FillLists and SetGroupEnabled.
		/// </summary>
		private bool m_materialEditable;

		/// <summary>
		/// Beam data taken from the extension; SaveBarModel does nothing until LoadBarModel has set
		/// it.
		/// </summary>
		private BeamDesignData m_BarAddProperties;

		/// <summary>
		/// Binds edit boxes to ids 0 to 8 and raises the value-changed and edited events handled
		/// below.
		/// </summary>
		private ParameterBinder m_compControlE;

		/// <summary>
		/// The beam data's AuxSpanData, edited in place by every handler and by CopyToPrevious and
		/// CopyToNext.
		/// </summary>
		private BeamDesignData.SpanArrays m_UC_BarProp;

		#endregion Fields

		#region Constructors

		/// <summary>
		/// m_materialEditable starts from the product type alone; LoadBarModel may turn it on
		/// later.
		/// </summary>
		public BarsAddUserControl(REX.Common.REXExtension Ext) : base(Ext)
		{
			m_isReady = false;
			m_materialEditable = ThisExtension.Context.Product.Type == MaterialEditingProduct;
			InitializeComponent();
		}

		#endregion Constructors

		#region Methods

		/// <summary>
		/// Applies the extension's label texts to this control through the launcher.
		/// </summary>
		public void OpenExtensionPanel()
		{
			ExtensionLauncher.ApplyLabels((BeamReinforcementExtension)ThisExtension, this);
		}

		/// <summary>
		/// Rebuilds the whole panel from the extension's current beam data. The binder must exist
		/// before edit boxes are registered, and the lists must be filled before InitSpanSelector
		/// moves the spinner, because the spinner handler selects combo entries. The binder events
		/// are hooked last, so only later edits reach the handlers.
		/// </summary>
		public void LoadBarModel()
		{
			m_isReady = false;
			// With minimum 0, the spinner can be set to 0 next; updnSpan_ValueChanged ignores that
			// value because it only acts on positive ones.
			updnSpan.Minimum = 0;
			updnLeftBar.Minimum = 0;
			updnRightBar.Minimum = 0;
			updnSpan.Maximum = 300;
			updnLeftBar.Maximum = 300;
			updnRightBar.Maximum = 300;
			updnSpan.Value = 0;
			BeamReinforcementExtension thisExtension = (BeamReinforcementExtension)ThisExtension;
			m_BarAddProperties = thisExtension.GetBeamData();
			m_UC_BarProp = m_BarAddProperties.AuxSpanData;
			// Nine-slot binder; the ids registered below run from 0 to 8.
			m_compControlE = new ParameterBinder(thisExtension, 9, thisExtension.ThisApplication.Context2.Product.Type);
			// For other products, materials also become editable when the beam data reports
			// GetLocked as true.
			if (ThisExtension.Context.Product.Type != MaterialEditingProduct && m_BarAddProperties.GetLocked())
			{
				m_materialEditable = true;
			}
			// The stored selected span is taken as it is; InitSpanSelector clamps it to 1 through
			// the span count.
			m_iCurrentSpan = m_UC_BarProp.SelectedSpan;
			// Ids 0 and 1 are the left group's boxes and 3 and 4 the right group's. Id 5 is the
			// span length box, and 6 and 8 are the diameter boxes. Ids 2 and 7 get new EditBox
			// instances that are not added to any container here.
			m_compControlE.RegisterEditBox(0, edLl1);
			m_compControlE.RegisterEditBox(1, edLr1);
			EditBox edit1 = new EditBox();
			edit1.Name = "Edit1";
			m_compControlE.RegisterEditBox(2, edit1);
			m_compControlE.RegisterEditBox(3, edLl3);
			m_compControlE.RegisterEditBox(4, edLr3);
			m_compControlE.RegisterEditBox(5, edSpanLen);
			m_compControlE.RegisterEditBox(6, edDiam1);
			EditBox edit2 = new EditBox();
			edit2.Name = "Edit2";
			m_compControlE.RegisterEditBox(7, edit2);
			m_compControlE.RegisterEditBox(8, edDiam3);
			// FillLists needs m_BarAddProperties and m_materialEditable, both set above.
			FillLists();
			InitSpanSelector();
			// Group enabling follows the checkbox states as they stand after InitSpanSelector has
			// run.
			SetGroupEnabled(groupBox1.Controls, chkLeftBar.Checked);
			SetGroupEnabled(groupBox3.Controls, chkRightBar.Checked);
			// Indexing with m_iCurrentSpan - 1 relies on InitSpanSelector having kept the span at
			// 1 or above, which holds as long as the beam has at least one span.
			updnLeftBar.Value = m_BarAddProperties.AuxSpanData.SpanBarCounts[m_iCurrentSpan - 1];
			updnRightBar.Value = m_BarAddProperties.AuxSpanData.BottomBarCounts[m_iCurrentSpan - 1];
			m_compControlE.CellValueChanged += new ParameterBinder.CellValueChangedHandler(OnParameterValueChanged);
			m_compControlE.CellEdited += new ParameterBinder.CellEditedHandler(OnParameterEdited);
			m_isReady = true;
		}

		/// <summary>
		/// For every span from 0 to GetCount() - 1, stores the selected span and converts the
		/// chosen hook, bar and material objects back into keys and names. TopBarKeys and LinkKeys
		/// both take the left hook's key, SpanBarKeys and SideBarKeys the left bar's key, and
		/// SpanBarSpecs and SideBarSpecs the left material's name.
		/// </summary>
		public void SaveBarModel()
		{
			if (m_BarAddProperties != null)
			{
				m_UC_BarProp.SelectedSpan = m_iCurrentSpan;
				for (int Index = 0; Index < m_UC_BarProp.GetCount(); Index++)
				{
					m_UC_BarProp.TopBarKeys[Index] = m_UC_BarProp.SpanBarGroups[Index].GetKey();
					m_UC_BarProp.LinkKeys[Index] = m_UC_BarProp.SpanBarGroups[Index].GetKey();
					m_UC_BarProp.MiddleBarKeys[Index] = m_UC_BarProp.BottomBarGroups[Index].GetKey();
					m_UC_BarProp.SpanBarKeys[Index] = m_UC_BarProp.SpanBarSets[Index].GetKey();
					m_UC_BarProp.SideBarKeys[Index] = m_UC_BarProp.SpanBarSets[Index].GetKey();
					m_UC_BarProp.BottomBarKeys[Index] = m_UC_BarProp.BottomBarSets[Index].GetKey();
					m_UC_BarProp.SpanBarSpecs[Index] = m_UC_BarProp.SpanStirrupSets[Index].GetMaterial().GetName();
					m_UC_BarProp.SideBarSpecs[Index] = m_UC_BarProp.SpanStirrupSets[Index].GetMaterial().GetName();
					m_UC_BarProp.BottomBarSpecs[Index] = m_UC_BarProp.BottomStirrupSets[Index].GetMaterial().GetName();
				}
			}
		}

		/// <summary>
		/// Touches only the direct children of this control, which InitializeComponent makes the
		/// three group boxes. Enabling also reloads the whole model through LoadBarModel; disabling
		/// leaves the data as it is.
		/// </summary>
		public void SetControlsEnabled(bool bVal)
		{
			if (bVal)
			{
				foreach (Control oControl in Controls)
				{
					oControl.Enabled = true;
				}
				LoadBarModel();
			}
			else
			{
				foreach (Control oControl in Controls)
				{
					oControl.Enabled = false;
					if (!(oControl is System.Windows.Forms.GroupBox))
					{
						oControl.BackColor = System.Drawing.SystemColors.Window;
					}
				}
			}
		}

		/// <summary>
		/// Only when the combo already has a selection, moves it to the stored hook index for
		/// barIndex and returns that entry as a HookItem; otherwise returns null. When called from
		/// the combo's own handler, the stored index equals the current one, so the assignment does
		/// not raise SelectedIndexChanged again.
		/// </summary>
		private HookItem GetSelectedLeftHook(int barIndex)
		{
			if (cboLeftBarHook.SelectedObject() != null)
			{
				cboLeftBarHook.SelectedIndex = m_UC_BarProp.TopBarIndexes[barIndex];
				return ((cboLeftBarHook.SelectedObject()) as HookItem);
			}
			return null;
		}

		/// <summary>
		/// Same as GetSelectedLeftHook for the right hook combo, using MiddleBarIndexes.
		/// </summary>
		private HookItem GetSelectedRightHook(int barIndex)
		{
			if (cboRightBarHook.SelectedObject() != null)
			{
				cboRightBarHook.SelectedIndex = m_UC_BarProp.MiddleBarIndexes[barIndex];
				return ((cboRightBarHook.SelectedObject()) as HookItem);
			}
			return null;
		}

		/// <summary>
		/// Same pattern for the left bar combo, using SpanBarIndexes.
		/// </summary>
		private BarItem GetSelectedLeftBar(int barIndex)
		{
			if (cboLeftBar.SelectedObject() != null)
			{
				cboLeftBar.SelectedIndex = m_UC_BarProp.SpanBarIndexes[barIndex];
				return ((cboLeftBar.SelectedObject()) as BarItem);
			}
			return null;
		}

		/// <summary>
		/// Same pattern for the right bar combo, using BottomBarIndexes.
		/// </summary>
		private BarItem GetSelectedRightBar(int barIndex)
		{
			if (cboRightBar.SelectedObject() != null)
			{
				cboRightBar.SelectedIndex = m_UC_BarProp.BottomBarIndexes[barIndex];
				return ((cboRightBar.SelectedObject()) as BarItem);
			}
			return null;
		}

		/// <summary>
		/// Returns the left material combo's current entry as a MaterialItem, or null when there is
		/// none.
		/// </summary>
		private MaterialItem GetSelectedLeftMaterial(int barIndex)
		{
			return ((cboLeftBarMaterial.SelectedObject()) as MaterialItem);
		}

		private MaterialItem GetSelectedRightMaterial(int barIndex)
		{
			return ((cboRightBarMat.SelectedObject()) as MaterialItem);
		}

		/// <summary>
		/// Snaps SpanBarCounts and BottomBarCounts of every span to multiples of a step, then lets
		/// both count spinners move only in that step. The worked example below shows the snapping.
		/// </summary>
		public void RefreshIncrements()
		{
			BarsMainControl model = ((BeamReinforcementExtension)ThisExtension).GetSupportControl();
			// The step is one less than the support control's TopCount; for example, a TopCount of
			// 5 gives a step of 4.
			int step = model.TopCount() - 1;
			for (int m_iSpan = 0; m_iSpan < m_BarAddProperties.SpanGeometry.GeomNumberSpan; m_iSpan++)
			{
				if (m_UC_BarProp.SpanBarCounts[m_iSpan] == 0)
					m_UC_BarProp.SpanBarCounts[m_iSpan] = step;
				// Rounds the count down to a whole multiple of step, with at least one step and at
				// most fifty steps.
				// Example: with step 4 and a count of 10, q = 2.5 and d = 2, so the count becomes
				// 8. With a count of 3, d = 0 becomes 1, so the count becomes 4. A count of 0 has
				// already been replaced by step above.
				double q = (double)m_UC_BarProp.SpanBarCounts[m_iSpan] / step;
				int d = (int)q;
				if (d == 0) d = 1;
				if (d > 50) d = 50;
				if (d != q)
					m_UC_BarProp.SpanBarCounts[m_iSpan] = d * step;
				// The right count follows the same rules as the left one.
				if (m_UC_BarProp.BottomBarCounts[m_iSpan] == 0)
					m_UC_BarProp.BottomBarCounts[m_iSpan] = step;
				q = (double)m_UC_BarProp.BottomBarCounts[m_iSpan] / step;
				d = (int)q;
				if (d == 0) d = 1;
				if (d > 50) d = 50;
				if (d != q)
					m_UC_BarProp.BottomBarCounts[m_iSpan] = d * step;
			}
			// Spinner bounds become step to 50 times step, matching the 1 to 50 range of d above;
			// a step of 4 gives 4 to 200. Raising Minimum above the current value moves the
			// spinner's value, which runs its ValueChanged handler, so the values are reset from
			// the snapped arrays just after.
			updnLeftBar.Increment = step;
			updnRightBar.Increment = step;
			updnLeftBar.Minimum = updnLeftBar.Increment * 1;
			updnRightBar.Minimum = updnRightBar.Increment * 1;
			updnLeftBar.Maximum = updnLeftBar.Increment * 50;
			updnRightBar.Maximum = updnRightBar.Increment * 50;

			int Index = 0;
			// The spinners then show the snapped counts of the selected span.
			if (TryGetCurrentIndex(out Index))
			{
				updnLeftBar.Value = m_UC_BarProp.SpanBarCounts[Index];
				updnRightBar.Value = m_UC_BarProp.BottomBarCounts[Index];
			}
		}

		/// <summary>
		/// Snaps SideBarCounts of every span to multiples of BottomCount() - 1, with at least one
		/// step and no upper cap, and leaves the spinners alone. Example: with step 3, a count of 7
		/// gives q 2.33 and d 2, so the count becomes 6; a count of 0 first becomes 3.
		/// </summary>
		public void NormalizeSpans()
		{
			BarsMainControl model = ((BeamReinforcementExtension)ThisExtension).GetSupportControl();
			int step = model.BottomCount() - 1;
			for (int m_iSpan = 0; m_iSpan < m_BarAddProperties.SpanGeometry.GeomNumberSpan; m_iSpan++)
			{
				if (m_UC_BarProp.SideBarCounts[m_iSpan] == 0)
					m_UC_BarProp.SideBarCounts[m_iSpan] = step;
				double q = (double)m_UC_BarProp.SideBarCounts[m_iSpan] / step;
				int d = (int)q;
				if (d == 0) d = 1;
				if (d != q)
					m_UC_BarProp.SideBarCounts[m_iSpan] = d * step;
			}
		}

		/// <summary>
		/// Sets only the spinner's maximum; InitSpanSelector sets it to the span count again.
		/// </summary>
		public void SetSpanMaximum(int count)
		{
			updnSpan.Maximum = count;
		}

		/// <summary>
		/// Takes a zero-based index and shows it as the one-based spinner value, and does nothing
		/// before the panel is ready. Setting the spinner runs updnSpan_ValueChanged, which redraws
		/// for the new span; an unchanged value raises no event.
		/// </summary>
		public void SelectSpan(int index)
		{
			if (m_isReady)
			{
				m_isReady = false;
				updnSpan.Value = index + 1;
				m_isReady = true;
			}
		}

		/// <summary>
		/// Redraws the controls for the current span without changing it; CheckAllSpans calls it
		/// after each SelectSpan.
		/// </summary>
		public void ApplySpanChange()
		{
			RefreshSpanView();
		}

		public bool IsReady()
		{
			return m_isReady;
		}

		/// <summary>
		/// Adds a stored cover of the neighbouring span to the support position at m_iSpan. At the
		/// last support (GeomNumberSupp - 1) the full position is added, at support 0 it uses span
		/// 0's left cover plus the full position, and at inner supports half the position is added.
		/// Example: at inner support 2 with BottomLeftCover[1] 0.05 and position 0.3, the result is
		/// 0.05 + 0.15 = 0.2.
		/// </summary>
		public double GetSpanUpperPosition(int m_iSpan)
		{
			if (m_iSpan - 1 <= m_UC_BarProp.GetCount())
			{
				if (m_iSpan == m_BarAddProperties.SpanGeometry.GeomNumberSupp - 1)
				{
					return m_UC_BarProp.BottomLeftCover[m_iSpan - 1] + m_BarAddProperties.GetSupportPosition(m_iSpan);
				}
				else if (m_iSpan == 0)
				{
					return m_UC_BarProp.SpanLeftCover[m_iSpan] + m_BarAddProperties.GetSupportPosition(m_iSpan);
				}
				else
				{
					return (m_UC_BarProp.BottomLeftCover[m_iSpan - 1] + ((m_BarAddProperties.GetSupportPosition(m_iSpan) / 2)));
				}
			}
			return 0;
		}

		/// <summary>
		/// Same case split as GetSpanUpperPosition but uses right covers. At the last support and
		/// at inner supports it adds half the position; at support 0 it returns span 0's left cover
		/// plus the full position. Example: BottomRightCover[0] 0.04 and position 0.2 at inner
		/// support 1 give 0.14.
		/// </summary>
		public double GetSpanLowerPosition(int m_iSpan)
		{
			if (m_iSpan - 1 <= m_UC_BarProp.GetCount())
			{
				if (m_iSpan == m_BarAddProperties.SpanGeometry.GeomNumberSupp - 1)
				{
					return m_UC_BarProp.BottomRightCover[m_iSpan - 1] + (m_BarAddProperties.GetSupportPosition(m_iSpan) / 2);
				}
				else if (m_iSpan == 0)
				{
					return m_UC_BarProp.SpanLeftCover[m_iSpan] + m_BarAddProperties.GetSupportPosition(m_iSpan);
				}
				else
				{
					return (m_UC_BarProp.BottomRightCover[m_iSpan - 1] + (m_BarAddProperties.GetSupportPosition(m_iSpan) / 2));
				}
			}
			return 0;
		}

		/// <summary>
		/// Nonzero only at the last support, where it returns the right-side right cover of the
		/// span before it; every other support gives 0.
		/// </summary>
		public double GetSpanLoadLower(int m_iSpan)
		{
			if (m_iSpan - 1 <= m_UC_BarProp.GetCount())
			{
				if (m_iSpan == m_BarAddProperties.SpanGeometry.GeomNumberSupp - 1)
				{
					return m_UC_BarProp.BottomRightCover[m_iSpan - 1];
				}
				return 0;
			}
			return 0;
		}

		/// <summary>
		/// Nonzero only at support 0, where it returns span 0's left-side right cover.
		/// </summary>
		public double GetSpanLoadStart(int m_iSpan)
		{
			if (m_iSpan - 1 <= m_UC_BarProp.GetCount())
			{
				if (m_iSpan == 0)
				{
					return m_UC_BarProp.SpanRightCover[m_iSpan];
				}
				return 0;
			}
			return 0;
		}

		/// <summary>
		/// SideLeftCover holds half of what was entered in binder slot 2 (see
		/// OnParameterValueChanged); an entry of 0.3 reads back as 0.15.
		/// </summary>
		public double GetSpanLoadValue(int m_iSpan)
		{
			if (m_iSpan <= m_UC_BarProp.GetCount())
			{
				return m_UC_BarProp.SideLeftCover[m_iSpan];
			}
			return 0;
		}

		/// <summary>
		/// OnParameterValueChanged keeps SideRightCover equal to SideLeftCover.
		/// </summary>
		public double GetSpanLoadMirror(int m_iSpan)
		{
			if (m_iSpan <= m_UC_BarProp.GetCount())
			{
				return m_UC_BarProp.SideRightCover[m_iSpan];
			}
			return 0;
		}

		/// <summary>
		/// At support 0 reports span 0's left flag; at any other support it reports the right flag
		/// of the span before it, which CopyToPrevious keeps equal to the next span's left flag.
		/// </summary>
		public bool IsLeftBarEnabled(int m_iSpan)
		{
			if (m_iSpan - 1 <= m_UC_BarProp.GetCount())
			{
				if (m_iSpan == 0)
				{
					return m_UC_BarProp.SpanHasBars[m_iSpan];
				}
				else
				{
					return m_UC_BarProp.BottomHasBars[m_iSpan - 1];
				}
			}
			return false;
		}

		public bool IsSpanFlagged(int m_iSpan)
		{
			if (m_iSpan <= m_UC_BarProp.GetCount())
			{
				return m_UC_BarProp.SideHasBars[m_iSpan];
			}
			return false;
		}

		/// <summary>
		/// Rebuilds both image lists and all six combos. imageList1 and imageList2 each receive
		/// fourteen images in the same order, so one index picks a matching pair; UpdatePictures
		/// takes imageList1 when a side has bars and imageList2 when it has none.
		/// </summary>
		private void FillLists()
		{
			imageList1.Images.Clear();
			this.imageList2.Images.Clear();
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup11());
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAdd21());
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAdd31());
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAdd41());
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup51());
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup61());
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup71());
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAdd81());
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAdd91());
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup101());
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup111());
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup121());
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup131());
			imageList1.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup141());
			this.imageList2.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup12());
			this.imageList2.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAdd22());
			this.imageList2.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAdd32());
			this.imageList2.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAdd42());
			this.imageList2.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup52());
			this.imageList2.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup62());
			this.imageList2.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup72());
			this.imageList2.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAdd82());
			this.imageList2.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAdd92());
			this.imageList2.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup102());
			this.imageList2.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup112());
			this.imageList2.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup122());
			this.imageList2.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup132());
			this.imageList2.Images.Add(REX.DReinfBeam.Resources.Images.Images.BarsAddGroup142());

			// The material combos stay empty here; FillMaterialList fills them for each selected
			// bar.
			cboLeftBar.Items.Clear();
			cboLeftBarHook.Items.Clear();
			cboLeftBarMaterial.Items.Clear();
			cboRightBar.Items.Clear();
			cboRightBarHook.Items.Clear();
			cboRightBarMat.Items.Clear();
			// The diameter boxes stay disabled, because SetGroupEnabled never enables boxes tagged
			// UC_SectionDiam.
			cboLeftBarMaterial.Enabled = m_materialEditable;
			cboRightBarMat.Enabled = m_materialEditable;
			edDiam1.Enabled = false;
			edDiam3.Enabled = false;
			// Both sides get the same bar and hook lists, so a stored index means the same entry
			// on either side; CopyToPrevious and CopyToNext rely on this when they move indexes
			// between sides.
			ReadOnlyCollection<BarItem> barshapes = m_BarAddProperties.Results.GetSections();
			cboLeftBar.FillBars(barshapes);
			cboRightBar.FillBars(barshapes);

			ReadOnlyCollection<HookItem> hooks = m_BarAddProperties.Results.GetConnections();
			cboLeftBarHook.FillHooks(hooks);
			cboRightBarHook.FillHooks(hooks);
		}

		/// <summary>
		/// eEvent 1 is the left checkbox, 3 the right one, and 2 only asks for a refresh. The flag
		/// is stored for the current span and copied to the neighbour before the layout host is
		/// told; the combos and pictures are then synced again.
		/// </summary>
		private void OnBarToggled(int eEvent)
		{
			int Index = 0;
			if (TryGetCurrentIndex(out Index))
			{
				int nIndexEvents = LeftRightBarEvent;

				switch (eEvent)
				{
					case 1:
						m_UC_BarProp.SpanHasBars[Index] = chkLeftBar.Checked;
						CopyToPrevious(Index);
						if (m_isReady)
							((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(nIndexEvents, Index);
						break;

					case 2:
						if (m_isReady)
							((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(nIndexEvents, Index);
						break;

					case 3:
						m_UC_BarProp.BottomHasBars[Index] = chkRightBar.Checked;
						CopyToNext(Index);
						if (m_isReady)
							((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(nIndexEvents, Index);
						break;
				}
				// Clears or restores the combo selections of the toggled side; for event 2,
				// SyncComboSelection changes nothing.
				SyncComboSelection(eEvent);
				UpdatePictures(Index);
			}
		}

		/// <summary>
		/// Labels are first reset to the inner-span state and then overridden for end spans. The
		/// picture index is 1 for inner sides, 2 or 3 for ends with a nonzero support position, and
		/// 7 or 8 when that position is exactly 0. The filled list is used when the side has bars.
		/// </summary>
		private void UpdatePictures(int barIndex)
		{
			label34.Text = "L";
			label40.Text = "R";
			label42.Text = "L";
			label43.Text = "R";

			label6.Visible = true;
			label44.Visible = true;
			label34.Visible = true;
			label42.Visible = true;

			label11.Visible = false;
			label12.Visible = false;

			// Left side: GetSideKind gives 0 only for the first span, whose left support is at
			// barIndex.
			if (GetSideKind(0, barIndex) == 0)
			{
				if (m_BarAddProperties.GetSupportPosition(barIndex) == 0.0d)
				{
					if (m_UC_BarProp.SpanHasBars[barIndex])
						pictureBox1.BackgroundImage = imageList1.Images[7];
					else
						pictureBox1.BackgroundImage = imageList2.Images[7];
				}
				else
				{
					if (m_UC_BarProp.SpanHasBars[barIndex])
						pictureBox1.BackgroundImage = imageList1.Images[2];
					else
						pictureBox1.BackgroundImage = imageList2.Images[2];
				}
				label6.Visible = false;
				label34.Visible = false;
				label11.Visible = true;
				label40.Text = "a";
				groupBox1.Text = REX.DReinfBeam.Resources.Strings.Texts.FormTypeBarAddEL();
			}
			else if (GetSideKind(0, barIndex) == 1)
			{
				if (m_UC_BarProp.SpanHasBars[barIndex])
					pictureBox1.BackgroundImage = imageList1.Images[1];
				else
					pictureBox1.BackgroundImage = imageList2.Images[1];
				groupBox1.Text = REX.DReinfBeam.Resources.Strings.Texts.FormTypeBarAddL();
			}
			// Right side: gives 0 only for the last span, and the support checked is the one after
			// the span, at barIndex + 1.
			if (GetSideKind(1, barIndex) == 0)
			{
				if (m_BarAddProperties.GetSupportPosition(barIndex + 1) == 0.0d)
				{
					if (m_UC_BarProp.BottomHasBars[barIndex])
						pictureBox3.BackgroundImage = imageList1.Images[8];
					else
						pictureBox3.BackgroundImage = imageList2.Images[8];
				}
				else
				{
					if (m_UC_BarProp.BottomHasBars[barIndex])
						pictureBox3.BackgroundImage = imageList1.Images[3];
					else
						pictureBox3.BackgroundImage = imageList2.Images[3];
				}
				label44.Visible = false;
				label42.Visible = false;
				label12.Visible = true;
				label43.Text = "b";
				groupBox3.Text = REX.DReinfBeam.Resources.Strings.Texts.FormTypeBarAddER();
			}
			else if (GetSideKind(1, barIndex) == 1)
			{
				if (m_UC_BarProp.BottomHasBars[barIndex])
					pictureBox3.BackgroundImage = imageList1.Images[1];
				else
					pictureBox3.BackgroundImage = imageList2.Images[1];
				groupBox3.Text = REX.DReinfBeam.Resources.Strings.Texts.FormTypeBarAddR();
			}
		}

		/// <summary>
		/// Clamps m_iCurrentSpan to 1 through GeomNumberSpan, then sets the spinner's bounds and
		/// value. Example: with 3 spans, a stored 0 becomes 1 and a stored 5 becomes 3. Any
		/// exception from the three spinner assignments is swallowed, which can leave the spinner
		/// partly updated.
		/// </summary>
		private void InitSpanSelector()
		{
			edSpanLen.Enabled = false;
			m_iCurrentSpan = m_iCurrentSpan > 0 ? m_iCurrentSpan : 1;
			m_iCurrentSpan = m_iCurrentSpan <= m_BarAddProperties.SpanGeometry.GeomNumberSpan ? m_iCurrentSpan : m_BarAddProperties.SpanGeometry.GeomNumberSpan;
			try
			{
				updnSpan.Minimum = 1;
				updnSpan.Maximum = m_BarAddProperties.SpanGeometry.GeomNumberSpan;
				// Setting the value runs updnSpan_ValueChanged, which redraws the panel when the
				// value actually changes.
				updnSpan.Value = m_iCurrentSpan;
			}
			catch (System.Exception)
			{
			}
		}

		/// <summary>
		/// Enables or greys out a group's controls and recurses into nested containers. Spinners
		/// and labels change their state and colours; edit boxes tagged UC_SectionDiam are never
		/// enabled here. Combos with a Tag get their colour in every case but follow bVal only when
		/// m_materialEditable is set.
		/// </summary>
		private void SetGroupEnabled(System.Windows.Forms.Control.ControlCollection controls, bool bVal)
		{
			foreach (Control oControl in controls)
			{
				EditBox oEdit = oControl as EditBox;
				NumericUpDown oUpDown = oControl as NumericUpDown;
				if (oUpDown != null)
				{
					if (bVal)
					{
						oUpDown.Enabled = bVal;
						oUpDown.BackColor = SystemColors.Window;
					}
					else
					{
						oUpDown.Enabled = bVal;
						oUpDown.BackColor = SystemColors.Control;
					}
				}
				else if (oEdit != null)
				{
					oEdit.OnDisableAction = EditBox.EOnDisable.DISABLE;
					// Diameter boxes keep the disabled state from FillLists and only switch their
					// disable action to CLEAR when bVal is true; the other boxes follow bVal.
					if (oEdit.Tag.ToString() != "UC_SectionDiam")
						oEdit.Enabled = bVal;
					else if (bVal)
						oEdit.OnDisableAction = EditBox.EOnDisable.CLEAR;
				}
				Label oLabel = oControl as Label;
				if (oLabel != null)
				{
					if (bVal)
					{
						oLabel.ForeColor = System.Drawing.SystemColors.ControlText;
					}
					else
					{
						oLabel.ForeColor = System.Drawing.SystemColors.ControlDark;
					}
				}

				ComboBox oCombo = oControl as ComboBox;
				if (oCombo != null)
				{
					// Only the material combos carry a Tag ("Material"), so this branch handles
					// them alone.
					if (oCombo.Tag != null)
					{
						if (bVal)
						{
							oCombo.BackColor = SystemColors.Window;
						}
						else
						{
							oCombo.BackColor = SystemColors.Control;
						}
						if (m_materialEditable)
						{
							oCombo.Enabled = bVal;
						}
					}
					else
					{
						if (bVal)
						{
							oCombo.Enabled = bVal;
							oCombo.BackColor = SystemColors.Window;
						}
						else
						{
							oCombo.Enabled = bVal;
							oCombo.BackColor = SystemColors.Control;
						}
					}
				}
				if (oControl.Controls.Count > 0)
				{
					SetGroupEnabled(oControl.Controls, bVal);
				}
			}
		}

		/// <summary>
		/// Refills compMatList from the bar selected in list and writes that bar's diameter into
		/// binder slot compID (6 for left, 8 for right). With no section results, the diameter
		/// written is 0 and the list stays empty. compMat is passed to SelectMaterial; if nothing
		/// ends up selected, the first entry is chosen, which runs the material combo's own
		/// handler.
		/// </summary>
		private void FillMaterialList(BarComboBox list, BarComboBox compMatList, MaterialItem compMat, int compID)
		{
			BarItem selBarShape = list.SelectedObject() as BarItem;
			// Cleared even when no bar is selected, so turning a side off, which sets the bar
			// combo to -1, leaves its material combo empty.
			compMatList.Items.Clear();
			if (selBarShape != null)
			{
				double thickness = 0;
				if (m_BarAddProperties.Results.SectionCount() > 0)
				{
					thickness = selBarShape.GetDiameter();
					compMatList.FillMaterials(selBarShape.GetMaterials());

				}
				m_compControlE.SetValue(compID, thickness);
				if ((compMat != null) && (compMatList.Items.Count > 0))
				{
					compMatList.SelectMaterial(compMat);
				}

				if ((compMatList.SelectedObject() == null) && (compMatList.Items.Count > 0))
				{
					compMatList.SelectedIndex = 0;
				}
			}
		}

		/// <summary>
		/// Sets all three counts of span index to 1 and rebuilds the six object arrays by selecting
		/// each stored index in its combo and reading the entry back, then applies the concrete
		/// settings. Each SelectedIndex assignment can raise that combo's handler, which works on
		/// the current span and not on index.
		/// </summary>
		public void ResetBarDefaults(int index)
		{
			m_UC_BarProp.SpanBarCounts[index] = 1;
			m_UC_BarProp.SideBarCounts[index] = 1;
			m_UC_BarProp.BottomBarCounts[index] = 1;
			this.cboLeftBar.SelectedIndex = m_UC_BarProp.SpanBarIndexes[index];
			m_UC_BarProp.SpanBarSets[index] = (this.cboLeftBar.SelectedObject() as BarItem);
			this.cboRightBar.SelectedIndex = m_UC_BarProp.BottomBarIndexes[index];
			m_UC_BarProp.BottomBarSets[index] = (this.cboRightBar.SelectedObject() as BarItem);
			this.cboLeftBarMaterial.SelectedIndex = m_UC_BarProp.SpanBarStyles[index];
			m_UC_BarProp.SpanStirrupSets[index] = (this.cboLeftBarMaterial.SelectedObject() as MaterialItem);
			this.cboRightBarMat.SelectedIndex = m_UC_BarProp.LinkStyles[index];
			m_UC_BarProp.BottomStirrupSets[index] = (this.cboRightBarMat.SelectedObject() as MaterialItem);
			this.cboLeftBarHook.SelectedIndex = m_UC_BarProp.TopBarIndexes[index];
			m_UC_BarProp.SpanBarGroups[index] = (this.cboLeftBarHook.SelectedObject() as HookItem);
			this.cboRightBarHook.SelectedIndex = m_UC_BarProp.MiddleBarIndexes[index];
			m_UC_BarProp.BottomBarGroups[index] = (this.cboRightBarHook.SelectedObject() as HookItem);
			m_UC_BarProp.SetDesignSettingValues(index, m_BarAddProperties.Concrete.MiddleSpacing, m_BarAddProperties.Concrete.SpanBarSet);
		}

		/// <summary>
		/// Walks every span through the spinner and checks the sides that face another span: the
		/// right side of the first span, the left side of the last, and both for inner spans. With
		/// 3 spans, span 0 gets its right side, span 1 both sides and span 2 its left side; with a
		/// single span, only the right side is checked. Each checkbox change runs its handler,
		/// which stores, copies and refreshes.
		/// </summary>
		public void CheckAllSpans()
		{
			int tempSpan = m_iCurrentSpan;
			for (int itSpan = 0; itSpan < updnSpan.Maximum; itSpan = itSpan + 1)
			{
				SelectSpan(itSpan);
				ApplySpanChange();

				if (itSpan == 0)
				{
					chkRightBar.Checked = true;
				}
				else if (itSpan == (updnSpan.Maximum - 1))
				{
					chkLeftBar.Checked = true;
				}
				else
				{
					chkLeftBar.Checked = true;
					chkRightBar.Checked = true;
				}
			}
			// The stored index, the spinner and the displayed span are restored to the span that
			// was selected before the loop.
			SelectSpan(tempSpan - 1);
			// tempSpan is one-based, hence the -1 for SelectSpan; m_iCurrentSpan is also set
			// directly, because SelectSpan does nothing while m_isReady is false.
			m_iCurrentSpan = tempSpan;
			ApplySpanChange();
		}

		/// <summary>
		/// Stores the binder value for ids 0 to 4 in the current span; other ids store nothing and
		/// leave m_valueEdited false. Left-side ids 0 and 1 are copied to the previous span, and
		/// right-side ids 3 and 4 to the next span.
		/// </summary>
		private void OnParameterValueChanged(object sender, System.Int32 bEvent, System.String strValue)
		{
			m_valueEdited = false;
			int Index = 0;
			if (TryGetCurrentIndex(out Index))
			{
				switch (bEvent)
				{
					case 0:
						m_UC_BarProp.SpanLeftCover[Index] = m_compControlE.GetValue(bEvent);
						CopyToPrevious(Index);
						m_valueEdited = true;
						break;

					case 1:
						m_UC_BarProp.SpanRightCover[Index] = m_compControlE.GetValue(bEvent);
						CopyToPrevious(Index);
						m_valueEdited = true;
						break;

					case 2:
						// The slot 2 value is split evenly into the two side covers: an entry of
						// 0.3 stores 0.15 on each.
						m_UC_BarProp.SideLeftCover[Index] = (m_compControlE.GetValue(bEvent) / 2);
						m_UC_BarProp.SideRightCover[Index] = m_UC_BarProp.SideLeftCover[Index];
						m_valueEdited = true;
						break;

					case 3:
						m_UC_BarProp.BottomLeftCover[Index] = m_compControlE.GetValue(bEvent);
						CopyToNext(Index);
						m_valueEdited = true;
						break;

					case 4:
						m_UC_BarProp.BottomRightCover[Index] = m_compControlE.GetValue(bEvent);
						CopyToNext(Index);
						m_valueEdited = true;
						break;
				}
			}
		}

		/// <summary>
		/// All nine ids run the same check: the layout is refreshed for the current span only when
		/// the panel is ready and OnParameterValueChanged has just stored a value. The flag is then
		/// cleared, so a later edit needs a newly stored value.
		/// </summary>
		private void OnParameterEdited(object sender, System.Int32 bEvent)
		{
			int Index = 0;
			if (TryGetCurrentIndex(out Index))
			{
				switch (bEvent)
				{
					case 0:
						if (m_isReady && m_valueEdited)
							((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(LeftRightBarEvent, Index);
						break;

					case 1:
						if (m_isReady && m_valueEdited)
							((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(LeftRightBarEvent, Index);
						break;

					case 2:
						if (m_isReady && m_valueEdited)
							((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(LeftRightBarEvent, Index);
						break;

					case 3:
						if (m_isReady && m_valueEdited)
							((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(LeftRightBarEvent, Index);
						break;

					case 4:
						if (m_isReady && m_valueEdited)
							((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(LeftRightBarEvent, Index);
						break;

					case 5:
						if (m_isReady && m_valueEdited)
							((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(LeftRightBarEvent, Index);
						break;

					case 6:
						if (m_isReady && m_valueEdited)
							((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(LeftRightBarEvent, Index);
						break;

					case 7:
						if (m_isReady && m_valueEdited)
							((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(LeftRightBarEvent, Index);
						break;

					case 8:
						if (m_isReady && m_valueEdited)
							((BeamReinforcementExtension)ThisExtension).GetLayoutHost().SetRegionValue(LeftRightBarEvent, Index);
						break;
				}
				m_valueEdited = false;
			}
		}

		/// <summary>
		/// Takes the one-based spinner value as the current span and redraws the panel. It then
		/// passes the zero-based span to the bars control and the section viewer, and refreshes the
		/// layout region only when the current layout is named L5. Values of 0 or less are ignored.
		/// The handler always ends with m_isReady true, even if it was false before.
		/// </summary>
		private void updnSpan_ValueChanged(object sender, System.EventArgs e)
		{
			int Index = Convert.ToInt32(updnSpan.Value);
			if (Index > 0)
			{
				m_iCurrentSpan = Index;
				m_isReady = false;
				RefreshSpanView();
				BeamReinforcementExtension thisExtension = (BeamReinforcementExtension)ThisExtension;
				SectionDrawPanel mainDlg = thisExtension.GetLayoutHost();
				thisExtension.GetBarsControl().SelectSpan(m_iCurrentSpan - 1);
				thisExtension.GetGeomSectionControl().SetCurrentSpanOnViewer(m_iCurrentSpan - 1);
				if (thisExtension.Layout.Current.Name == "L5")
				{
					mainDlg.SetRegionValue(LeftRightBarEvent, m_iCurrentSpan - 1);
				}
				m_isReady = true;
			}
		}

		/// <summary>
		/// Stores the left count of the current span and copies it into the previous span's right
		/// count.
		/// </summary>
		private void updnLeftBar_ValueChanged(object sender, System.EventArgs e)
		{
			int Index = 0;
			if (TryGetCurrentIndex(out Index))
			{
				m_UC_BarProp.SpanBarCounts[Index] = Convert.ToInt32(updnLeftBar.Value);
				CopyToPrevious(Index);
			}
		}

		/// <summary>
		/// The right count is copied into the next span's left count.
		/// </summary>
		private void updnRightBar_ValueChanged(object sender, System.EventArgs e)
		{

			int Index = 0;
			if (TryGetCurrentIndex(out Index))
			{
				m_UC_BarProp.BottomBarCounts[Index] = Convert.ToInt32(updnRightBar.Value);
				CopyToNext(Index);
			}
		}

		/// <summary>
		/// The group is greyed out or enabled first, then the flag is stored and the view
		/// refreshed.
		/// </summary>
		private void chkLeftBar_CheckedChanged(object sender, System.EventArgs e)
		{
			SetGroupEnabled(groupBox1.Controls, chkLeftBar.Checked);
			OnBarToggled(1);
		}

		private void chkRightBar_CheckedChanged(object sender, System.EventArgs e)
		{
			SetGroupEnabled(groupBox3.Controls, chkRightBar.Checked);
			OnBarToggled(3);
		}

		/// <summary>
		/// A selection of -1, which SyncComboSelection sets when the side is off, stores nothing.
		/// </summary>
		private void cboLeftBarHook_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			int Index = 0;
			if (TryGetCurrentIndex(out Index))
			{
				if (cboLeftBarHook.SelectedIndex >= 0)
				{
					m_UC_BarProp.TopBarIndexes[Index] = cboLeftBarHook.SelectedIndex;
					m_UC_BarProp.SpanBarGroups[Index] = GetSelectedLeftHook(Index);
					CopyToPrevious(Index);
				}
			}
		}

		/// <summary>
		/// A bar change refills the material list and the diameter in slot 6 before copying, so the
		/// copy below includes the material the refill picked through the material combo's handler.
		/// </summary>
		private void cboLeftBar_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			int Index = 0;
			if (TryGetCurrentIndex(out Index))
			{
				if (cboLeftBar.SelectedIndex >= 0)
				{
					m_UC_BarProp.SpanBarIndexes[Index] = cboLeftBar.SelectedIndex;
					m_UC_BarProp.SpanBarSets[Index] = GetSelectedLeftBar(Index);
					FillMaterialList(cboLeftBar, cboLeftBarMaterial, m_UC_BarProp.SpanStirrupSets[Index], 6);
					CopyToPrevious(Index);
				}
				else
				{
					// With no bar selected, the material list is only cleared.
					FillMaterialList(cboLeftBar, cboLeftBarMaterial, m_UC_BarProp.SpanStirrupSets[Index], 6);
				}
			}
		}

		/// <summary>
		/// Right hook index goes to MiddleBarIndexes and is copied into the next span's left hook.
		/// </summary>
		private void cboRightBarHook_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			int Index = 0;
			if (TryGetCurrentIndex(out Index))
			{
				if (cboRightBarHook.SelectedIndex >= 0)
				{
					m_UC_BarProp.MiddleBarIndexes[Index] = cboRightBarHook.SelectedIndex;
					m_UC_BarProp.BottomBarGroups[Index] = GetSelectedRightHook(Index);
					CopyToNext(Index);
				}
			}
		}

		/// <summary>
		/// Same flow as the left bar combo, using diameter slot 8 and copying to the next span.
		/// </summary>
		private void cboRightBar_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			int Index = 0;
			if (TryGetCurrentIndex(out Index))
			{
				if (cboRightBar.SelectedIndex >= 0)
				{
					m_UC_BarProp.BottomBarIndexes[Index] = cboRightBar.SelectedIndex;
					m_UC_BarProp.BottomBarSets[Index] = GetSelectedRightBar(Index);
					FillMaterialList(cboRightBar, cboRightBarMat, m_UC_BarProp.BottomStirrupSets[Index], 8);
					CopyToNext(Index);
				}
				else
				{
					FillMaterialList(cboRightBar, cboRightBarMat, m_UC_BarProp.BottomStirrupSets[Index], 8);
				}
			}
		}

		/// <summary>
		/// Stores both the index and the MaterialItem; ResetBarDefaults rebuilds the item from
		/// SpanBarStyles.
		/// </summary>
		private void cboLeftBarMaterial_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			int Index = 0;
			if (TryGetCurrentIndex(out Index))
			{
				if (cboLeftBarMaterial.SelectedIndex >= 0)
				{
					m_UC_BarProp.SpanBarStyles[Index] = cboLeftBarMaterial.SelectedIndex;
					m_UC_BarProp.SpanStirrupSets[Index] = GetSelectedLeftMaterial(Index);
					// The left-end material change is pushed to the previous span.
					CopyToPrevious(Index);
				}
			}
		}

		/// <summary>
		/// The right material index goes to LinkStyles, and the item is copied to the next span's
		/// left side.
		/// </summary>
		private void cboRightBarMat_SelectedIndexChanged(object sender, System.EventArgs e)
		{
			int Index = 0;
			if (TryGetCurrentIndex(out Index))
			{
				if (cboRightBarMat.SelectedIndex >= 0)
				{
					m_UC_BarProp.LinkStyles[Index] = cboRightBarMat.SelectedIndex;
					m_UC_BarProp.BottomStirrupSets[Index] = GetSelectedRightMaterial(Index);
					CopyToNext(Index);
				}
			}
		}

		/// <summary>
		/// Loads the current span's counts, covers, combo selections and checkboxes into the
		/// controls after updating the design settings with the stirrup spacing. A count outside
		/// the spinner's bounds is not shown, so the previous value stays; setting a count runs the
		/// spinner handler, which copies it to the neighbour.
		/// </summary>
		private void RefreshSpanView()
		{
			int Index = 0;
			if (TryGetCurrentIndex(out Index))
			{
				StirrupSettingsControl stirrupControl = ((BeamReinforcementExtension)ThisExtension).GetBeamControl();
				if ((m_UC_BarProp.SpanBarCounts[Index] >= updnLeftBar.Minimum) && (m_UC_BarProp.SpanBarCounts[Index] <= updnLeftBar.Maximum))
					updnLeftBar.Value = m_UC_BarProp.SpanBarCounts[Index];
				if ((m_UC_BarProp.BottomBarCounts[Index] >= updnRightBar.Minimum) && (m_UC_BarProp.BottomBarCounts[Index] <= updnRightBar.Maximum))
					updnRightBar.Value = m_UC_BarProp.BottomBarCounts[Index];

				// A spacing below 1E-05, including 0, is replaced by DefaultUnitFactor, and that
				// value is used for the design settings and for every limit check below.
				double R = stirrupControl.GetSpacingValue();
				if (R < 1E-05)
					R = m_BarAddProperties.DefaultUnitFactor;
				m_UC_BarProp.SetDesignSettingValues(Index, R, stirrupControl.GetMainBarItem());

				double eventValue = 0;
				double eventLimitValue = 0;
				//ERROR MARGINS
				eventValue = m_UC_BarProp.GetMaximalCoverPlateSup1(Index, R);
				eventLimitValue = m_UC_BarProp.Get_xLengthLeft(Index, R);
				if (eventValue < eventLimitValue)
					m_compControlE.MarkBelowLimit(0, true, eventValue);
				eventValue = m_UC_BarProp.GetMaximalPocketOffsetRight(Index, R);
				eventLimitValue = m_UC_BarProp.GetMaximalPocketOffsetLeft(Index, R, stirrupControl.GetMainBarItem());
				if (eventValue < eventLimitValue)
				{
					m_compControlE.MarkBelowLimit(1, true, eventValue);
					m_compControlE.SetLowerLimit(1, true, eventLimitValue);
				}
				eventValue = m_UC_BarProp.GetMinOffsetSupportPlateSup2(Index, R);
				eventLimitValue = m_UC_BarProp.Get_xLengthRight(Index, R);
				if (eventValue < eventLimitValue)
				{
					m_compControlE.MarkBelowLimit(2, true, eventValue);
					m_compControlE.SetLowerLimit(2, true, eventLimitValue);
				}
				eventValue = m_UC_BarProp.GetMaxOffsetPlateSup1(Index, R);
				eventLimitValue = m_UC_BarProp.Get_xLengthSpan(Index, R);
				if (eventValue < eventLimitValue)
				{
					m_compControlE.MarkBelowLimit(3, true, eventValue);
				}
				eventValue = m_UC_BarProp.GetMaxOffsetPocketSup2(Index, R);
				eventLimitValue = m_UC_BarProp.Get_xMinimalLengthRight(Index, R, stirrupControl.GetMainBarItem());
				if (eventValue < eventLimitValue)
				{
					m_compControlE.MarkBelowLimit(4, true, eventValue);
					m_compControlE.SetLowerLimit(4, true, eventLimitValue);
				}

				//VALUES
				m_compControlE.SetValue(0, m_UC_BarProp.SpanLeftCover[Index]);
				m_compControlE.SetValue(1, m_UC_BarProp.SpanRightCover[Index]);
				m_compControlE.SetValue(3, m_UC_BarProp.BottomLeftCover[Index]);
				m_compControlE.SetValue(4, m_UC_BarProp.BottomRightCover[Index]);
				// Slot 5, the span length box, shows GetSpanSupportValue for the span; slot 2 is
				// not reloaded here.
				m_compControlE.SetValue(5, m_BarAddProperties.GetSpanSupportValue(Index));

				// Combos are synced before the checkboxes: a checkbox that changes runs
				// OnBarToggled, which syncs its side again, while an unchanged checkbox raises no
				// event.
				SyncComboSelection(1);
				SyncComboSelection(2);
				SyncComboSelection(3);
				chkLeftBar.Checked = m_UC_BarProp.SpanHasBars[Index];
				chkRightBar.Checked = m_UC_BarProp.BottomHasBars[Index];
				UpdatePictures(Index);
			}
		}

		/// <summary>
		/// For event 1 (left) or 3 (right), selects the stored hook and bar indexes when that side
		/// has bars, skipping any index beyond the list; otherwise it clears both selections to -1.
		/// Any other event changes nothing.
		/// </summary>
		private void SyncComboSelection(int eEvent)
		{

			int Index = 0;
			if (TryGetCurrentIndex(out Index))
			{
				if (m_UC_BarProp.SpanHasBars[Index] && (eEvent == 1))
				{
					if (m_UC_BarProp.TopBarIndexes[Index] < this.cboLeftBarHook.Items.Count)
					{
						this.cboLeftBarHook.SelectedIndex = m_UC_BarProp.TopBarIndexes[Index];
					}
					if (m_UC_BarProp.SpanBarIndexes[Index] < this.cboLeftBar.Items.Count)
					{
						this.cboLeftBar.SelectedIndex = m_UC_BarProp.SpanBarIndexes[Index];
					}
				}
				else if (eEvent == 1)
				{
					this.cboLeftBarHook.SelectedIndex = -1;
					this.cboLeftBar.SelectedIndex = -1;
				}

				if (m_UC_BarProp.BottomHasBars[Index] && (eEvent == 3))
				{
					if (m_UC_BarProp.MiddleBarIndexes[Index] < this.cboRightBarHook.Items.Count)
					{
						this.cboRightBarHook.SelectedIndex = m_UC_BarProp.MiddleBarIndexes[Index];
					}
					if (m_UC_BarProp.BottomBarIndexes[Index] < this.cboRightBar.Items.Count)
					{
						this.cboRightBar.SelectedIndex = m_UC_BarProp.BottomBarIndexes[Index];
					}
				}
				else if (eEvent == 3)
				{
					this.cboRightBarHook.SelectedIndex = -1;
					this.cboRightBar.SelectedIndex = -1;
				}
			}
		}

		/// <summary>
		/// Converts the one-based current span into an array index, so span 3 gives index 2.
		/// Returns false when no span is selected, and every caller then skips its work.
		/// </summary>
		public bool TryGetCurrentIndex(out int Index)
		{
			Index = m_iCurrentSpan - 1;
			if (0 <= Index)
				return true;
			return false;
		}

		/// <summary>
		/// Returns 0 for a side at an end of the beam (the left side of the first span or the right
		/// side of the last) and 1 otherwise; an unknown side gives 0.
		/// </summary>
		private byte GetSideKind(byte eSide, int barIndex)
		{
			switch (eSide)
			{
				case 0:
					if (barIndex == 0)
					{
						return 0;//LEFT END
					}
					return 1; //OTHER
				case 1:
					if (barIndex == (m_BarAddProperties.SpanGeometry.GeomNumberSpan - 1))
					{
						return 0; //RIGHT END
					}
					return 1; //OTHER
				default:
					return 0;
			}
		}

		/// <summary>
		/// Copies the left-side flag, combo indexes, count, covers and objects of span Index into
		/// the right-side arrays of span Index - 1. Nothing happens for the first span, and the
		/// style indexes (SpanBarStyles, LinkStyles) are not copied.
		/// </summary>
		private void CopyToPrevious(int Index)//COPY CURRENT TO PREVIOUS
		{
			if (Index != 0)
			{
				m_UC_BarProp.BottomHasBars[Index - 1] = m_UC_BarProp.SpanHasBars[Index];
				m_UC_BarProp.BottomBarIndexes[Index - 1] = m_UC_BarProp.SpanBarIndexes[Index];
				m_UC_BarProp.MiddleBarIndexes[Index - 1] = m_UC_BarProp.TopBarIndexes[Index];
				m_UC_BarProp.BottomBarCounts[Index - 1] = m_UC_BarProp.SpanBarCounts[Index];
				m_UC_BarProp.BottomLeftCover[Index - 1] = m_UC_BarProp.SpanLeftCover[Index];
				m_UC_BarProp.BottomRightCover[Index - 1] = m_UC_BarProp.SpanRightCover[Index];
				m_UC_BarProp.BottomBarGroups[Index - 1] = m_UC_BarProp.SpanBarGroups[Index];
				m_UC_BarProp.BottomBarSets[Index - 1] = m_UC_BarProp.SpanBarSets[Index];
				m_UC_BarProp.BottomStirrupSets[Index - 1] = m_UC_BarProp.SpanStirrupSets[Index];
			}
		}

		/// <summary>
		/// Mirror of CopyToPrevious: copies the right side of span Index into the left side of span
		/// Index + 1, and is skipped for the last span (Index &gt;= GetCount() - 1).
		/// </summary>
		private void CopyToNext(int Index)//COPY CURRENT TO NEXT
		{
			if (Index < m_UC_BarProp.GetCount() - 1)
			{
				m_UC_BarProp.SpanHasBars[Index + 1] = m_UC_BarProp.BottomHasBars[Index];
				m_UC_BarProp.SpanBarIndexes[Index + 1] = m_UC_BarProp.BottomBarIndexes[Index];
				m_UC_BarProp.TopBarIndexes[Index + 1] = m_UC_BarProp.MiddleBarIndexes[Index];
				m_UC_BarProp.SpanBarCounts[Index + 1] = m_UC_BarProp.BottomBarCounts[Index];
				m_UC_BarProp.SpanLeftCover[Index + 1] = m_UC_BarProp.BottomLeftCover[Index];
				m_UC_BarProp.SpanRightCover[Index + 1] = m_UC_BarProp.BottomRightCover[Index];
				m_UC_BarProp.SpanBarGroups[Index + 1] = m_UC_BarProp.BottomBarGroups[Index];
				m_UC_BarProp.SpanBarSets[Index + 1] = m_UC_BarProp.BottomBarSets[Index];
				m_UC_BarProp.SpanStirrupSets[Index + 1] = m_UC_BarProp.BottomStirrupSets[Index];
			}
		}

		/// <summary>
		/// Disposes the designer container, which owns both image lists, before the base control.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		/// <summary>
		/// Designer layout: the left group (groupBox1), the right group (groupBox3) and the span
		/// group (groupBox4), with handlers wired for the spinners, checkboxes and combos. Both
		/// checkboxes start checked, and both count spinners are read-only, so their counts change
		/// only through the arrows or code.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(BarsAddUserControl));
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.edLr1 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edLl1 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edDiam1 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.label11 = new System.Windows.Forms.Label();
			this.label6 = new System.Windows.Forms.Label();
			this.label41 = new System.Windows.Forms.Label();
			this.label40 = new System.Windows.Forms.Label();
			this.label13 = new System.Windows.Forms.Label();
			this.label34 = new System.Windows.Forms.Label();
			this.label23 = new System.Windows.Forms.Label();
			this.updnLeftBar = new System.Windows.Forms.NumericUpDown();
			this.chkLeftBar = new System.Windows.Forms.CheckBox();
			this.pictureBox1 = new Autodesk.REX.Controls.REXPictureBox();
			this.label5 = new System.Windows.Forms.Label();
			this.label4 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.label1 = new System.Windows.Forms.Label();
			this.label3 = new System.Windows.Forms.Label();
			this.cboLeftBarMaterial = new BarComboBox();
			this.cboLeftBar = new BarComboBox();
			this.cboLeftBarHook = new BarComboBox();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.edLr3 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edLl3 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.edDiam3 = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.label12 = new System.Windows.Forms.Label();
			this.label45 = new System.Windows.Forms.Label();
			this.label44 = new System.Windows.Forms.Label();
			this.label43 = new System.Windows.Forms.Label();
			this.label42 = new System.Windows.Forms.Label();
			this.label39 = new System.Windows.Forms.Label();
			this.label25 = new System.Windows.Forms.Label();
			this.updnRightBar = new System.Windows.Forms.NumericUpDown();
			this.chkRightBar = new System.Windows.Forms.CheckBox();
			this.pictureBox3 = new Autodesk.REX.Controls.REXPictureBox();
			this.label26 = new System.Windows.Forms.Label();
			this.label27 = new System.Windows.Forms.Label();
			this.label28 = new System.Windows.Forms.Label();
			this.label29 = new System.Windows.Forms.Label();
			this.label30 = new System.Windows.Forms.Label();
			this.cboRightBarMat = new BarComboBox();
			this.cboRightBar = new BarComboBox();
			this.cboRightBarHook = new BarComboBox();
			this.imageList1 = new System.Windows.Forms.ImageList(this.components);
			this.groupBox4 = new System.Windows.Forms.GroupBox();
			this.rexIndexLabel1 = new REX.Common.Engine.Controls.REXIndexLabel();
			this.edLpMax = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.label22 = new System.Windows.Forms.Label();
			this.rilSpanLen = new REX.Common.Engine.Controls.REXIndexLabel();
			this.edSpanLen = new Autodesk.REX.Controls.CREXEditbox.EditBox();
			this.label35 = new System.Windows.Forms.Label();
			this.label31 = new System.Windows.Forms.Label();
			this.updnSpan = new System.Windows.Forms.NumericUpDown();
			this.imageList2 = new System.Windows.Forms.ImageList(this.components);
			this.groupBox1.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.updnLeftBar)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
			this.groupBox3.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.updnRightBar)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).BeginInit();
			this.groupBox4.SuspendLayout();
			((System.ComponentModel.ISupportInitialize)(this.updnSpan)).BeginInit();
			this.SuspendLayout();
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.edLr1);
			this.groupBox1.Controls.Add(this.edLl1);
			this.groupBox1.Controls.Add(this.edDiam1);
			this.groupBox1.Controls.Add(this.label11);
			this.groupBox1.Controls.Add(this.label6);
			this.groupBox1.Controls.Add(this.label41);
			this.groupBox1.Controls.Add(this.label40);
			this.groupBox1.Controls.Add(this.label13);
			this.groupBox1.Controls.Add(this.label34);
			this.groupBox1.Controls.Add(this.label23);
			this.groupBox1.Controls.Add(this.updnLeftBar);
			this.groupBox1.Controls.Add(this.chkLeftBar);
			this.groupBox1.Controls.Add(this.pictureBox1);
			this.groupBox1.Controls.Add(this.label5);
			this.groupBox1.Controls.Add(this.label4);
			this.groupBox1.Controls.Add(this.label2);
			this.groupBox1.Controls.Add(this.label1);
			this.groupBox1.Controls.Add(this.label3);
			this.groupBox1.Controls.Add(this.cboLeftBarMaterial);
			this.groupBox1.Controls.Add(this.cboLeftBar);
			this.groupBox1.Controls.Add(this.cboLeftBarHook);
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// edLr1
			// 
			this.edLr1.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edLr1.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edLr1.CorrectValue = "";
			this.edLr1.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NUMERIC;
			this.edLr1.Epsilon = 0;
			this.edLr1.InvalidCharacters = "";
			resources.ApplyResources(this.edLr1, "edLr1");
			this.edLr1.Name = "edLr1";
			this.edLr1.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.CLEAR;
			this.edLr1.RangeMax = 0;
			this.edLr1.RangeMin = 0;
			this.edLr1.RememberCorrect = true;
			this.edLr1.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FR_2;
			this.edLr1.RoundingIncrement = 0.01D;
			this.edLr1.Separator = ".";
			this.edLr1.Tag = "UC_StructureDim";
			// 
			// edLl1
			// 
			this.edLl1.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edLl1.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edLl1.CorrectValue = "";
			this.edLl1.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NUMERIC;
			this.edLl1.Epsilon = 0;
			this.edLl1.InvalidCharacters = "";
			resources.ApplyResources(this.edLl1, "edLl1");
			this.edLl1.Name = "edLl1";
			this.edLl1.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.CLEAR;
			this.edLl1.RangeMax = 0;
			this.edLl1.RangeMin = 0;
			this.edLl1.RememberCorrect = true;
			this.edLl1.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FR_2;
			this.edLl1.RoundingIncrement = 0.01D;
			this.edLl1.Separator = ".";
			this.edLl1.Tag = "UC_StructureDim";
			// 
			// edDiam1
			// 
			this.edDiam1.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edDiam1.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edDiam1.CorrectValue = "";
			this.edDiam1.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NUMERIC;
			this.edDiam1.Epsilon = 0;
			this.edDiam1.InvalidCharacters = "";
			resources.ApplyResources(this.edDiam1, "edDiam1");
			this.edDiam1.Name = "edDiam1";
			this.edDiam1.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.CLEAR;
			this.edDiam1.RangeMax = 0;
			this.edDiam1.RangeMin = 0;
			this.edDiam1.RememberCorrect = true;
			this.edDiam1.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FR_2;
			this.edDiam1.RoundingIncrement = 0.01D;
			this.edDiam1.Separator = ".";
			this.edDiam1.Tag = "UC_SectionDiam";
			// 
			// label11
			// 
			resources.ApplyResources(this.label11, "label11");
			this.label11.Name = "label11";
			// 
			// label6
			// 
			resources.ApplyResources(this.label6, "label6");
			this.label6.Name = "label6";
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
			// label13
			// 
			resources.ApplyResources(this.label13, "label13");
			this.label13.Name = "label13";
			// 
			// label34
			// 
			resources.ApplyResources(this.label34, "label34");
			this.label34.Name = "label34";
			// 
			// label23
			// 
			resources.ApplyResources(this.label23, "label23");
			this.label23.Name = "label23";
			// 
			// updnLeftBar
			// 
			resources.ApplyResources(this.updnLeftBar, "updnLeftBar");
			this.updnLeftBar.BackColor = System.Drawing.SystemColors.Window;
			this.updnLeftBar.Maximum = new decimal(new int[] {
            3000,
            0,
            0,
            0});
			this.updnLeftBar.Name = "updnLeftBar";
			this.updnLeftBar.ReadOnly = true;
			this.updnLeftBar.ValueChanged += new System.EventHandler(this.updnLeftBar_ValueChanged);
			// 
			// chkLeftBar
			// 
			resources.ApplyResources(this.chkLeftBar, "chkLeftBar");
			this.chkLeftBar.Checked = true;
			this.chkLeftBar.CheckState = System.Windows.Forms.CheckState.Checked;
			this.chkLeftBar.Name = "chkLeftBar";
			this.chkLeftBar.UseVisualStyleBackColor = true;
			this.chkLeftBar.CheckedChanged += new System.EventHandler(this.chkLeftBar_CheckedChanged);
			// 
			// pictureBox1
			// 
			resources.ApplyResources(this.pictureBox1, "pictureBox1");
			this.pictureBox1.Name = "pictureBox1";
			this.pictureBox1.TabStop = false;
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
			// label2
			// 
			resources.ApplyResources(this.label2, "label2");
			this.label2.Name = "label2";
			this.label2.Tag = "";
			// 
			// label1
			// 
			resources.ApplyResources(this.label1, "label1");
			this.label1.Name = "label1";
			// 
			// label3
			// 
			resources.ApplyResources(this.label3, "label3");
			this.label3.Name = "label3";
			// 
			// cboLeftBarMaterial
			// 
			this.cboLeftBarMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboLeftBarMaterial.FormattingEnabled = true;
			resources.ApplyResources(this.cboLeftBarMaterial, "cboLeftBarMaterial");
			this.cboLeftBarMaterial.Name = "cboLeftBarMaterial";
			this.cboLeftBarMaterial.Tag = "Material";
			this.cboLeftBarMaterial.SelectedIndexChanged += new System.EventHandler(this.cboLeftBarMaterial_SelectedIndexChanged);
			// 
			// cboLeftBar
			// 
			resources.ApplyResources(this.cboLeftBar, "cboLeftBar");
			this.cboLeftBar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboLeftBar.FormattingEnabled = true;
			this.cboLeftBar.Name = "cboLeftBar";
			this.cboLeftBar.SelectedIndexChanged += new System.EventHandler(this.cboLeftBar_SelectedIndexChanged);
			// 
			// cboLeftBarHook
			// 
			resources.ApplyResources(this.cboLeftBarHook, "cboLeftBarHook");
			this.cboLeftBarHook.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboLeftBarHook.FormattingEnabled = true;
			this.cboLeftBarHook.Name = "cboLeftBarHook";
			this.cboLeftBarHook.SelectedIndexChanged += new System.EventHandler(this.cboLeftBarHook_SelectedIndexChanged);
			// 
			// groupBox3
			// 
			this.groupBox3.Controls.Add(this.edLr3);
			this.groupBox3.Controls.Add(this.edLl3);
			this.groupBox3.Controls.Add(this.edDiam3);
			this.groupBox3.Controls.Add(this.label12);
			this.groupBox3.Controls.Add(this.label45);
			this.groupBox3.Controls.Add(this.label44);
			this.groupBox3.Controls.Add(this.label43);
			this.groupBox3.Controls.Add(this.label42);
			this.groupBox3.Controls.Add(this.label39);
			this.groupBox3.Controls.Add(this.label25);
			this.groupBox3.Controls.Add(this.updnRightBar);
			this.groupBox3.Controls.Add(this.chkRightBar);
			this.groupBox3.Controls.Add(this.pictureBox3);
			this.groupBox3.Controls.Add(this.label26);
			this.groupBox3.Controls.Add(this.label27);
			this.groupBox3.Controls.Add(this.label28);
			this.groupBox3.Controls.Add(this.label29);
			this.groupBox3.Controls.Add(this.label30);
			this.groupBox3.Controls.Add(this.cboRightBarMat);
			this.groupBox3.Controls.Add(this.cboRightBar);
			this.groupBox3.Controls.Add(this.cboRightBarHook);
			resources.ApplyResources(this.groupBox3, "groupBox3");
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.TabStop = false;
			// 
			// edLr3
			// 
			this.edLr3.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edLr3.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edLr3.CorrectValue = "";
			this.edLr3.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NUMERIC;
			this.edLr3.Epsilon = 0;
			this.edLr3.InvalidCharacters = "";
			resources.ApplyResources(this.edLr3, "edLr3");
			this.edLr3.Name = "edLr3";
			this.edLr3.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.CLEAR;
			this.edLr3.RangeMax = 0;
			this.edLr3.RangeMin = 0;
			this.edLr3.RememberCorrect = true;
			this.edLr3.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FR_2;
			this.edLr3.RoundingIncrement = 0.01D;
			this.edLr3.Separator = ".";
			this.edLr3.Tag = "UC_StructureDim";
			// 
			// edLl3
			// 
			this.edLl3.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edLl3.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edLl3.CorrectValue = "";
			this.edLl3.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NUMERIC;
			this.edLl3.Epsilon = 0;
			this.edLl3.InvalidCharacters = "";
			resources.ApplyResources(this.edLl3, "edLl3");
			this.edLl3.Name = "edLl3";
			this.edLl3.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.CLEAR;
			this.edLl3.RangeMax = 0;
			this.edLl3.RangeMin = 0;
			this.edLl3.RememberCorrect = true;
			this.edLl3.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FR_2;
			this.edLl3.RoundingIncrement = 0.01D;
			this.edLl3.Separator = ".";
			this.edLl3.Tag = "UC_StructureDim";
			// 
			// edDiam3
			// 
			this.edDiam3.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edDiam3.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edDiam3.CorrectValue = "";
			this.edDiam3.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NUMERIC;
			this.edDiam3.Epsilon = 0;
			this.edDiam3.InvalidCharacters = "";
			resources.ApplyResources(this.edDiam3, "edDiam3");
			this.edDiam3.Name = "edDiam3";
			this.edDiam3.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.CLEAR;
			this.edDiam3.RangeMax = 0;
			this.edDiam3.RangeMin = 0;
			this.edDiam3.RememberCorrect = true;
			this.edDiam3.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FR_2;
			this.edDiam3.RoundingIncrement = 0.01D;
			this.edDiam3.Separator = ".";
			this.edDiam3.Tag = "UC_SectionDiam";
			// 
			// label12
			// 
			resources.ApplyResources(this.label12, "label12");
			this.label12.Name = "label12";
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
			// label39
			// 
			resources.ApplyResources(this.label39, "label39");
			this.label39.Name = "label39";
			// 
			// label25
			// 
			resources.ApplyResources(this.label25, "label25");
			this.label25.Name = "label25";
			// 
			// updnRightBar
			// 
			resources.ApplyResources(this.updnRightBar, "updnRightBar");
			this.updnRightBar.BackColor = System.Drawing.SystemColors.Window;
			this.updnRightBar.Maximum = new decimal(new int[] {
            3000,
            0,
            0,
            0});
			this.updnRightBar.Name = "updnRightBar";
			this.updnRightBar.ReadOnly = true;
			this.updnRightBar.ValueChanged += new System.EventHandler(this.updnRightBar_ValueChanged);
			// 
			// chkRightBar
			// 
			resources.ApplyResources(this.chkRightBar, "chkRightBar");
			this.chkRightBar.Checked = true;
			this.chkRightBar.CheckState = System.Windows.Forms.CheckState.Checked;
			this.chkRightBar.Name = "chkRightBar";
			this.chkRightBar.UseVisualStyleBackColor = true;
			this.chkRightBar.CheckedChanged += new System.EventHandler(this.chkRightBar_CheckedChanged);
			// 
			// pictureBox3
			// 
			resources.ApplyResources(this.pictureBox3, "pictureBox3");
			this.pictureBox3.Name = "pictureBox3";
			this.pictureBox3.TabStop = false;
			// 
			// label26
			// 
			resources.ApplyResources(this.label26, "label26");
			this.label26.Name = "label26";
			// 
			// label27
			// 
			resources.ApplyResources(this.label27, "label27");
			this.label27.Name = "label27";
			// 
			// label28
			// 
			resources.ApplyResources(this.label28, "label28");
			this.label28.Name = "label28";
			// 
			// label29
			// 
			resources.ApplyResources(this.label29, "label29");
			this.label29.Name = "label29";
			// 
			// label30
			// 
			resources.ApplyResources(this.label30, "label30");
			this.label30.Name = "label30";
			// 
			// cboRightBarMat
			// 
			this.cboRightBarMat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboRightBarMat.FormattingEnabled = true;
			resources.ApplyResources(this.cboRightBarMat, "cboRightBarMat");
			this.cboRightBarMat.Name = "cboRightBarMat";
			this.cboRightBarMat.Tag = "Material";
			this.cboRightBarMat.SelectedIndexChanged += new System.EventHandler(this.cboRightBarMat_SelectedIndexChanged);
			// 
			// cboRightBar
			// 
			resources.ApplyResources(this.cboRightBar, "cboRightBar");
			this.cboRightBar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboRightBar.FormattingEnabled = true;
			this.cboRightBar.Name = "cboRightBar";
			this.cboRightBar.SelectedIndexChanged += new System.EventHandler(this.cboRightBar_SelectedIndexChanged);
			// 
			// cboRightBarHook
			// 
			resources.ApplyResources(this.cboRightBarHook, "cboRightBarHook");
			this.cboRightBarHook.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cboRightBarHook.FormattingEnabled = true;
			this.cboRightBarHook.Name = "cboRightBarHook";
			this.cboRightBarHook.SelectedIndexChanged += new System.EventHandler(this.cboRightBarHook_SelectedIndexChanged);
			// 
			// imageList1
			// 
			this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
			resources.ApplyResources(this.imageList1, "imageList1");
			this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// groupBox4
			// 
			this.groupBox4.Controls.Add(this.rexIndexLabel1);
			this.groupBox4.Controls.Add(this.edLpMax);
			this.groupBox4.Controls.Add(this.label22);
			this.groupBox4.Controls.Add(this.rilSpanLen);
			this.groupBox4.Controls.Add(this.edSpanLen);
			this.groupBox4.Controls.Add(this.label35);
			this.groupBox4.Controls.Add(this.label31);
			this.groupBox4.Controls.Add(this.updnSpan);
			resources.ApplyResources(this.groupBox4, "groupBox4");
			this.groupBox4.Name = "groupBox4";
			this.groupBox4.TabStop = false;
			// 
			// rexIndexLabel1
			// 
			resources.ApplyResources(this.rexIndexLabel1, "rexIndexLabel1");
			this.rexIndexLabel1.IndexCoeff = 0.9D;
			this.rexIndexLabel1.LeftAlign = false;
			this.rexIndexLabel1.Name = "rexIndexLabel1";
			// 
			// edLpMax
			// 
			this.edLpMax.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edLpMax.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edLpMax.CorrectValue = "";
			this.edLpMax.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NUMERIC;
			this.edLpMax.Epsilon = 0;
			this.edLpMax.InvalidCharacters = "";
			resources.ApplyResources(this.edLpMax, "edLpMax");
			this.edLpMax.Name = "edLpMax";
			this.edLpMax.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.CLEAR;
			this.edLpMax.RangeMax = 0;
			this.edLpMax.RangeMin = 0;
			this.edLpMax.RememberCorrect = true;
			this.edLpMax.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FR_2;
			this.edLpMax.RoundingIncrement = 0.01D;
			this.edLpMax.Separator = ".";
			this.edLpMax.Tag = "UC_StructureDim";
			// 
			// label22
			// 
			resources.ApplyResources(this.label22, "label22");
			this.label22.Name = "label22";
			// 
			// rilSpanLen
			// 
			resources.ApplyResources(this.rilSpanLen, "rilSpanLen");
			this.rilSpanLen.IndexCoeff = 0.9D;
			this.rilSpanLen.LeftAlign = false;
			this.rilSpanLen.Name = "rilSpanLen";
			// 
			// edSpanLen
			// 
			this.edSpanLen.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.edSpanLen.ColorBackgroundStandard = System.Drawing.SystemColors.Window;
			this.edSpanLen.CorrectValue = "";
			this.edSpanLen.DataType = Autodesk.REX.Controls.CREXEditbox.EditBox.EControlType.NUMERIC;
			this.edSpanLen.Epsilon = 0;
			this.edSpanLen.InvalidCharacters = "";
			resources.ApplyResources(this.edSpanLen, "edSpanLen");
			this.edSpanLen.Name = "edSpanLen";
			this.edSpanLen.OnDisableAction = Autodesk.REX.Controls.CREXEditbox.EditBox.EOnDisable.CLEAR;
			this.edSpanLen.RangeMax = 0;
			this.edSpanLen.RangeMin = 0;
			this.edSpanLen.RememberCorrect = true;
			this.edSpanLen.RoundingFractional = Autodesk.REX.Controls.CREXEditbox.EFractialRound.FR_2;
			this.edSpanLen.RoundingIncrement = 0.01D;
			this.edSpanLen.Separator = ".";
			this.edSpanLen.Tag = "UC_StructureDim";
			// 
			// label35
			// 
			resources.ApplyResources(this.label35, "label35");
			this.label35.Name = "label35";
			// 
			// label31
			// 
			resources.ApplyResources(this.label31, "label31");
			this.label31.Name = "label31";
			// 
			// updnSpan
			// 
			resources.ApplyResources(this.updnSpan, "updnSpan");
			this.updnSpan.Name = "updnSpan";
			this.updnSpan.ValueChanged += new System.EventHandler(this.updnSpan_ValueChanged);
			// 
			// imageList2
			// 
			this.imageList2.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
			resources.ApplyResources(this.imageList2, "imageList2");
			this.imageList2.TransparentColor = System.Drawing.Color.Transparent;
			// 
			// BarsAddUserControl
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.groupBox4);
			this.Controls.Add(this.groupBox3);
			this.Controls.Add(this.groupBox1);
			this.Name = "UserControlBarsAdd2";
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.updnLeftBar)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
			this.groupBox3.ResumeLayout(false);
			this.groupBox3.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.updnRightBar)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.pictureBox3)).EndInit();
			this.groupBox4.ResumeLayout(false);
			this.groupBox4.PerformLayout();
			((System.ComponentModel.ISupportInitialize)(this.updnSpan)).EndInit();
			this.ResumeLayout(false);

		}

		private System.ComponentModel.IContainer components;

		private System.Windows.Forms.GroupBox groupBox1;

		private BarComboBox cboLeftBarMaterial;

		private BarComboBox cboLeftBar;

		private BarComboBox cboLeftBarHook;

		private System.Windows.Forms.GroupBox groupBox3;

		private BarComboBox cboRightBarMat;

		private BarComboBox cboRightBar;

		private BarComboBox cboRightBarHook;

		private System.Windows.Forms.CheckBox chkLeftBar;

		private Autodesk.REX.Controls.REXPictureBox pictureBox1;

		private System.Windows.Forms.Label label5;

		private System.Windows.Forms.Label label4;

		private System.Windows.Forms.Label label2;

		private System.Windows.Forms.Label label1;

		private System.Windows.Forms.Label label3;

		/// <summary>
		/// Pictures for sides with bars; imageList2 holds the matching pictures for sides without
		/// bars.
		/// </summary>
		private System.Windows.Forms.ImageList imageList1;

		private System.Windows.Forms.GroupBox groupBox4;

		private System.Windows.Forms.Label label35;

		private System.Windows.Forms.Label label31;

		/// <summary>
		/// One-based span selector whose ValueChanged handler drives the whole panel.
		/// </summary>
		private NumericUpDown updnSpan;

		private System.Windows.Forms.ImageList imageList2;

		private NumericUpDown updnLeftBar;

		private System.Windows.Forms.Label label41;

		private System.Windows.Forms.Label label40;

		private System.Windows.Forms.Label label13;

		private System.Windows.Forms.Label label23;

		private System.Windows.Forms.Label label39;

		private System.Windows.Forms.Label label25;

		private NumericUpDown updnRightBar;

		private CheckBox chkRightBar;

		private Autodesk.REX.Controls.REXPictureBox pictureBox3;

		private System.Windows.Forms.Label label26;

		private System.Windows.Forms.Label label27;

		private System.Windows.Forms.Label label28;

		private System.Windows.Forms.Label label29;

		private System.Windows.Forms.Label label30;

		private EditBox edLr1;

		private EditBox edLl1;

		private EditBox edDiam1;

		private System.Windows.Forms.Label label11;

		private System.Windows.Forms.Label label6;

		private System.Windows.Forms.Label label34;

		private EditBox edLr3;

		private EditBox edLl3;

		private EditBox edDiam3;

		private System.Windows.Forms.Label label12;

		private System.Windows.Forms.Label label45;

		private System.Windows.Forms.Label label44;

		private System.Windows.Forms.Label label43;

		private System.Windows.Forms.Label label42;

		private EditBox edSpanLen;

		private EditBox edLpMax;

		private System.Windows.Forms.Label label22;

		private REXIndexLabel rilSpanLen;

		private REX.Common.Engine.Controls.REXIndexLabel rexIndexLabel1;

		#endregion Methods
	}
}
