// The program's own missing code: the combo box of catalogue items of the module pages
// (Autodesk.REX.Controls.ItemComboBox): bar shapes, bend angles or bar items, shown by their text, chosen
// and read back as the objects themselves.
using System.Collections;
using System.Drawing;
using System.Windows.Forms;

namespace Autodesk.REX.Controls
{
	public class ItemComboBox : ComboBox
	{
		private Color colorBackgroundStandard = SystemColors.Window;

		public ItemComboBox()
		{
			DropDownStyle = ComboBoxStyle.DropDownList;
		}

		public Color ColorBackgroundStandard
		{
			get { return colorBackgroundStandard; }
			set { colorBackgroundStandard = value; BackColor = value; }
		}

		/// <summary>Fills the list with the bar shapes of a catalogue.</summary>
		public void FillShapes(IEnumerable shapes)
		{
			FillItems(shapes);
		}

		/// <summary>Fills the list with bend angles.</summary>
		public void FillAngles(IEnumerable angles)
		{
			FillItems(angles);
		}

		/// <summary>Fills the list with the items; the first becomes the choice.</summary>
		public void FillItems(IEnumerable items)
		{
			BeginUpdate();
			try
			{
				Items.Clear();
				if (items != null)
				{
					foreach (object item in items)
						Items.Add(item);
				}
			}
			finally
			{
				EndUpdate();
			}
			SelectedIndex = Items.Count > 0 ? 0 : -1;
		}

		/// <summary>Chooses the item equal to the given one; nothing changes when none is.</summary>
		public bool SelectItem(object item)
		{
			for (int i = 0; i < Items.Count; i++)
			{
				if (Equals(Items[i], item))
				{
					SelectedIndex = i;
					return true;
				}
			}
			return false;
		}

		/// <summary>The chosen item; null for none.</summary>
		public object GetSelectedItem()
		{
			return SelectedIndex >= 0 ? Items[SelectedIndex] : null;
		}
	}
}
