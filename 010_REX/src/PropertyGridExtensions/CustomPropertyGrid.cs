/*
 * Turns a PropertyGrid into a grid of named rows rather than the public properties of a real
 * object. The grid's SelectedObject is a private collection of property items that implements
 * ICustomTypeDescriptor. Each time the grid asks for properties, it receives one descriptor per
 * visible item, tagged with a selection-list or yes/no converter according to the item's data
 * type. Reads and edits from the grid pass through the descriptor to the item, whose property
 * manager transforms, validates and reacts to values before the grid's PropertyValueChanged event
 * is raised. Callers add, remove and query items by unique name, can suspend refreshes during many
 * changes, and can set tooltips on the first two toolbar buttons, which are reached through
 * reflection.
 */
namespace PropertyGridExtensions
{
    using System;
    using System.Windows.Forms;
    using System.Collections;
    using System.Collections.Generic;
    using REX.Common.Engine.Controls;
    using System.ComponentModel;
    using System.Reflection;

    #region ListProperty

    internal partial class CustomPropertyGrid : PropertyGrid
    { // series of custom types and usefull method for PropertyGrid

        #region Public methods

        /// <summary>
        /// The collection becomes the selected object first, so the grid describes it from the
        /// start. The toolbar must be found before its automatic tooltips are switched off, because
        /// DisableAutoToolTips does nothing while toolStrip is null.
        /// </summary>
        public CustomPropertyGrid()
            : base()
        {
            myPropCol = new PropertyCollection();
            this.SelectedObject = myPropCol;
            this.m_bVisible = true;
            valueChanged = new PropertyValueChangedHandler(ValueChanged);
            myEmptyManager = new PassThroughManager();

            FindToolStrip();
            DisableAutoToolTips();
        }

        /// <summary>
        /// Raised after a grid edit passes the item's manager, with the accepted value and the
        /// item's unique name. Values written through SetPropertyValue do not raise it.
        /// </summary>
        public event PropertyValueChangedHandler PropertyValueChanged;

        /// <summary>
        /// Добавляет настраиваемое поле.
        /// </summary>
        /// <param name="sDisplayName">Name of parameter.</param>
        /// <param name="sName">Unique name of parameter.</param>
        /// <param name="sCategory">Category to display in the property grid.</param>
        /// <param name="sDescription">Description to display in the property grid.</param>
        /// <param name="bReadOnly">Indicates if the cell is read only.</param>
        /// <param name="bVisible">Indicates if the cell is visible.</param>
        /// <param name="oValue">The value associated with the cell.</param>
        /// <param name="oManager">A manager that handles value changes in the cell.</param>
        public void AddPropertyWithManager(string sDisplayName, string sName, string sCategory, string sDescription, bool bReadOnly,
            bool bVisible, object oValue, CustomPropertyGrid.IPropertyManager oManager)
        {
            // A null manager is replaced by the shared pass-through manager, which accepts every
            // value unchanged. As a result, no item created by this class ever holds a null
            // manager.
            IPropertyManager m = oManager == null ? this.myEmptyManager : oManager;
            // Items are appended without checking the unique name. A duplicate name adds a second
            // row, while lookups by that name find only the first one.
            myPropCol.AddItem(new PropertyItem(sDisplayName, sName, oValue, bReadOnly, bVisible, sCategory, sDescription, null, m,
                this.valueChanged, PropertyDataType.Text));
            Refresh();
        }

        public void AddObjectProperty(string sDisplayName, string sName, string sCategory, string sDescription, bool bReadOnly,
            bool bVisible, object oValue)
        {
            // Passing a null manager makes this a plain Text row handled by the pass-through
            // manager.
            AddPropertyWithManager(sDisplayName, sName, sCategory, sDescription, bReadOnly, bVisible, oValue, null);
            Refresh();
        }

        public void AddSelectableProperty(string sDisplayName, string sName, string sCategory, string sDescription, bool bReadOnly,
            bool bVisible, string sValue, List<string> selectionList)
        {
            // The selection list becomes the choices in the drop-down. It is stored by reference,
            // so later changes to the list appear the next time the grid asks the converter for
            // its values.
            myPropCol.AddItem(new PropertyItem(sDisplayName, sName, sValue, bReadOnly, bVisible, sCategory, sDescription, selectionList,
                this.myEmptyManager, this.valueChanged, PropertyDataType.Selection));
            Refresh();
        }

