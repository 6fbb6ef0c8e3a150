/*
 * Provides the WinForms panel that edits the bolt layout of a plate connection. It holds the row
 * and column counts, vertical and horizontal spacings, the distance h1, the bolts per row, and the
 * bolt diameter and class. Values travel between the edit boxes and ThisData.Bolts through the DFM
 * unit manager in base units. SetDialog_Common fills the controls and SetData_Common reads them
 * back. Between those two, Leave and CheckedChanged handlers re-derive the dependent lists so they
 * stay consistent: verSpac keeps rows-1 gaps, horSpac keeps cols/2 entries and quantityH keeps one
 * count per row. Each handler clips the layout so it fits the front plate (dimX, dimY) or the
 * column width.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.ComponentModel;
using System.Resources;
using System.Threading;

using REX.Common;
using REX.Common.Steel.Connections;
using ExtensionControls;

using Autodesk.REX.Controls.Common;
using System.Drawing;
using System.Linq;

namespace BoltConnection.Controls
{
	internal class BoltsControl : ExtensionControlBase
	{
		#region Private members
		/// <summary>
		/// Designer container; Dispose releases it when it is not null.
		/// </summary>
		private System.ComponentModel.IContainer components = null;
		private Autodesk.REX.Controls.REXPictureBox boltsPicture;
		private System.Windows.Forms.GroupBox boltsGroup;
		private System.Windows.Forms.Label ClassLabel;
		private System.Windows.Forms.ComboBox classCombo;
		private System.Windows.Forms.Label rowsLabel;
		private Autodesk.REX.Controls.REXEditBox rowsEdit;
		private Autodesk.REX.Controls.REXEditBox horSpacEdit;
		private Autodesk.REX.Controls.REXEditBox verSpacEdit;
		private System.Windows.Forms.Label horSpacLabel;
		private System.Windows.Forms.Label verSpacLabel;
		private System.Windows.Forms.Label columnsLabel;
		private System.Windows.Forms.CheckBox equalSpacCheckBox;
		private System.Windows.Forms.Label diameterLabel;
		private System.Windows.Forms.ComboBox diameterCombo;
		private System.Windows.Forms.CheckBox h1SymCheckBox;
		private Autodesk.REX.Controls.REXEditBox columnsEdit;
		private System.Windows.Forms.GroupBox groupBox1;
		private REX.Common.Engine.Controls.REXIndexLabel ncIndexLabel;
		private REX.Common.Engine.Controls.REXIndexLabel h1IndexLabel;
		private REX.Common.Engine.Controls.REXIndexLabel nrIndexLabel;
		private REX.Common.Engine.Controls.REXIndexLabel p1p2IndexLabel;
		private REX.Common.Engine.Controls.REXIndexLabel eIndexLabel;
		private REX.Common.Engine.Controls.REXIndexLabel nr1nr2IndexLabel;
		private Autodesk.REX.Controls.REXEditBox h1Edit;
		private System.Windows.Forms.Label NumberBoltsInRowLabel;
		/// <summary>
		/// Complex edit holding one bolt count per row, each 2 or 4; SetBoltsInRowsValue and
		/// LabelColsTextChanged rewrite it.
		/// </summary>
		private Autodesk.REX.Controls.REXEditBox numBoltsRowEditBox;
		private System.Windows.Forms.Label h1Label;
		private System.Windows.Forms.CheckBox numBoltsSymCheckBox;
		private System.Windows.Forms.CheckBox horEqualSpacCheckBox;
		#endregion

		#region Constructor
		public BoltsControl(REX.Common.REXExtension Ext)
			: base(Ext)
		{
			// Creates every child control, so the fields stay null until it has run.
			InitializeComponent();
			InitializeControl();
		}
		#endregion // Constructor

		#region  private functions
		/// <summary>
		/// Picks the picture from two inputs, symmetry and whether the joint code is PN03200,
		/// giving four possible images.
		/// </summary>
		private void SetImage()
		{
			boltsPicture.BackgroundImage = REX.DSteelConnB2CEP.Properties.Resources.PictureBoltsSymetric();

			if (ThisData.Bolts.symmetry)
			{
				if (ThisConnectionExtension.CodeNumber == REX.Common.Steel.Connections.JointCodeNumber.PN03200)
					boltsPicture.BackgroundImage = REX.DSteelConnB2CEP.Properties.Resources.PictureBoltsPn90Symetric();
				else
					boltsPicture.BackgroundImage = REX.DSteelConnB2CEP.Properties.Resources.PictureBoltsSymetric();
			}
			else
			{
				if (ThisConnectionExtension.CodeNumber == REX.Common.Steel.Connections.JointCodeNumber.PN03200)
					boltsPicture.BackgroundImage = REX.DSteelConnB2CEP.Properties.Resources.PictureBoltsPn90();
				else
					boltsPicture.BackgroundImage = REX.DSteelConnB2CEP.Properties.Resources.PictureBolts();
			}
		}
		/// <summary>
		/// Resizes verSpac to rows-1 gaps. Existing gaps keep their positions and each new gap
		/// repeats the last existing one; with no gaps at all, new gaps get 2.5 × diameter.
		/// Example: verSpac [60, 70] and rows 5 give [60, 70, 70, 70]. An empty list with diameter
		/// 20 and rows 3 gives [50, 50].
		/// </summary>
		private void  SetRowsNumValue()
		{
			REXDFM DFM = ThisExtension.DFM;
			ThisData.Bolts.rows = (int)DFM.GetDataBase((Autodesk.REX.Controls.Common.IUnitObject)rowsEdit);
			
			double old_value = 2.5 * ThisData.Bolts.diameter;
			double[] bolts_verspac_arr = new double[ThisData.Bolts.verSpac.Count];
			ThisData.Bolts.verSpac.CopyTo(bolts_verspac_arr);
			ThisData.Bolts.verSpac.Clear();
			for (int i = 0; i < ThisData.Bolts.rows - 1; i++)
			{
				// old_value follows the previous array entry only while one exists, so once past
				// the end it freezes on the last stored gap.
				if (i != 0 && i - 1 < bolts_verspac_arr.Length)
					old_value = bolts_verspac_arr[i - 1];

				ThisData.Bolts.verSpac.Add(i < bolts_verspac_arr.Length ? bolts_verspac_arr[i] : old_value);
			}
			DFM.SetComplexDataBase((Autodesk.REX.Controls.Common.IUnitObject)verSpacEdit, ThisData.Bolts.verSpac);

			// Order matters here. Bolts per row must follow the final row count, so they are rebuilt
			// after the vertical pass, because that pass can still cut rows that do not fit in dimY.
			// h1 is recomputed last, from the final spacings.
			LabelVerticalSpacingTextChanged(rowsEdit, null);
			SetBoltsInRowsValue();
			SetH1Value();
		}

		/// <summary>
		/// Only PN03200 and UNKNOWN codes allow editing the column count and show the per-row bolt
		/// counts and the equal horizontal spacing option. Every other code shows a single e value.
		/// </summary>
		internal void UpdateForJointCode(REX.Common.Steel.Connections.JointCodeNumber jointCode)
		{
			bool bVisible = (jointCode == REX.Common.Steel.Connections.JointCodeNumber.PN03200) ||
					 (jointCode == REX.Common.Steel.Connections.JointCodeNumber.UNKNOWN);
			columnsEdit.Enabled = bVisible;

			eIndexLabel.Text = bVisible ? "(e{1}; e{2}...) =" : "e =";
			horEqualSpacCheckBox.Visible = bVisible;
			nr1nr2IndexLabel.Visible = bVisible;
			numBoltsSymCheckBox.Visible = bVisible;
			numBoltsRowEditBox.Visible = bVisible;
			NumberBoltsInRowLabel.Visible = bVisible;
			
		}
		#endregion

		#region public functions
		/// <summary>
		/// SetRowsNumValue already rebuilds bolts per row; the second call runs the same pass again
		/// on the final row count.
		/// </summary>
		public void RefreshBoltLayout()
		{
			SetRowsNumValue();
			SetBoltsInRowsValue();
		}
		#endregion

		#region Events implementation

		/// <summary>
		/// Wired to the h1 symmetry check box. h1 has to be recomputed because in symmetric mode it
		/// is derived rather than typed.
		/// </summary>
		private void EvSymmetryCheckedChanged(object sender, EventArgs e)
		{
			ThisData.Bolts.symmetry = h1SymCheckBox.Checked;
			SetH1Value();
			SetImage();
		}
		/// <summary>
		/// In symmetric mode h1 centres the bolt group, h1 = (dimY − Σ verSpac) / 2, and its edit
		/// box is disabled. Example: dimY 300 and gaps [80, 80] give h1 = 70. In free mode only the
		/// edit box is re-enabled and dist_h1 keeps its typed value.
		/// </summary>
		private void SetH1Value()
		{
			REXDFM DFM = ThisExtension.DFM;

			h1Edit.Enabled = !h1SymCheckBox.Checked;
			double _h1Value;
			if (h1SymCheckBox.Checked)
			{
				double sumBoltDist = 0.0;
				foreach (double item in ThisData.Bolts.verSpac)
				{
					_h1Value = item;
					sumBoltDist += _h1Value;
				}
				ThisData.Bolts.dist_h1 = (ThisData.Plates.Front.Params.Dimens.dimY - sumBoltDist) / 2.0;
				DFM.SetDataBase((Autodesk.REX.Controls.Common.IUnitObject)h1Edit, ThisData.Bolts.dist_h1);
			}
		}

		/// <summary>
		/// Validator for the bolts-per-row list. Each entry must be 2 or 4 and no larger than cols,
		/// so with cols 2 any 4 fails. A 4 is allowed only at 1-based positions 1, 2, rows-1 and
		/// rows; with rows 5, position 3 must be 2. The list may not have more entries than rows.
		/// </summary>
		private bool ComplexRowsEditValidate(System.Collections.Generic.List<double> list, Autodesk.REX.Controls.Common.IUnitObject unit)
		{
			int i = 0;
			double _h1Value;
			foreach (double item in list)
			{
				_h1Value = item;
				i++;
				if (_h1Value > ThisData.Bolts.cols || (_h1Value != 2 && _h1Value != 4))
					return false;

				bool IsCurrentLineFirstOrLast = (i == 1) || (i == 2) || (i == ThisData.Bolts.rows - 1) || (i == ThisData.Bolts.rows);
				if (!IsCurrentLineFirstOrLast)
					if (_h1Value == 4)
						return false;
			}
			return i <= ThisData.Bolts.rows;
		}
		/// <summary>
		/// Validator for horizontal spacings. The first value counts once and each further value
		/// twice, so [100, 40] needs 100 + 2·40 = 180 ≤ dimX. A value that is zero or negative
		/// fails. Codes other than PN03200 or UNKNOWN accept at most one value, and no code accepts
		/// more than cols-1 values.
		/// </summary>
		private bool HorSpacingComplexEditValidate(System.Collections.Generic.List<double> list, Autodesk.REX.Controls.Common.IUnitObject unit)
		{
			bool bGroovedJoint = ThisConnectionExtension.CodeNumber == REX.Common.Steel.Connections.JointCodeNumber.PN03200 || ThisConnectionExtension.CodeNumber == REX.Common.Steel.Connections.JointCodeNumber.UNKNOWN;
			double sum = 0;
			int ind = 0;
			double _h1Value;

			foreach (double item in list)
			{
				_h1Value = item;
				if (_h1Value <= 0)
					return false;

				sum += ind == 0 ? _h1Value : 2 * _h1Value;
				++ind;
			}

			if (!bGroovedJoint)
				if (ind > 1)
					return false;

			if (ind > ThisData.Bolts.cols - 1)
				return false;

			return sum <= ThisData.Plates.Front.Params.Dimens.dimX;
		}

		/// <summary>
		/// Validator for vertical gaps. The gaps must all be positive, and their sum fits in dimY.
		/// In free mode dist_h1 is added, because h1 then takes fixed plate height; in symmetric
		/// mode h1 is derived from what is left.
		/// </summary>
		private bool VerticalSpacingComplexEditValidate(System.Collections.Generic.List<double> list, Autodesk.REX.Controls.Common.IUnitObject unit)
		{
			double sum_spacing = 0;
			double _h1Value;
			foreach (double item in list)
			{
				_h1Value = item;
				if (_h1Value <= 0)
					return false;

				sum_spacing += _h1Value;
			}

			if (!ThisData.Bolts.symmetry)
				sum_spacing += ThisData.Bolts.dist_h1;

			return sum_spacing <= ThisData.Plates.Front.Params.Dimens.dimY;
		}

		/// <summary>
		/// Validator for the row count. If the new count needs no more gaps than verSpac already
		/// holds, it is accepted without a size check. Otherwise it simulates the same growth rule
		/// as SetRowsNumValue (repeat the last gap, or 2.5 × diameter) and checks that the total,
		/// plus h1 in free mode, fits in dimY.
		/// </summary>
		private bool IsContentValidNumberOfBoltsBetweenBoltsRowsEditBox(double value, Autodesk.REX.Controls.Common.IUnitObject unit)
		{
			if ((int)value - 1 <= ThisData.Bolts.verSpac.Count)
				return true;

			double sum_spacing = 0;
			double dist = 2.5 * ThisData.Bolts.diameter;
			for (int i = 0; i < value - 1; i++)
			{
				if (i != 0 && i - 1 < ThisData.Bolts.verSpac.Count)
					dist = ThisData.Bolts.verSpac[i - 1];

				sum_spacing += i < ThisData.Bolts.verSpac.Count ? ThisData.Bolts.verSpac[i] : dist;
			}
			if (!ThisData.Bolts.symmetry)
				sum_spacing += ThisData.Bolts.dist_h1;

			return sum_spacing <= ThisData.Plates.Front.Params.Dimens.dimY;
		}
		/// <summary>
		/// The column count is limited to two or four bolts across.
		/// </summary>
		private bool ColumnsEdit_UserValidation(double value, Autodesk.REX.Controls.Common.IUnitObject unit)
		{
			return value == 2 || value == 4;
		}
		/// <summary>
		/// h1 must be strictly below the plate height dimY; equal is rejected.
		/// </summary>
		private bool H1EditvalidationRule(double value, Autodesk.REX.Controls.Common.IUnitObject unit)
		{
			return value < ThisData.Plates.Front.Params.Dimens.dimY;
		}

		/// <summary>
		/// Rebuilds verSpac for rows-1 gaps from the typed list. Missing entries repeat the last
		/// typed value, and with equal spacing checked every gap takes the first value. The running
		/// height starts at h1 in free mode, and the loop stops at the first gap that would pass
		/// dimY. Rows then becomes the number of accepted gaps + 1. Example: dimY 300, free mode,
		/// h1 50, list [100], rows 4 → 150, 250, then 350 breaks, so rows 3 and gaps [100, 100].
		/// </summary>
		private void LabelVerticalSpacingTextChanged(object sender, EventArgs e)
		{
			ThisData.Bolts.equalSpac = equalSpacCheckBox.Checked;
			REXDFM DFM = ThisExtension.DFM;

			System.Collections.Generic.List<double> _valueList = new System.Collections.Generic.List<double>();
			_valueList = DFM.GetComplexDataBase((Autodesk.REX.Controls.Common.IUnitObject)verSpacEdit);
			ThisData.Bolts.dist_h1 = DFM.GetDataBase((Autodesk.REX.Controls.Common.IUnitObject)h1Edit);
			int amountOfRows = 0;
			double sum_spacing =  !ThisData.Bolts.symmetry ? ThisData.Bolts.dist_h1 : 0;
			// An empty list gets a 0.1 placeholder so that _valueList[0] and the last-entry
			// lookups below always have an element.
			if (_valueList.Count == 0)
				_valueList.Add(0.1);
			double dist_spac = _valueList[0];
			double _spacValue = 0;
			ThisData.Bolts.verSpac.Clear();
			for (int i = 0; i < ThisData.Bolts.rows - 1; i++)
			{
				_spacValue = i > _valueList.Count - 1 ? _valueList[_valueList.Count - 1] : _valueList[i];

				sum_spacing += equalSpacCheckBox.Checked ? dist_spac : _spacValue;
				if (sum_spacing > ThisData.Plates.Front.Params.Dimens.dimY)
					break;
				else
					amountOfRows++;
				ThisData.Bolts.verSpac.Add(equalSpacCheckBox.Checked ? dist_spac : _spacValue);
			}

			ThisData.Bolts.rows = amountOfRows + 1;
			DFM.SetDataBase((Autodesk.REX.Controls.Common.IUnitObject)rowsEdit, ThisData.Bolts.rows);
			DFM.SetComplexDataBase((Autodesk.REX.Controls.Common.IUnitObject)verSpacEdit, ThisData.Bolts.verSpac);
			SetH1Value();

		}

		/// <summary>
		/// Horizontal counterpart. It builds cols/2 entries, and the first entry adds its value
		/// once to the width while each later entry adds twice its value. It stops when the width
		/// passes dimX, and cols becomes twice the accepted entries, so it is always even and is 0
		/// if the first value alone exceeds dimX. Example: list [100, 40], cols 4, dimX 150 → 100,
		/// then 180 breaks, so cols 2 and horSpac [100].
		/// </summary>
		private void LabelHorizontalSpacingTextChanged(object sender, EventArgs e)
		{
			ThisData.Bolts.equalHorSpac = horEqualSpacCheckBox.Checked;

			REXDFM DFM = ThisExtension.DFM;

			System.Collections.Generic.List<double> _valueList = new System.Collections.Generic.List<double>();
			_valueList = DFM.GetComplexDataBase((Autodesk.REX.Controls.Common.IUnitObject)horSpacEdit);
			if (_valueList.Count == 0)
				_valueList.Add(0.1);

			int amountOfCols = 0;
			double sum_spacing = 0;
			bool IsFirstCol = true;
			double _spacValue = 0;
			ThisData.Bolts.horSpac.Clear();
			for (int i = 0; i < ThisData.Bolts.cols / 2; i++)
			{
				_spacValue = i > _valueList.Count - 1 ? _valueList[_valueList.Count - 1] : _valueList[i];
				if (IsFirstCol)
				{
					sum_spacing += _valueList[0];
					IsFirstCol = false;
				}
				else
					sum_spacing += horEqualSpacCheckBox.Checked ? 2.0 * _valueList[0] : 2.0 * _spacValue;
				if (sum_spacing > ThisData.Plates.Front.Params.Dimens.dimX)
					break;
				else
					amountOfCols++;
				ThisData.Bolts.horSpac.Add(horEqualSpacCheckBox.Checked ? _valueList[0] : _spacValue);
			}

			ThisData.Bolts.cols = amountOfCols * 2;
			DFM.SetDataBase((Autodesk.REX.Controls.Common.IUnitObject)columnsEdit, ThisData.Bolts.cols);
			DFM.SetComplexDataBase((Autodesk.REX.Controls.Common.IUnitObject)horSpacEdit, ThisData.Bolts.horSpac);
		}

		/// <summary>
		/// Handles Leave of the row count box; all row-dependent lists are rebuilt through
		/// SetRowsNumValue.
		/// </summary>
		private void EvColumnsSpacingTextChanged(object sender, EventArgs e)
		{
			SetRowsNumValue();
		}
		/// <summary>
		/// Handles Leave of the column count box. It adjusts quantityH to the new count, resizes
		/// horSpac to cols/2 entries with the same repeat-last rule, then fits the width against
		/// the column flange width b or, failing that, against dimX. It indexes quantityH up to
		/// rows-1, so that list must already hold at least rows entries.
		/// </summary>
		private void LabelColsTextChanged(object sender, EventArgs e)
		{
			REXDFM DFM = ThisExtension.DFM;

			ThisData.Bolts.cols = (int)DFM.GetDataBase((Autodesk.REX.Controls.Common.IUnitObject)columnsEdit);
			double _spacValue =0.1;
			double _stepSpacValue;

			double sumWidthCols = 0;
			double[] boltdist_h1Arr = new double[ThisData.Bolts.horSpac.Count];
			ThisData.Bolts.horSpac.CopyTo(boltdist_h1Arr);
			ThisData.Bolts.horSpac.Clear();

			// With four columns at least one row must hold four bolts. If none does, the first,
			// second, second-to-last and last rows are set to 4, matching the positions
			// ComplexRowsEditValidate accepts.
			if (ThisData.Bolts.cols == 4)
			{
				bool existFourBolts = false;
				for (int i = 0; i < ThisData.Bolts.rows; i++)//check for at least one row with four bolts
				{
					if (ThisData.Bolts.quantityH[i] == 4)
						existFourBolts = true;
				}
				if (!existFourBolts)
				{
					int sizeRowsNumVal = ThisData.Bolts.quantityH.Count;
					ThisData.Bolts.quantityH[0] = 4;
					ThisData.Bolts.quantityH[sizeRowsNumVal - 1] = 4;
					if (sizeRowsNumVal > 1)
					{
						ThisData.Bolts.quantityH[1] = 4;
						ThisData.Bolts.quantityH[sizeRowsNumVal - 2] = 4;
					}
				}
			}
			if (ThisData.Bolts.cols == 2)
				for (int i = 0; i < ThisData.Bolts.rows; i++)
					ThisData.Bolts.quantityH[i] = 2;

			for (int i = 0; i < ThisData.Bolts.cols / 2; i++)
			{
				if (i != 0 && i - 1 < boltdist_h1Arr.Length)
					_spacValue = boltdist_h1Arr[i - 1];
				_stepSpacValue = i < boltdist_h1Arr.Length ? boltdist_h1Arr[i] : _spacValue;

				ThisData.Bolts.horSpac.Add(_stepSpacValue);
				sumWidthCols += i == 0 ? _stepSpacValue : 2 * _stepSpacValue;
			}
			// If the width exceeds the column width b, every entry becomes (b − 3 × diameter) /
			// (cols − 1). Example: b 200, diameter 20, cols 4 gives 140 / 3 ≈ 46.67 for both
			// entries. Otherwise the horizontal pass trims the columns to dimX.
			if (sumWidthCols > ThisData.Column.Dimens.b)
			{
				double _spacVal = (ThisData.Column.Dimens.b - 3 * ThisData.Bolts.diameter) / (ThisData.Bolts.cols - 1);
				ThisData.Bolts.horSpac.Clear();
				for (int i = 0; i < ThisData.Bolts.cols / 2; i++)
				{
					ThisData.Bolts.horSpac.Add(_spacVal);
				}
				DFM.SetComplexDataBase((Autodesk.REX.Controls.Common.IUnitObject)horSpacEdit, ThisData.Bolts.horSpac);
			}
			else
				LabelHorizontalSpacingTextChanged(sender, e);
			DFM.SetComplexDataBase((Autodesk.REX.Controls.Common.IUnitObject)numBoltsRowEditBox, ThisData.Bolts.quantityH);
		}
		/// <summary>
		/// Runs on Leave of the per-row box and on changes to the equal-count check box, and
		/// refreshes the picture afterwards.
		/// </summary>
		private void NumBoltsRowEditBox_TextChanged(object sender, EventArgs e)
		{
			SetBoltsInRowsValue();
			SetImage();
		}
		/// <summary>
		/// Rebuilds quantityH with exactly rows entries. Missing entries repeat the last typed
		/// value, and an empty list falls back to cols. A 4 outside the two first and two last rows
		/// (0-based) is lowered to 2. With the symmetry box checked, every row gets the first value
		/// unchanged. Example: rows 6, list [4, 2, 4] → [4, 2, 2, 2, 4, 4].
		/// </summary>
		private void SetBoltsInRowsValue()
		{
			REXDFM DFM = ThisExtension.DFM;

			ThisData.Bolts.boltsNumSymmetry = numBoltsSymCheckBox.Checked;

			System.Collections.Generic.List<double> _valueList = new System.Collections.Generic.List<double>();
			_valueList = DFM.GetComplexDataBase((Autodesk.REX.Controls.Common.IUnitObject)numBoltsRowEditBox);
			ThisData.Bolts.quantityH.Clear();
			double _constVal = _valueList.Count > 0 ? _valueList[0] : ThisData.Bolts.cols;
			double dist_spac = _constVal;
			for (int i = 0; i < ThisData.Bolts.rows; i++)
			{
				bool isFirstOrLastRow = (i == 0) || (i == 1) || (i == ThisData.Bolts.rows - 1) || (i == ThisData.Bolts.rows - 2);
				if (i != 0 && i - 1 < _valueList.Count)
					dist_spac = _valueList[i - 1];

				double _colInRow = !(i > _valueList.Count - 1) ? _valueList[i] : dist_spac;
				if (!isFirstOrLastRow)
					if (_colInRow == 4)
						_colInRow = 2;

				ThisData.Bolts.quantityH.Add(ThisData.Bolts.boltsNumSymmetry ? _constVal : _colInRow);
			}
			DFM.SetComplexDataBase((Autodesk.REX.Controls.Common.IUnitObject)numBoltsRowEditBox, ThisData.Bolts.quantityH);

		}
		/// <summary>
		/// The index is stored even when it is out of range, for example -1 with no selection;
		/// diameter then keeps its previous value.
		/// </summary>
		private void DiameterCombo_SelectedIndexChanged(object sender, EventArgs e)
		{
			ComboBox cb = sender as ComboBox;

			ThisData.Bolts.diam_idx = cb.SelectedIndex;
			if (ThisData.Bolts.diam_idx >= 0 && ThisData.Bolts.diam_idx < ThisData.Bolts.diams.Count)
				ThisData.Bolts.diameter = ThisData.Bolts.diams[ThisData.Bolts.diam_idx];
		}
		#endregion

		#region UC_Window implementation
		/// <summary>
		/// Registers each edit box with DFM using its unit kind: counts as plain numbers, and h1
		/// and the spacings as section dimensions. Row and column counts get a minimum of 1. The
		/// validators above are attached here, so DFM checks typed values before the Leave handlers
		/// run.
		/// </summary>
		protected override void InitializeControl_Common()
		{
			REXUnits.EnumUnits length = REXUnits.EnumUnits.SectionDim;
			base.DFM.AddUnitObject(rowsEdit, REXUnits.EnumUnits.Number, 1);
			base.DFM.AddUnitObject(columnsEdit, REXUnits.EnumUnits.Number, 1);
			base.DFM.AddUnitObject(h1Edit, length, 1);
			base.DFM.AddUnitObject(horSpacEdit, length, 1);
			base.DFM.AddUnitObject(verSpacEdit, length, 1);
			base.DFM.AddUnitObject(numBoltsRowEditBox, REXUnits.EnumUnits.Number, 1);

			base.DFM.SetBaseMinValue(rowsEdit, true, 1);
			base.DFM.SetBaseMinValue(columnsEdit, true, 1);
			base.DFM.SetUserValidFunctionComplex(verSpacEdit, new Autodesk.REX.Controls.Common.UserValidationComplex(VerticalSpacingComplexEditValidate));
			base.DFM.SetUserValidFunctionComplex(horSpacEdit, new Autodesk.REX.Controls.Common.UserValidationComplex(HorSpacingComplexEditValidate));
			base.DFM.SetUserValidFunctionComplex(numBoltsRowEditBox, new Autodesk.REX.Controls.Common.UserValidationComplex(ComplexRowsEditValidate));
			base.DFM.SetUserValidFunction(rowsEdit, new Autodesk.REX.Controls.Common.UserValidation(IsContentValidNumberOfBoltsBetweenBoltsRowsEditBox));
			base.DFM.SetUserValidFunction(columnsEdit, new Autodesk.REX.Controls.Common.UserValidation(ColumnsEdit_UserValidation));
			base.DFM.SetUserValidFunction(h1Edit, new Autodesk.REX.Controls.Common.UserValidation(H1EditvalidationRule));
			SetImage();
		}

		/// <summary>
		/// Normalises the rows and their dependent lists through SetRowsNumValue first, then copies
		/// every edit box value back into ThisData.Bolts. The three lists are replaced with the
		/// lists DFM returns.
		/// </summary>
		protected override void SetData_Common()
		{
			SetRowsNumValue();
			ThisData.Bolts.rows = (int)base.DFM.GetDataBase(rowsEdit);
			ThisData.Bolts.cols = (int)base.DFM.GetDataBase(columnsEdit);
			ThisData.Bolts.dist_h1 = base.DFM.GetDataBase(h1Edit);
			ThisData.Bolts.horSpac = base.DFM.GetComplexDataBase(horSpacEdit);
			ThisData.Bolts.verSpac = base.DFM.GetComplexDataBase(verSpacEdit);
			ThisData.Bolts.quantityH = base.DFM.GetComplexDataBase(numBoltsRowEditBox);

			ThisData.Bolts.diam_idx = diameterCombo.SelectedIndex;
			if (ThisData.Bolts.diam_idx >= 0 && ThisData.Bolts.diam_idx < ThisData.Bolts.diams.Count)
				ThisData.Bolts.diameter = ThisData.Bolts.diams[ThisData.Bolts.diam_idx];
			
			ThisData.Bolts.diam_selected = diameterCombo.Text;
			// An unselected class (index -1) leaves cls_idx as it was, but the text is still
			// stored.
			if (classCombo.SelectedIndex >= 0)
				ThisData.Bolts.cls_idx = classCombo.SelectedIndex;
			
			ThisData.Bolts.cls_selected = classCombo.Text;
		}

		/// <summary>
		/// Separators follow the current culture's list separator, which replaces the designer's
		/// separator for the three list edits.
		/// </summary>
		protected override void SetDialog_Common()
		{
			String listSep = Thread.CurrentThread.CurrentCulture.TextInfo.ListSeparator;
			verSpacEdit.ComplexSeparator = listSep; 
			horSpacEdit.ComplexSeparator = listSep;
			numBoltsRowEditBox.ComplexSeparator = listSep;

			verSpacEdit.ComplexSpaceSeparator = true;
			horSpacEdit.ComplexSpaceSeparator = true;
			numBoltsRowEditBox.ComplexSpaceSeparator = true;

			numBoltsRowEditBox.ComplexUnitOnEnd = true;
			verSpacEdit.ComplexUnitOnEnd = true;
			horSpacEdit.ComplexUnitOnEnd = true;


			base.DFM.SetDataBase(h1Edit, ThisData.Bolts.dist_h1);
			base.DFM.SetDataBase(rowsEdit, ThisData.Bolts.rows);
			base.DFM.SetDataBase(columnsEdit, ThisData.Bolts.cols);
			base.DFM.SetComplexDataBase(horSpacEdit, ThisData.Bolts.horSpac);
			base.DFM.SetComplexDataBase(verSpacEdit, ThisData.Bolts.verSpac);
			base.DFM.SetComplexDataBase(numBoltsRowEditBox, ThisData.Bolts.quantityH);

			classCombo.Items.Clear();
			diameterCombo.Items.Clear();
			// A stored class index outside the array falls back to the first class and writes 0
			// back into cls_idx; the diameter block below does the same with diam_idx.
			if (ThisData.Bolts.cls != null)
			{
				classCombo.Items.AddRange(ThisData.Bolts.cls);
				if (ThisData.Bolts.cls_idx >= 0 && ThisData.Bolts.cls_idx < ThisData.Bolts.cls.Length)
					classCombo.Text = ThisData.Bolts.cls[ThisData.Bolts.cls_idx];
				else if (ThisData.Bolts.cls.Length > 0)
				{
					ThisData.Bolts.cls_idx = 0;
					classCombo.Text = ThisData.Bolts.cls[0];
				}
			}
			if (classCombo.Items.Count > 0 && classCombo.SelectedIndex < 0)
				classCombo.SelectedIndex = 0;

			if (ThisData.Bolts.diam != null)
			{
				diameterCombo.Items.AddRange(ThisData.Bolts.diam);
				if (ThisData.Bolts.diam_idx >= 0 && ThisData.Bolts.diam_idx < ThisData.Bolts.diam.Length)
					diameterCombo.Text = ThisData.Bolts.diam[ThisData.Bolts.diam_idx];
				else if (ThisData.Bolts.diam.Length > 0)
				{
					ThisData.Bolts.diam_idx = 0;
					diameterCombo.Text = ThisData.Bolts.diam[0];
				}
			}
			if (diameterCombo.Items.Count > 0 && diameterCombo.SelectedIndex < 0)
				diameterCombo.SelectedIndex = 0;

			// Setting Checked raises CheckedChanged only when the value changes, which can run the
			// vertical spacing or symmetry handlers. Both read the edit boxes, so they are filled
			// before this point.
			equalSpacCheckBox.Checked = ThisData.Bolts.equalSpac;
			h1SymCheckBox.Checked = ThisData.Bolts.symmetry;

			SetH1Value();
			UpdateForJointCode(ThisConnectionExtension.CodeNumber);
		}

		/// <summary>
		/// Applies the extension's texts to the labels of this control.
		/// </summary>
		protected override void SetLayout_Common()
		{
			LayoutSupport.ControlStateUpdater.SetUserControlTexts((ExtensionAccessor.SteelConnectionExtension)ThisExtension, this);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
				components.Dispose();
			base.Dispose(disposing);
		}
		/// <summary>
		/// Designer setup. The edit boxes react on Leave rather than on every keystroke, so the
		/// dependent lists are re-derived only when focus leaves a box.
		/// </summary>
		private void InitializeComponent()
		{
			ComponentResourceManager resources = new ComponentResourceManager(typeof(BoltsControl));
			this.boltsPicture = new Autodesk.REX.Controls.REXPictureBox();
			this.boltsGroup = new System.Windows.Forms.GroupBox();
			this.diameterLabel = new System.Windows.Forms.Label();
			this.diameterCombo = new System.Windows.Forms.ComboBox();
			this.ClassLabel = new System.Windows.Forms.Label();
			this.classCombo = new System.Windows.Forms.ComboBox();
			this.h1SymCheckBox = new System.Windows.Forms.CheckBox();
			this.equalSpacCheckBox = new System.Windows.Forms.CheckBox();
			this.rowsLabel = new System.Windows.Forms.Label();
			this.h1Label = new System.Windows.Forms.Label();
			this.rowsEdit = new Autodesk.REX.Controls.REXEditBox();
			this.h1Edit = new Autodesk.REX.Controls.REXEditBox();
			this.columnsEdit = new Autodesk.REX.Controls.REXEditBox();
			this.horSpacLabel = new System.Windows.Forms.Label();
			this.verSpacLabel = new System.Windows.Forms.Label();
			this.horSpacEdit = new Autodesk.REX.Controls.REXEditBox();
			this.columnsLabel = new System.Windows.Forms.Label();
			this.verSpacEdit = new Autodesk.REX.Controls.REXEditBox();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.nr1nr2IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.numBoltsRowEditBox = new Autodesk.REX.Controls.REXEditBox();
			this.NumberBoltsInRowLabel = new System.Windows.Forms.Label();
			this.eIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.h1IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.p1p2IndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.nrIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.ncIndexLabel = new REX.Common.Engine.Controls.REXIndexLabel();
			this.numBoltsSymCheckBox = new System.Windows.Forms.CheckBox();
			this.horEqualSpacCheckBox = new System.Windows.Forms.CheckBox();
			((System.ComponentModel.ISupportInitialize)(this.boltsPicture)).BeginInit();
			this.boltsGroup.SuspendLayout();
			this.groupBox1.SuspendLayout();
			this.SuspendLayout();
			// 
			// boltsPicture
			// 
			this.boltsPicture.BackColor = System.Drawing.Color.White;
			this.boltsPicture.BackgroundImage = REX.DSteelConnB2CEP.Properties.Resources.PictureBolts();
			resources.ApplyResources(this.boltsPicture, "boltsPicture");
			this.boltsPicture.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
			this.boltsPicture.InitialImage = null;
			this.boltsPicture.Name = "boltsPicture";
			this.boltsPicture.TabStop = false;
			// 
			// boltsGroup
			// 
			this.boltsGroup.Controls.Add(this.diameterLabel);
			this.boltsGroup.Controls.Add(this.diameterCombo);
			this.boltsGroup.Controls.Add(this.ClassLabel);
			this.boltsGroup.Controls.Add(this.classCombo);
			this.boltsGroup.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this.boltsGroup, "boltsGroup");
			this.boltsGroup.Name = "boltsGroup";
			this.boltsGroup.TabStop = false;
			// 
			// diameterLabel
			// 
			resources.ApplyResources(this.diameterLabel, "diameterLabel");
			this.diameterLabel.Name = "diameterLabel";
			// 
			// diameterCombo
			// 
			this.diameterCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.diameterCombo.FormattingEnabled = true;
			resources.ApplyResources(this.diameterCombo, "diameterCombo");
			this.diameterCombo.Name = "diameterCombo";
			this.diameterCombo.SelectedIndexChanged += new System.EventHandler(this.DiameterCombo_SelectedIndexChanged);
			// 
			// ClassLabel
			// 
			resources.ApplyResources(this.ClassLabel, "ClassLabel");
			this.ClassLabel.Name = "ClassLabel";
			// 
			// classCombo
			// 
			this.classCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.classCombo.FormattingEnabled = true;
			resources.ApplyResources(this.classCombo, "classCombo");
			this.classCombo.Name = "classCombo";
			// 
			// h1SymCheckBox
			// 
			resources.ApplyResources(this.h1SymCheckBox, "h1SymCheckBox");
			this.h1SymCheckBox.Name = "h1SymCheckBox";
			this.h1SymCheckBox.UseVisualStyleBackColor = true;
			this.h1SymCheckBox.CheckedChanged += new System.EventHandler(this.EvSymmetryCheckedChanged);
			// 
			// equalSpacCheckBox
			// 
			resources.ApplyResources(this.equalSpacCheckBox, "equalSpacCheckBox");
			this.equalSpacCheckBox.Name = "equalSpacCheckBox";
			this.equalSpacCheckBox.UseVisualStyleBackColor = true;
			this.equalSpacCheckBox.CheckedChanged += new System.EventHandler(this.LabelVerticalSpacingTextChanged);
			// 
			// rowsLabel
			// 
			resources.ApplyResources(this.rowsLabel, "rowsLabel");
			this.rowsLabel.Name = "rowsLabel";
			// 
			// h1Label
			// 
			resources.ApplyResources(this.h1Label, "h1Label");
			this.h1Label.Name = "h1Label";
			// 
			// rowsEdit
			// 
			this.rowsEdit.BackColor = System.Drawing.Color.LightCoral;
			this.rowsEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.rowsEdit.Complex = false;
			this.rowsEdit.ComplexSeparator = "\u00A0";
			this.rowsEdit.ComplexSpaceSeparator = false;
			this.rowsEdit.ComplexUnitOnEnd = false;
			this.rowsEdit.CorrectValue = "";
			this.rowsEdit.DataType = Autodesk.REX.Controls.Common.EControlType.EC_Number;
			this.rowsEdit.Epsilon = 0;
			this.rowsEdit.InvalidCharacters = "";
			resources.ApplyResources(this.rowsEdit, "rowsEdit");
			this.rowsEdit.MaxTokens = 0;
			this.rowsEdit.MinTokens = 0;
			this.rowsEdit.Name = "rowsEdit";
			this.rowsEdit.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Original;
			this.rowsEdit.OriginalTextOnEnter = true;
			this.rowsEdit.RangeMax = ((double)(0));
			this.rowsEdit.RangeMin = ((double)(0));
			this.rowsEdit.RememberCorrect = true;
			this.rowsEdit.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundDecimal;
			this.rowsEdit.RoundingIncrement = 1E-08;
			this.rowsEdit.Separator = ".";
			this.rowsEdit.Tag = "UC_Number";
			this.rowsEdit.Leave += new System.EventHandler(this.EvColumnsSpacingTextChanged);
			// 
			// h1Edit
			// 
			this.h1Edit.BackColor = System.Drawing.Color.LightCoral;
			this.h1Edit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.h1Edit.Complex = false;
			this.h1Edit.ComplexSeparator = "\u00A0";
			this.h1Edit.ComplexSpaceSeparator = false;
			this.h1Edit.ComplexUnitOnEnd = false;
			this.h1Edit.CorrectValue = "";
			this.h1Edit.DataType = Autodesk.REX.Controls.Common.EControlType.EC_Number;
			this.h1Edit.Epsilon = 0;
			this.h1Edit.InvalidCharacters = "";
			resources.ApplyResources(this.h1Edit, "h1Edit");
			this.h1Edit.MaxTokens = 0;
			this.h1Edit.MinTokens = 0;
			this.h1Edit.Name = "h1Edit";
			this.h1Edit.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Original;
			this.h1Edit.OriginalTextOnEnter = true;
			this.h1Edit.RangeMax = ((double)(0));
			this.h1Edit.RangeMin = ((double)(0));
			this.h1Edit.RememberCorrect = true;
			this.h1Edit.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundDecimal;
			this.h1Edit.RoundingIncrement = 1E-08;
			this.h1Edit.Separator = ".";
			this.h1Edit.Tag = "UC_SectionDim";
			this.h1Edit.Leave += new System.EventHandler(this.LabelVerticalSpacingTextChanged);
			// 
			// columnsEdit
			// 
			this.columnsEdit.BackColor = System.Drawing.Color.LightCoral;
			this.columnsEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.columnsEdit.Complex = false;
			this.columnsEdit.ComplexSeparator = "\u00A0";
			this.columnsEdit.ComplexSpaceSeparator = false;
			this.columnsEdit.ComplexUnitOnEnd = false;
			this.columnsEdit.CorrectValue = "";
			this.columnsEdit.DataType = Autodesk.REX.Controls.Common.EControlType.EC_Number;
			this.columnsEdit.Epsilon = 0;
			this.columnsEdit.InvalidCharacters = "";
			resources.ApplyResources(this.columnsEdit, "columnsEdit");
			this.columnsEdit.MaxTokens = 0;
			this.columnsEdit.MinTokens = 0;
			this.columnsEdit.Name = "columnsEdit";
			this.columnsEdit.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Original;
			this.columnsEdit.OriginalTextOnEnter = true;
			this.columnsEdit.RangeMax = ((double)(0));
			this.columnsEdit.RangeMin = ((double)(0));
			this.columnsEdit.RememberCorrect = true;
			this.columnsEdit.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundDecimal;
			this.columnsEdit.RoundingIncrement = 1E-08;
			this.columnsEdit.Separator = ".";
			this.columnsEdit.Tag = "UC_Number";
			this.columnsEdit.Leave += new System.EventHandler(this.LabelColsTextChanged);
			// 
			// horSpacLabel
			// 
			resources.ApplyResources(this.horSpacLabel, "horSpacLabel");
			this.horSpacLabel.Name = "horSpacLabel";
			// 
			// verSpacLabel
			// 
			resources.ApplyResources(this.verSpacLabel, "verSpacLabel");
			this.verSpacLabel.Name = "verSpacLabel";
			// 
			// horSpacEdit
			// 
			this.horSpacEdit.BackColor = System.Drawing.SystemColors.Window;
			this.horSpacEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.horSpacEdit.Complex = true;
			this.horSpacEdit.ComplexSpaceSeparator = false;
			this.horSpacEdit.ComplexUnitOnEnd = false;
			this.horSpacEdit.CorrectValue = "";
			this.horSpacEdit.DataType = Autodesk.REX.Controls.Common.EControlType.EC_Number;
			this.horSpacEdit.Epsilon = 0;
			this.horSpacEdit.InvalidCharacters = "";
			resources.ApplyResources(this.horSpacEdit, "horSpacEdit");
			this.horSpacEdit.MaxTokens = 0;
			this.horSpacEdit.MinTokens = 0;
			this.horSpacEdit.Name = "horSpacEdit";
			this.horSpacEdit.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Original;
			this.horSpacEdit.OriginalTextOnEnter = true;
			this.horSpacEdit.RangeMax = ((double)(0));
			this.horSpacEdit.RangeMin = ((double)(0));
			this.horSpacEdit.RememberCorrect = true;
			this.horSpacEdit.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundDecimal;
			this.horSpacEdit.RoundingIncrement = 0.01;
			this.horSpacEdit.Separator = ",";
			this.horSpacEdit.Tag = "";
			this.horSpacEdit.Leave += new System.EventHandler(this.LabelHorizontalSpacingTextChanged);
			// 
			// columnsLabel
			// 
			resources.ApplyResources(this.columnsLabel, "columnsLabel");
			this.columnsLabel.Name = "columnsLabel";
			// 
			// verSpacEdit
			// 
			this.verSpacEdit.BackColor = System.Drawing.SystemColors.Window;
			this.verSpacEdit.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.verSpacEdit.Complex = true;
			this.verSpacEdit.ComplexSeparator = ";\u00A0";
			this.verSpacEdit.ComplexSpaceSeparator = false;
			this.verSpacEdit.ComplexUnitOnEnd = false;
			this.verSpacEdit.CorrectValue = "";
			this.verSpacEdit.DataType = Autodesk.REX.Controls.Common.EControlType.EC_Number;
			this.verSpacEdit.Epsilon = 0;
			this.verSpacEdit.InvalidCharacters = "";
			resources.ApplyResources(this.verSpacEdit, "verSpacEdit");
			this.verSpacEdit.MaxTokens = 0;
			this.verSpacEdit.MinTokens = 0;
			this.verSpacEdit.Name = "verSpacEdit";
			this.verSpacEdit.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Original;
			this.verSpacEdit.OriginalTextOnEnter = true;
			this.verSpacEdit.RangeMax = ((double)(0));
			this.verSpacEdit.RangeMin = ((double)(0));
			this.verSpacEdit.RememberCorrect = true;
			this.verSpacEdit.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundDecimal;
			this.verSpacEdit.RoundingIncrement = 0.01;
			this.verSpacEdit.Separator = ",";
			this.verSpacEdit.Leave += new System.EventHandler(this.LabelVerticalSpacingTextChanged);
			// 
			// groupBox1
			// 
			this.groupBox1.Controls.Add(this.nr1nr2IndexLabel);
			this.groupBox1.Controls.Add(this.numBoltsRowEditBox);
			this.groupBox1.Controls.Add(this.NumberBoltsInRowLabel);
			this.groupBox1.Controls.Add(this.eIndexLabel);
			this.groupBox1.Controls.Add(this.h1IndexLabel);
			this.groupBox1.Controls.Add(this.p1p2IndexLabel);
			this.groupBox1.Controls.Add(this.nrIndexLabel);
			this.groupBox1.Controls.Add(this.ncIndexLabel);
			this.groupBox1.Controls.Add(this.numBoltsSymCheckBox);
			this.groupBox1.Controls.Add(this.h1SymCheckBox);
			this.groupBox1.Controls.Add(this.rowsLabel);
			this.groupBox1.Controls.Add(this.verSpacEdit);
			this.groupBox1.Controls.Add(this.columnsLabel);
			this.groupBox1.Controls.Add(this.horEqualSpacCheckBox);
			this.groupBox1.Controls.Add(this.equalSpacCheckBox);
			this.groupBox1.Controls.Add(this.horSpacEdit);
			this.groupBox1.Controls.Add(this.verSpacLabel);
			this.groupBox1.Controls.Add(this.horSpacLabel);
			this.groupBox1.Controls.Add(this.columnsEdit);
			this.groupBox1.Controls.Add(this.h1Label);
			this.groupBox1.Controls.Add(this.h1Edit);
			this.groupBox1.Controls.Add(this.rowsEdit);
			this.groupBox1.ForeColor = System.Drawing.SystemColors.ControlText;
			resources.ApplyResources(this.groupBox1, "groupBox1");
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.TabStop = false;
			// 
			// nr1nr2IndexLabel
			// 
			this.nr1nr2IndexLabel.IndexCoeff = 0.9;
			this.nr1nr2IndexLabel.LeftAlign = false;
			resources.ApplyResources(this.nr1nr2IndexLabel, "nr1nr2IndexLabel");
			this.nr1nr2IndexLabel.Name = "nr1nr2IndexLabel";
			// 
			// numBoltsRowEditBox
			// 
			this.numBoltsRowEditBox.BackColor = System.Drawing.SystemColors.Window;
			this.numBoltsRowEditBox.ColorBackgroundDisabled = System.Drawing.SystemColors.Control;
			this.numBoltsRowEditBox.Complex = true;
			this.numBoltsRowEditBox.ComplexSeparator = ";\u00A0";
			this.numBoltsRowEditBox.ComplexSpaceSeparator = false;
			this.numBoltsRowEditBox.ComplexUnitOnEnd = false;
			this.numBoltsRowEditBox.CorrectValue = "";
			this.numBoltsRowEditBox.DataType = Autodesk.REX.Controls.Common.EControlType.EC_Number;
			this.numBoltsRowEditBox.Epsilon = 0;
			this.numBoltsRowEditBox.InvalidCharacters = "";
			resources.ApplyResources(this.numBoltsRowEditBox, "numBoltsRowEditBox");
			this.numBoltsRowEditBox.MaxTokens = 0;
			this.numBoltsRowEditBox.MinTokens = 0;
			this.numBoltsRowEditBox.Name = "numBoltsRowEditBox";
			this.numBoltsRowEditBox.OnDisableAction = Autodesk.REX.Controls.Common.EOnDisable.Original;
			this.numBoltsRowEditBox.OriginalTextOnEnter = true;
			this.numBoltsRowEditBox.RangeMax = ((double)(0));
			this.numBoltsRowEditBox.RangeMin = ((double)(0));
			this.numBoltsRowEditBox.RememberCorrect = true;
			this.numBoltsRowEditBox.RoundingFractional = Autodesk.REX.Controls.Common.EFractialRound.RoundDecimal;
			this.numBoltsRowEditBox.RoundingIncrement = 0.01;
			this.numBoltsRowEditBox.Separator = ",";
			this.numBoltsRowEditBox.Leave += new System.EventHandler(this.NumBoltsRowEditBox_TextChanged);
			// 
			// NumberBoltsInRowLabel
			// 
			resources.ApplyResources(this.NumberBoltsInRowLabel, "NumberBoltsInRowLabel");
			this.NumberBoltsInRowLabel.Name = "NumberBoltsInRowLabel";
			// 
			// eIndexLabel
			// 
			this.eIndexLabel.IndexCoeff = 0.9;
			this.eIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.eIndexLabel, "eIndexLabel");
			this.eIndexLabel.Name = "eIndexLabel";
			// 
			// h1IndexLabel
			// 
			this.h1IndexLabel.IndexCoeff = 0.9;
			this.h1IndexLabel.LeftAlign = false;
			resources.ApplyResources(this.h1IndexLabel, "h1IndexLabel");
			this.h1IndexLabel.Name = "h1IndexLabel";
			// 
			// p1p2IndexLabel
			// 
			this.p1p2IndexLabel.IndexCoeff = 0.9;
			this.p1p2IndexLabel.LeftAlign = false;
			resources.ApplyResources(this.p1p2IndexLabel, "p1p2IndexLabel");
			this.p1p2IndexLabel.Name = "p1p2IndexLabel";
			// 
			// nrIndexLabel
			// 
			this.nrIndexLabel.IndexCoeff = 0.9;
			this.nrIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.nrIndexLabel, "nrIndexLabel");
			this.nrIndexLabel.Name = "nrIndexLabel";
			// 
			// ncIndexLabel
			// 
			this.ncIndexLabel.IndexCoeff = 0.9;
			this.ncIndexLabel.LeftAlign = false;
			resources.ApplyResources(this.ncIndexLabel, "ncIndexLabel");
			this.ncIndexLabel.Name = "ncIndexLabel";
			// 
			// numBoltsSymCheckBox
			// 
			resources.ApplyResources(this.numBoltsSymCheckBox, "numBoltsSymCheckBox");
			this.numBoltsSymCheckBox.Name = "numBoltsSymCheckBox";
			this.numBoltsSymCheckBox.UseVisualStyleBackColor = true;
			this.numBoltsSymCheckBox.CheckedChanged += new System.EventHandler(this.NumBoltsRowEditBox_TextChanged);
			// 
			// horEqualSpacCheckBox
			// 
			resources.ApplyResources(this.horEqualSpacCheckBox, "horEqualSpacCheckBox");
			this.horEqualSpacCheckBox.Name = "horEqualSpacCheckBox";
			this.horEqualSpacCheckBox.UseVisualStyleBackColor = true;
			this.horEqualSpacCheckBox.CheckedChanged += new System.EventHandler(this.LabelHorizontalSpacingTextChanged);
			// 
			// UserControlBolts
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.boltsGroup);
			this.Controls.Add(this.boltsPicture);
			this.Name = "UserControlBolts";
			((System.ComponentModel.ISupportInitialize)(this.boltsPicture)).EndInit();
			this.boltsGroup.ResumeLayout(false);
			this.groupBox1.ResumeLayout(false);
			this.groupBox1.PerformLayout();
			this.ResumeLayout(false);

		}

		#endregion
	}
}
