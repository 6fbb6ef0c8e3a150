/*
 * Turns a combo box into a DataGridView cell editor. Any text change, whether typed or set through
 * the formatted value, sets the changed flag and marks the owning grid's current cell dirty, and
 * the grid reads the edit back as the box's text. Until the grid assigns
 * EditingControlDataGridView, changes only set the flag.
 */
using System;
using System.Windows.Forms;
using Autodesk.REX.Controls;

namespace DataGridEditors
{
	internal class GridComboEditor : REXComboBox, IDataGridViewEditingControl
	{
		protected bool ValueChangedFlag;

		protected DataGridView OwningGrid;

		private int rowIndex;

		public DataGridView EditingControlDataGridView
		{
			get
			{
				return OwningGrid;
			}
			set
			{
				OwningGrid = value;
			}
		}

		public object EditingControlFormattedValue
		{
			get
			{
				return base.Text;
			}
			set
			{
				// A null value throws here, because ToString is called on it.
				base.Text = value.ToString();
				NotifyDataGridViewOfValueChange();
			}
		}

		public virtual int EditingControlRowIndex
		{
			get
			{
				return rowIndex;
			}
			set
			{
				rowIndex = value;
			}
		}

		public bool EditingControlValueChanged
		{
			get
			{
				return ValueChangedFlag;
			}
			set
			{
				ValueChangedFlag = value;
			}
		}

		public virtual Cursor EditingPanelCursor => Cursors.Default;

		public virtual bool RepositionEditingControlOnValueChange => false;

		public GridComboEditor()
			: base()
		{
		}

		static GridComboEditor()
		{
		}

		void IDataGridViewEditingControl.ApplyCellStyleToEditingControl(DataGridViewCellStyle cellStyle)
		{
		}

		bool IDataGridViewEditingControl.EditingControlWantsInputKey(Keys keyData, bool dataGridViewWantsInputKey)
		{
			// Keys the grid claims go to the grid, and every other key stays with the combo box.
			if (dataGridViewWantsInputKey)
			{
				return false;
			}
			return true;
		}

		object IDataGridViewEditingControl.GetEditingControlFormattedValue(DataGridViewDataErrorContexts context)
		{
			return base.Text;
		}

		void IDataGridViewEditingControl.PrepareEditingControlForEdit(bool selectAll)
		{
		}

		protected override void OnTextChanged(EventArgs e)
		{
			base.OnTextChanged(e);
			NotifyDataGridViewOfValueChange();
		}

		protected virtual void NotifyDataGridViewOfValueChange()
		{
			ValueChangedFlag = true;
			if (OwningGrid != null)
			{
				// A dirty current cell tells the grid there is an uncommitted edit to save.
				OwningGrid.NotifyCurrentCellDirty(true);
			}
		}

		protected override void OnDropDown(EventArgs e)
		{
			// Any exception raised while the list opens is swallowed, so the drop-down simply
			// fails to open.
			try
			{
				base.OnDropDown(e);
			}
			catch
			{
			}
		}
	}
}