        public void AddSelectablePropertyWithManager(string sDisplayName, string sName, string sCategory, string sDescription, bool bReadOnly,
            bool bVisible, object oValue, List<string> selectionList, CustomPropertyGrid.IPropertyManager oManager)
        {
            // Uses the same null-manager substitution as AddPropertyWithManager, which lets a
            // selection row also have its picks validated or transformed.
            IPropertyManager n = oManager == null ? this.myEmptyManager : oManager;
            myPropCol.AddItem(new PropertyItem(sDisplayName, sName, oValue, bReadOnly, bVisible, sCategory, sDescription, selectionList, n,
                this.valueChanged, PropertyDataType.Selection));
            Refresh();
        }

        public void AddBooleanProperty(string sDisplayName, string sName, string sCategory, string sDescription, bool bReadOnly,
            bool bVisible, bool bValue)
        {
            // The Boolean data type makes the row display and parse its value through the shared
            // yes/no labels instead of True and False.
            myPropCol.AddItem(new PropertyItem(sDisplayName, sName, bValue, bReadOnly, bVisible, sCategory, sDescription,
                null, this.myEmptyManager, this.valueChanged, PropertyDataType.Boolean));
            Refresh();
        }

        public void RemoveProperty(string sName)
        {
            // Only the first item with this unique name is removed; an unknown name is ignored.
            myPropCol.RemoveItemByName(sName);
            Refresh();
        }

        public void ClearProperties()
        {
            myPropCol.RemoveAllItems();
            Refresh();
        }

        public object GetPropertyValue(string sName)
        {
            // Returns the raw stored value, not the result of the manager's GetValue2 that the
            // grid displays. A null result means either that no item has this name or that the
            // stored value is null.
            PropertyItem item = myPropCol.FindItem(sName);
            if (item != null)
                return item.GetStoredValue();
            else
                return null;
        }

        public void SetPropertyValue(string sName, object oValue)
        {
            // Writes the stored value directly, bypassing manager validation, OnValueSet and the
            // PropertyValueChanged event. It does not refresh the grid, so the new value appears
            // only after a later Refresh.
            PropertyItem item = myPropCol.FindItem(sName);
            if (item != null)
                item.SetStoredValue(oValue);
        }

        public void SetPropertyDescription(string sName, string sDescription)
        {
            // Takes effect without a refresh call, because the descriptor reads the description
            // from the item each time the grid asks for it.
            PropertyItem item = myPropCol.FindItem(sName);
            if (item != null)
                item.SetDescription(sDescription);
        }

        public void SetBooleanLabels(string trueLabel, string falseLabel)
        {
            // The labels are static fields, so this changes the display for every
            // CustomPropertyGrid. Nothing is refreshed here.
            BooleanLabels.TrueLabel = trueLabel;
            BooleanLabels.FalseLabel = falseLabel;
        }

        public void DisableRefresh()
        {
            // Only suppresses this class's Refresh override. EnableRefresh refreshes once, so a
            // batch of Add or Remove calls made in between redraws a single time.
            m_bVisible = false;
        }

        public void EnableRefresh()
        {
            m_bVisible = true;
            Refresh();
        }

        public override void Refresh()
        {
            // The flag gates redraws only, not the control's visibility.
            if (m_bVisible == true)
            {
                base.Refresh();
            }
        }

        #endregion

        #region Private methods & variables

        /// <summary>
        /// Forwards accepted item edits to subscribers. With no subscribers, the new value is still
        /// stored by the item.
        /// </summary>
        private void ValueChanged(object oValue, string sName)
        {
            if (this.PropertyValueChanged != null)
                this.PropertyValueChanged(oValue, sName);
        }

        private class BooleanLabels { // help class used to localize display of boolean values in the property grid
          // Yes and No values
            public static string TrueLabel = "Yes";
            public static string FalseLabel = "No";
        }

        /// <summary>
        /// Connects one property item to the grid. The descriptor is named by the item's display
        /// name, and it reads value, description, category and read-only state from the item on
        /// every query.
        /// </summary>
        private class CustomPropertyDescriptor : PropertyDescriptor
        {
            private PropertyItem myProperty;

            public CustomPropertyDescriptor(PropertyItem property, Attribute[] attrs) : base(property.GetDisplayName(), attrs)
            {
                this.myProperty = property;
            }

            public PropertyItem GetPropertyItem()
            {
                return this.myProperty;
            }

            /// <summary>
            /// Returning false here and in ShouldSerializeValue means the grid offers no reset for
            /// the row and does not show its value in bold as changed from a default.
            /// </summary>
            public override bool CanResetValue(object component)
            {
                return false;
            }

            public override Type ComponentType
            {
                get { return null; }
            }

