using System;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

using REX.Common;

namespace Footing.Design.Ui
{
    /// <summary>
    /// Input page for one part of the footing reinforcement (bottom bars, top bars, dowels or the
    /// bar database): it shows the part's data object, taken from the extension each time the page
    /// loads, and edits it in place. The geometry page calls OnColumnChanged/OnFootingChanged when
    /// the column or footing shape changes, so the page shows the data as it is then.
    /// </summary>
    internal class ReinforcementDataPanel : REXExtensionControl
    {
        private readonly Func<object> dataSource;
        private PropertyGrid grid;

        public ReinforcementDataPanel(REXExtension Ext, Func<object> source)
            : base(Ext)
        {
            dataSource = source;
            grid = new PropertyGrid();
            grid.Dock = DockStyle.Fill;
            grid.ToolbarVisible = false;
            Controls.Add(grid);
        }

        /// <summary>
        /// Shows the data object of this page.
        /// </summary>
        public void LoadFromModel()
        {
            grid.SelectedObject = new FieldRows(dataSource());
        }

        public void OnColumnChanged()
        {
            LoadFromModel();
        }

        public void OnFootingChanged()
        {
            LoadFromModel();
        }

        /// <summary>
        /// The rows of the grid: the data object's public fields of plain values (numbers, flags, names),
        /// which a property grid alone does not show.
        /// </summary>
        private sealed class FieldRows : CustomTypeDescriptor
        {
            private readonly PropertyDescriptorCollection rows;

            public FieldRows(object data)
            {
                rows = new PropertyDescriptorCollection(data.GetType().GetFields(BindingFlags.Public | BindingFlags.Instance)
                    .Where(f => f.FieldType.IsPrimitive || f.FieldType == typeof(string))
                    .Select(f => (PropertyDescriptor)new FieldRow(f, data)).ToArray());
            }

            public override PropertyDescriptorCollection GetProperties() { return rows; }
            public override PropertyDescriptorCollection GetProperties(Attribute[] attributes) { return rows; }
        }

        private sealed class FieldRow : PropertyDescriptor
        {
            private readonly FieldInfo member;
            private readonly object data;

            public FieldRow(FieldInfo member, object data) : base(member.Name, null) { this.member = member; this.data = data; }

            public override Type ComponentType { get { return typeof(FieldRows); } }
            public override Type PropertyType { get { return member.FieldType; } }
            public override bool IsReadOnly { get { return false; } }
            public override bool CanResetValue(object component) { return false; }
            public override void ResetValue(object component) { }
            public override bool ShouldSerializeValue(object component) { return false; }
            public override object GetValue(object component) { return member.GetValue(data); }
            public override void SetValue(object component, object value) { member.SetValue(data, value); OnValueChanged(component, EventArgs.Empty); }
        }
    }
}
