/*
 * Wraps the REX image combo box so that its items are typed BImageComboBoxItem<T> entries carrying
 * a tag of type T, and links the control to its BExtension. Items are added and removed through
 * the methods here, and each of them drops the cached read-only list so the Items getter rebuilds
 * it from base.Items. Selection can be made by item or by tag. The non-generic BImageComboBox
 * fixes T to object, and default sizes and padding come from BDefaultValue.Forms.BImageComboBox.
 */
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.REX.Common;
using Autodesk.REX.Controls;
using REX.Bridges.Common.Extension;
using REX.Common;

namespace REX.Bridges.Common.Resources.Dialogs.Common
{
    public class BImageComboBox
        : BImageComboBox<object>
    {
        #region Construction

        /// <summary>
        /// Initializes a new instance of the <see cref="BImageComboBox"/> class.
        /// </summary>
        public BImageComboBox()
            : base()
        {
            // Intentionally left blank.
        }

        #endregion
    }

    public class BImageComboBox<T>
        : REXImageComboBox, IBExtensionChildObject, IBExtensionControl
    {
        #region Properties

        #region Extension

        /// <summary>
        /// Filled on first read by BExtensionControl.FindExtension. While that returns null, the
        /// lookup runs again on each read.
        /// </summary>
        private BExtension _Extension;

        [Browsable(false)]
        public virtual BExtension Extension
        {
            get
            {
                if (_Extension == null)
                    Extension = BExtensionControl.FindExtension(this);

                return _Extension;
            }
            set
            {
                // OnExtensionChanged fires only when the reference actually changes, including
                // when the first lookup assigns it.
                if (_Extension != value)
                {
                    _Extension = value;
                    OnExtensionChanged();
                }
            }
        }

        [Browsable(false)]
        public virtual IBExtensionObject ExtensionParentObject { get { return BExtensionControl.FindExtensionParentObject(this); } }

        /// <summary>
        /// These forward through Extension, so an extension must be found or assigned before they
        /// are read.
        /// </summary>
        [Browsable(false)]
        public virtual REXApplication ThisApplication { get { return Extension.ThisApplication; } }

        [Browsable(false)]
        public virtual REXContext ThisContext { get { return Extension.ThisContext; } }

        [Browsable(false)]
        public virtual REXExtension ThisExtension { get { return Extension; } }

        #endregion

        #region Items

        /// <summary>
        /// Typed snapshot of base.Items, reset to null by every mutating method below.
        /// </summary>
        private ReadOnlyCollection<BImageComboBoxItem<T>> _Items;

        public virtual ReadOnlyCollection<BImageComboBoxItem<T>> Items
        {
            get
            {
                // Rebuilt when it has been cleared or when its count no longer matches base.Items.
                // The foreach cast requires every entry in base.Items to be a
                // BImageComboBoxItem<T>, otherwise it throws InvalidCastException.
                if (_Items == null || _Items.Count != base.Items.Count)
                {
                    List<BImageComboBoxItem<T>> items = new List<BImageComboBoxItem<T>>();
                    foreach (BImageComboBoxItem<T> item in base.Items)
                    {
                        items.Add(item);
                    }
                    _Items = items.AsReadOnly();
                }
                return _Items;
            }
        }

        #endregion

        #region SelectedItem

        public virtual BImageComboBoxItem<T> SelectedItem
        {
            get
            {
                // With no selection this returns null; otherwise the entry at SelectedIndex is
                // cast to the typed item.
                if (SelectedIndex < 0) return null;
                return (BImageComboBoxItem<T>)base.Items[SelectedIndex];
            }
        }

        #endregion

        #endregion

        #region Methods

        public virtual void AddItem(BImageComboBoxItem<T> item)
        {
            base.Items.Add(item);
            // Drops the snapshot so the next Items read reflects the change.
            _Items = null;
        }

        public virtual void AddItems(params BImageComboBoxItem<T>[] items)
        {
            AddItems((IEnumerable<BImageComboBoxItem<T>>)items);
        }

        /// <summary>
        /// Adds the items in enumeration order and invalidates the snapshot once, after the whole
        /// batch.
        /// </summary>
        public virtual void AddItems(IEnumerable<BImageComboBoxItem<T>> items)
        {
            foreach (BImageComboBoxItem<T> item in items)
                base.Items.Add(item);
            _Items = null;
        }

        public virtual void ClearItems()
        {
            base.Items.Clear();
            _Items = null;
        }

        public virtual void RemoveItem(BImageComboBoxItem<T> item)
        {
            base.Items.Remove(item);
            _Items = null;
        }

        public virtual void RemoveItemAt(int index)
        {
            base.Items.RemoveAt(index);
            _Items = null;
        }

        public virtual void RemoveItems(IEnumerable<BImageComboBoxItem<T>> items)
        {
            foreach (BImageComboBoxItem<T> item in items)
                base.Items.Remove(item);
            _Items = null;
        }

        public virtual void SelectItem(BImageComboBoxItem<T> item)
        {
            // IndexOf returns -1 for an item that is not in the list, and that -1 is assigned to
            // SelectedIndex unchanged.
            int index = Items.IndexOf(item);
            SelectedIndex = index;
        }

        /// <summary>
        /// Selects the first item whose Tag equals itemTag under EqualityComparer&lt;T&gt;.Default.
        /// With tags a, b, b, selecting b gives index 1. If nothing matches, the selection is left
        /// unchanged.
        /// </summary>
        public virtual void SelectItem(T itemTag)
        {
            int index = 0;
            foreach (BImageComboBoxItem<T> item in Items)
            {
                if (EqualityComparer<T>.Default.Equals(item.Tag, itemTag))
                {
                    SelectedIndex = index;
                    break;
                }
                index++;
            }
        }

        #endregion

        #region Events

        /// <summary>
        /// Override hook, called from the Extension setter after a new extension is stored.
        /// </summary>
        protected virtual void OnExtensionChanged()
        {
            // Intentionally left blank.
        }

        #endregion

        #region Control Overrides

        #region Auto Defaults

        /// <summary>
        /// Static fields of a generic class exist once per closed type, so these defaults are read
        /// once for each T.
        /// </summary>
        private static readonly Padding BMargin = BDefaultValue.Forms.BImageComboBox.BMargin;
        private static readonly Size BMaximumSize = BDefaultValue.Forms.BImageComboBox.BMaximumSize;
        private static readonly Size BMinimumSize = BDefaultValue.Forms.BImageComboBox.BMinimumSize;
        private static readonly Padding BPadding = BDefaultValue.Forms.BImageComboBox.BPadding;
        private static readonly Size BSize = BDefaultValue.Forms.BImageComboBox.BSize;

        protected override Padding DefaultMargin { get { return BMargin; } }

        protected override Size DefaultMaximumSize { get { return BMaximumSize; } }

        protected override Size DefaultMinimumSize { get { return BMinimumSize; } }

        protected override Padding DefaultPadding { get { return BPadding; } }

        protected override Size DefaultSize { get { return BSize; } }

        #endregion

        #region Construction

        /// <summary>
        /// Initializes a new instance of the <see cref="BImageComboBox"/> class.
        /// </summary>
        public BImageComboBox()
            : base()
        {
            // Intentionally left blank.
        }

        #endregion

        #endregion
    }

    /// <summary>
    /// Combo box item that carries a typed tag alongside the image and tooltip text passed to the
    /// REX base item.
    /// </summary>
    public class BImageComboBoxItem<T>
        : REXImageComboBoxItem
    {
        #region Construction

        /// <summary>
        /// Initializes a new instance of the <see cref="BImageComboBoxItem&lt;T&gt;"/> class.
        /// </summary>
        /// <param name="image">An <see cref="Image"/> object that is the image of the item.</param>
        /// <param name="tag">An arbitrary object value that stores user data.</param>
        /// <param name="toolTipText">A string containing the Tooltip text to be displayed when the mouse hovers over the image.</param>
        public BImageComboBoxItem(Image image, T tag, string toolTipText)
            : base(image, toolTipText)
        {
            Tag = tag;
        }

        #endregion

        #region Public Properties

        /// <summary>
        /// Hides the base Tag and stores the value there. The getter casts back to T, so a value of
        /// another type stored through the base Tag makes the read throw.
        /// </summary>
        public virtual new T Tag { get { return (T)base.Tag; } set { base.Tag = value; } }

        #endregion
    }
}