            public override object GetValue(object component)
            {
                // Goes through the item's manager, so the grid shows the result of GetValue2
                // rather than the raw stored value.
                return this.myProperty.GetCurrentValue();
            }

            public override string Description
            {
                get { return this.myProperty.GetDescription(); }
            }

            public override string Category
            {
                get { return this.myProperty.GetCategory(); }
            }

            public override string DisplayName
            {
                get { return this.myProperty.GetDisplayName(); }
            }

            public override bool IsReadOnly
            {
                get { return this.myProperty.IsReadOnly2(); }
            }

            public override void ResetValue(object component)
            {
                // do nothing
            }

            public override bool ShouldSerializeValue(object component)
            {
                return false;
            }

            public override void SetValue(object component, object value)
            {
                // The item decides whether the edit is kept; a value its manager rejects is
                // dropped without an error.
                this.myProperty.SetCurrentValue(value);
            }

            public override Type PropertyType
            {
                // The type comes from the current value at runtime, and the grid uses it to choose
                // an editor. A null current value is reported as object.
                get
                {
                    object oCurrent = this.myProperty.GetCurrentValue();
                    return oCurrent == null ? typeof(object) : oCurrent.GetType();
                }
            }
        }

        /// <summary>
        /// The default manager. TryValidateValue accepts every value unchanged, GetValue2 returns
        /// the stored value as it is, and OnValueSet does nothing, so items using it act as plain
        /// storage.
        /// </summary>
        private class PassThroughManager : IPropertyManager
        {
            public PassThroughManager()
            {
            }

            public bool TryValidateValue(string sName, object oValue, out object oResult)
            {
                oResult = oValue;
                return true;
            }

            public object GetValue2(string sName, object oValue)
            {
                return oValue;
            }

            public void OnValueSet(string sName, object oValue)
            {
                // do nothing
            }
        }

        /// <summary>
        /// Конвертор логических значений, отображающий их настраиваемыми подписями (см. класс BooleanLabels).
        /// </summary>
        private class BooleanYesNoConverter : BooleanConverter
        {
            System.Type myType;
            public BooleanYesNoConverter(Type type)
            {
                myType = type;
            }

            public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
            {
                // The value must be a bool. The destination type is not checked, so one of the two
                // labels is returned for any requested type.
                if ((bool)value)
                    return BooleanLabels.TrueLabel;
                else
                    return BooleanLabels.FalseLabel;
            }

            public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
            {
                string str = (string)value;
                // Only an exact, case-sensitive match with the true label yields true; every other
                // string, including one that matches neither label, reads as false.
                if (str == BooleanLabels.TrueLabel)
                    return (true);
                else
                    return (false);
            }
        }

        /// <summary>
        /// Конвертер строк, предлагающий выбрать значение свойства из выпадающего списка.
        /// </summary>
        public class SelectionListConverter : StringConverter
        {
            public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
            {
                return true;
            }

            /// <summary>
            /// Exclusive values limit the row to its list, so the grid offers the choices without
            /// free typing.
            /// </summary>
            public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
            {
                return true;
            }

            public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
            {
                // The converter finds its item through the context's descriptor. When that
                // descriptor is not a CustomPropertyDescriptor, it returns a collection built from
                // a null array.
                CustomPropertyDescriptor descriptor = context.PropertyDescriptor as CustomPropertyDescriptor;
                if (descriptor != null)
                    return (new StandardValuesCollection(descriptor.GetPropertyItem().GetSelectionList()));
                else
                    return (new StandardValuesCollection((string[])null));
            }
        }

        /// <summary>
        /// Serves as the grid's selected object: items live in CollectionBase's list and are
        /// reported to the grid as properties through ICustomTypeDescriptor. Every interface member
        /// except GetProperties(Attribute[]) and GetPropertyOwner falls back to TypeDescriptor's
        /// default handling of the collection itself.
        /// </summary>
        private class PropertyCollection : CollectionBase, ICustomTypeDescriptor
        {

            public void AddItem(PropertyItem item)
            {
                List.Add(item);
            }

            public void RemoveItemByName(string sName)
            {
                // Returning right after the removal matters, because moving the foreach on after
                // the list has changed would make the enumerator throw.
                foreach (PropertyItem elem in List)
                {
                    if (elem.GetUniqueName() == sName)
                    {
                        List.Remove(elem);
                        return;
                    }
                }
            }

            /// <summary>
            /// Performs a linear scan that returns the first item whose unique name matches
            /// exactly, or null.
            /// </summary>
            public PropertyItem FindItem(string sName)
            {
                foreach (PropertyItem elem in List)
                {
                    if (elem.GetUniqueName() == sName)
                    {
                        return elem;
                    }
                }
                return null;
            }

