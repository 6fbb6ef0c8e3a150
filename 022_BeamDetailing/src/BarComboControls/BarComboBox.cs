using System.Collections.Generic;
using System.Windows.Forms;
using BarItems;
using RebarHooks;
using RebarMaterials;

namespace BarComboControls
{
    /// <summary>
    /// A drop-down list of bar sizes, hook types or bar materials on the bar and stirrup pages.
    /// The list shows each entry's name; the selection is handed back as the entry itself.
    /// </summary>
    internal class BarComboBox : ComboBox
    {
        public BarComboBox()
        {
            DropDownStyle = ComboBoxStyle.DropDownList;
        }

        public void FillBars(IEnumerable<BarItem> bars)
        {
            Fill(bars);
        }

        public void FillHooks(IEnumerable<HookItem> hooks)
        {
            Fill(hooks);
        }

        public void FillMaterials(IEnumerable<MaterialItem> materials)
        {
            Fill(materials);
        }

        public void AddBars(IEnumerable<BarItem> bars)
        {
            Add(bars);
        }

        public void AddHooks(IEnumerable<HookItem> hooks)
        {
            Add(hooks);
        }

        public void AddMaterials(IEnumerable<MaterialItem> materials)
        {
            Add(materials);
        }

        /// <summary>
        /// Selects the entry; an entry that is not in the list clears the selection.
        /// </summary>
        public void SelectItem(object item)
        {
            SelectedIndex = item == null ? -1 : Items.IndexOf(item);
        }

        public void SelectMaterial(MaterialItem material)
        {
            SelectItem(material);
        }

        /// <summary>
        /// The selected entry itself, or null when nothing is selected.
        /// </summary>
        public object GetSelectedItem()
        {
            return SelectedItem;
        }

        public object SelectedObject()
        {
            return SelectedItem;
        }

        protected override void OnFormat(ListControlConvertEventArgs e)
        {
            BarItem bar = e.ListItem as BarItem;
            HookItem hook = e.ListItem as HookItem;
            MaterialItem material = e.ListItem as MaterialItem;
            if (bar != null) e.Value = bar.GetName();
            else if (hook != null) e.Value = hook.GetName();
            else if (material != null) e.Value = material.GetBar().GetName();
            base.OnFormat(e);
        }

        private void Fill<T>(IEnumerable<T> entries)
        {
            BeginUpdate();
            try
            {
                Items.Clear();
                Add(entries);
            }
            finally
            {
                EndUpdate();
            }
        }

        private void Add<T>(IEnumerable<T> entries)
        {
            if (entries == null)
                return;
            foreach (T entry in entries)
                Items.Add(entry);
        }
    }
}