            public void RemoveAllItems()
            {
                List.Clear();
            }

            public PropertyItem this[int index]
            {
                get
                {
                    return (PropertyItem)List[index];
                }
                set
                {
                    PropertyItem tmp = value;
                    List[index] = tmp;
                }
            }

            public string GetClassName()
            {
                return TypeDescriptor.GetClassName(this, true);
            }

            public AttributeCollection GetAttributes()
            {
                return TypeDescriptor.GetAttributes(this, true);
            }

            public string GetComponentName()
            {
                return TypeDescriptor.GetComponentName(this, true);
            }

            public TypeConverter GetConverter()
            {
                return TypeDescriptor.GetConverter(this, true);
            }

            public EventDescriptor GetDefaultEvent()
            {
                return TypeDescriptor.GetDefaultEvent(this, true);
            }

            public PropertyDescriptor GetDefaultProperty()
            {
                return TypeDescriptor.GetDefaultProperty(this, true);
            }

            public object GetEditor(Type editorBaseType)
            {
                return TypeDescriptor.GetEditor(this, editorBaseType, true);
            }

            public EventDescriptorCollection GetEvents(Attribute[] attributes)
            {
                return TypeDescriptor.GetEvents(this, attributes, true);
            }

            public EventDescriptorCollection GetEvents()
            {
                return TypeDescriptor.GetEvents(this, true);
            }

            public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
            {
                // The grid's attribute filter is ignored, and a fresh collection is built on each
                // call. Hidden items get no row, but they stay stored and remain reachable by
                // unique name.
                PropertyDescriptorCollection baseProperties = new PropertyDescriptorCollection(null);
                foreach (PropertyItem myProperty in List)
                {
                    if (myProperty.IsVisible())
                    {
                        ArrayList attrs = new ArrayList();
                        // Text items get no converter attribute, so their editor follows the
                        // runtime type that the descriptor's PropertyType reports.
                        if (myProperty.GetDataType() == PropertyDataType.Selection)
                        {
                            attrs.Add(new TypeConverterAttribute(typeof(CustomPropertyGrid.SelectionListConverter)));
                        }
                        else if (myProperty.GetDataType() == PropertyDataType.Boolean)
                        {
                            attrs.Add(new TypeConverterAttribute(typeof(CustomPropertyGrid.BooleanYesNoConverter)));
                        }
                        Attribute[] myAttrs = (Attribute[])attrs.ToArray(typeof(Attribute));
                        baseProperties.Add(new CustomPropertyDescriptor(myProperty, myAttrs));
                    }
                }
                return baseProperties;
            }

            public PropertyDescriptorCollection GetProperties()
            {
                return TypeDescriptor.GetProperties(this, true);
            }

            /// <summary>
            /// The collection itself is the component handed to the descriptors. Their GetValue and
            /// SetValue ignore it and use their own item.
            /// </summary>
            public object GetPropertyOwner(PropertyDescriptor pd)
            {
                return this;
            }
        }

        private enum PropertyDataType
        {
            Text,
            Selection,
            Boolean
        }

        /// <summary>
        /// Holds one row's state. The value field is the raw stored value, while reads and edits
        /// made by the grid go through the manager.
        /// </summary>
        private class PropertyItem
        {
            private PropertyValueChangedHandler valueChanged;
            private string displayName;
            private string uniqueName;
            private bool readOnly;
            private object value;
            private string category;
            private object tag;
            private bool visible = true;
            private string description;
            private List<string> selectionList;
            private PropertyDataType dataType;
            private IPropertyManager manager;

            public PropertyItem(string sName, string uniqueName,
                object value, bool bReadOnly, bool bVisible, string category,
                string description, List<string> selectionList, IPropertyManager manager,
                PropertyValueChangedHandler vChanged, PropertyDataType dataType)
            {
                this.displayName = sName;
                this.uniqueName = uniqueName;
                this.value = value;
                this.readOnly = bReadOnly;
                this.visible = bVisible;
                this.category = category;
                this.valueChanged = vChanged;
                this.description = description;
                this.selectionList = selectionList;
                this.dataType = dataType;
                this.manager = manager;
            }

            public PropertyDataType GetDataType()
            {
                return dataType;
            }

            public bool IsReadOnly2()
            {
                return readOnly;
            }

            public string GetDisplayName()
            {
                return displayName;
            }

            public string GetUniqueName()
            {
                return uniqueName;
            }

            public string GetDescription()
            {
                return description;
            }

            public void SetDescription(string sDescription)
            {
                description = sDescription;
            }

            public string GetCategory()
            {
                return category;
            }

            public bool IsVisible()
            {
                return visible;
            }

            public object GetCurrentValue()
            {
                // The stored value is left untouched. With the pass-through manager, a stored 5
                // displays as 5, while another manager may return a different object for display.
                return manager.GetValue2(this.GetUniqueName(), value);
            }

            public void SetCurrentValue(object oValue)
            {
                object tmp;

                // The manager may replace the value. If it turns 7.6 into 8, then 8 is stored,
                // passed to OnValueSet and reported by the event. If it returns false, nothing is
                // stored and no event fires.
                if (manager.TryValidateValue(this.GetUniqueName(), oValue, out tmp))
                {
                    this.value = tmp;
                    // OnValueSet runs before the change event, so the manager sees the new value
                    // before PropertyValueChanged subscribers do.
                    manager.OnValueSet(this.GetUniqueName(), value);
                    if (this.valueChanged != null)
                    {
                        valueChanged(tmp, this.GetUniqueName());
                    }
                }
            }

            public object GetTag()
            {
                return tag;
            }

            public void SetTag(object oTag)
            {
                tag = oTag;
            }

            public List<String> GetSelectionList()
            {
                return this.selectionList;
            }

            public void SetSelectionList(List<String> list)
            {
                this.selectionList = list;
            }

            public object GetStoredValue()
            {
                return value;
            }

            public void SetStoredValue(object oValue)
            {
                value = oValue;
            }

        }

        /// <summary>
        /// Defines per-item value handling; each method receives the item's unique name first.
        /// TryValidateValue returns whether an edit is accepted and gives the value to store in its
        /// out parameter. GetValue2 maps a stored value to the one displayed, and OnValueSet is
        /// told of each accepted value after it is stored.
        /// </summary>
        public interface IPropertyManager
        {
            bool TryValidateValue(string p0, object p1, out object p2);
            object GetValue2(string p0, object p1);
            void OnValueSet(string p0, object p1);
        }

        /// <summary>
        /// Created once in the constructor and given to every item, so all accepted edits funnel
        /// into ValueChanged and then the public event.
        /// </summary>
        private PropertyValueChangedHandler valueChanged;

        /// <summary>
        /// Holds the grid's internal toolbar, found by reflection. It is null when the lookup
        /// fails, and both methods that use it check for that.
        /// </summary>
        protected ToolStrip toolStrip;
        private PropertyCollection myPropCol;
        /// <summary>
        /// True when Refresh may redraw. DisableRefresh clears it and EnableRefresh sets it again.
        /// </summary>
        private bool m_bVisible;

        /// <summary>
        /// This manager keeps no state, so one instance serves every item added without its own
        /// manager.
        /// </summary>
        private PassThroughManager myEmptyManager;

        #endregion

        #region Toggle ToolBar

        /// <summary>
        /// Walks up at most ten levels from the runtime type to PropertyGrid and reads its
        /// non-public toolStrip field. Any exception along the way, such as a missing type or
        /// field, is swallowed and leaves toolStrip null.
        /// </summary>
        protected void FindToolStrip()
        {
            try
            {
                Type myT = GetType();
                // Starting from GetType() lets subclasses of this grid still reach PropertyGrid,
                // the type that declares the field InvokeMember reads.
                for (int i = 0; i < 10; i++)
                {
                    myT = myT.BaseType;
                    if (myT.FullName == "System.Windows.Forms.PropertyGrid")
                        break;
                }

                toolStrip = (ToolStrip)myT.InvokeMember("toolStrip", BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.GetField, null, this, null);
            }
            catch (Exception) { }
        }

        public void SetToolTips(string sFirst, string sSecond)
        {
            if (toolStrip != null && toolStrip.Items.Count > 0)
            {
                // The texts are applied in swapped order: the second argument goes to the first
                // toolbar item and the first argument to the second. AutoToolTip is turned back on
                // for just these two items.
                toolStrip.Items[0].ToolTipText = sSecond;
                toolStrip.Items[0].AutoToolTip = true;
                toolStrip.Items[1].ToolTipText = sFirst;
                toolStrip.Items[1].AutoToolTip = true;
            }
        }

        private void DisableAutoToolTips()
        {
            // Runs from the constructor, so toolbar items do not show tooltips taken from their
            // text until SetToolTips supplies them.
            if (toolStrip != null)
            {
                foreach (ToolStripItem myItem in toolStrip.Items)
                {
                    myItem.AutoToolTip = false;
                }
            }
        }

        #endregion
    }

    #endregion
}
