/*
 * Collects error reporting for a bridge extension around the host's error system. The Add
 * overloads funnel into the four-argument Add, which passes name, description, tag and level to
 * Extension.System.SystemBase.Errors.AddError. The named helpers format a resource string with
 * their argument and pick a fixed level. The debug helpers act only when the extension's settings
 * are BExtensionSettings with Debug set. ErrorItemCollection reads the same errors as a list:
 * through reflection it reaches the List<object> of ListViewItems held by a control inside the
 * errors object, turns each entry into an ErrorItem value on read, and edits that list in place on
 * remove and insert.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;

using Autodesk.REX.Common;

using REX.Bridges.Common.Resources.Strings;
using REX.Common;

namespace REX.Bridges.Common.Extension
{
    public class BExtensionErrors : BExtensionObject
    {
        /// <summary>
        /// REX系统错误
        /// <para>
        /// 包含了 REX.Common.REXSystem 和 Autodesk.REX.Common.IREXSystemErrors 的公开功能
        /// </para>
        /// </summary>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.Add"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.AddCouldNotFoundFamilyFile"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.AddCouldNotFoundFamilyFileDefaultFamilyFileWillBeUsed"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.AddCouldNotFoundFamilyXmlFile"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.AddDebug"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.AddErrorSerializationInfoDoesNotContaintEntry"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.AddExtensionCantBeRunFromWithinFamilyFile"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.AddExtensionCantBeRunInDemoMode"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.AddExtensionStartedWithMoreThanOneRoadObjectSelected"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.AddExtensionStartedWithoutAnyRoadObjectSelected"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.AddRevitIsInstallWithoutServisPack"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.AddRevitWasUnableToCreateLoftFormFor"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.Clear()"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.Clear(Autodesk.REX.Common.REXErrorLevel)"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.Close"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.Count"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.Is"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.Show"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.ShowErrorInDebug"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.ShowWarningInDebug"/>
        public class ErrorItemCollection : REXExtensionObject, IList<ErrorItem>, IList
        {
            #region Fields

            /// <summary>
            /// <seealso cref="Items"/>
            /// </summary>
            private readonly List<object> _items;

            #endregion   // Fields

            #region Constructors (1)

            /// <summary>
            /// The list reference is captured once here and is the control's own list object, not a
            /// copy, so entries appended by the host and removals made here are seen on both sides.
            /// </summary>
            public ErrorItemCollection(REXExtension extension)
                : base(extension)
            {
                _items = GetListViewItems(extension);
            }

            #endregion   // Constructors

            #region Private Methods (1)

            /// <summary>
            /// Finds the first non-public instance field of the errors object's runtime type whose
            /// type is a Control. Inside that control it then finds the first non-public instance
            /// field whose type is List&lt;object&gt; or derives from it. Private fields declared
            /// on base classes are not returned by GetFields with these flags.
            /// </summary>
            private static List<object> GetListViewItems(REXExtension extension)
            {
                List<object> items = null;

                BindingFlags bindingFlags = BindingFlags.Instance | BindingFlags.NonPublic;

                IEnumerable<FieldInfo> fields1 = extension.System.Errors.GetType().GetFields(bindingFlags);

                foreach (var field1 in fields1)
                {
                    if (typeof(Control).IsAssignableFrom(field1.FieldType))
                    {
                        // A null value in this field makes the GetType call below throw
                        // NullReferenceException.
                        Control source = (Control)field1.GetValue(extension.System.Errors);

                        IEnumerable<FieldInfo> fields2 = source.GetType().GetFields(bindingFlags);

                        foreach (var field2 in fields2)
                        {
                            // The field type must be List<object> itself or a subclass; a
                            // List<ListViewItem> field would not match.
                            if (typeof(List<object>).IsAssignableFrom(field2.FieldType))
                            {
                                items = (List<object>)field2.GetValue(source);
                                break;
                            }
                        }

                        // Only the first Control field is examined: the outer loop stops here
                        // whether or not a list was found inside it.
                        break;
                    }
                }

                // An errors object that keeps no window list (the engine's own error list) gives an empty one.
                return items ?? new List<object>();
            }

            #endregion  // Private Methods

            #region Public Methods (8)

            /// <summary>
            /// Adds through the host's error system rather than to _items directly; the new entry
            /// reaches _items only if the host appends it to the list found by reflection.
            /// </summary>
            public void Add(ErrorItem item)
            {
                ThisExtension.System.Errors.AddError(
                    item.Name, 
                    item.Description, 
                    item.Tag, 
                    item.Level);
            }

            /// <summary>
            /// Clears every entry in the host, whatever its level.
            /// </summary>
            public void Clear()
            {
                ThisExtension.System.Errors.Clear();
            }

            public bool Contains(ErrorItem item)
            {
                bool result = IndexOf(item) > -1;

                return result;
            }

            /// <summary>
            /// The level is derived from the image index with an offset of one: an item showing
            /// image 0 yields (REXErrorLevel)1, and image 2 yields (REXErrorLevel)3. The
            /// ListViewItem's Text becomes the Description.
            /// </summary>
            public ErrorItem CreateNewErrorItem(ListViewItem item)
            {
                return new ErrorItem(
                    item.Name,
                    item.Text,
                    item.Tag,
                    (REXErrorLevel)(item.ImageIndex + 1));
            }

            /// <summary>
            /// Matches on Name alone, not on full ErrorItem equality, and returns the first match,
            /// so items that differ only in description, tag or level are treated as the same.
            /// Every element scanned must be a ListViewItem or the cast throws
            /// InvalidCastException.
            /// </summary>
            public int IndexOf(ErrorItem item)
            {
                int result = -1;

                for (int index = 0; index < _items.Count; index++)
                {
                    ListViewItem listViewItem = (ListViewItem)_items[index];

                    if (listViewItem.Name == item.Name)
                    {
                        result = index;
                        break;
                    }
                }

                return result;
            }

            /// <summary>
            /// Inserts by adding through the host and then moving the newest entry: it takes the
            /// element at Count - 1, removes it and reinserts it at index. This relies on the
            /// host's Count matching _items.Count and on AddError appending to the end of that
            /// list. Example: with three entries, inserting at 1 adds a fourth at position 3, then
            /// moves it to 1.
            /// </summary>
            public void Insert(int index, ErrorItem item)
            {
                Add(item);
                ListViewItem listViewItem = (ListViewItem)_items[Count - 1];
                RemoveAt(Count - 1);

                _items.Insert(index, listViewItem);
            }

            /// <summary>
            /// Yields a fresh ErrorItem for each ListViewItem; elements of other types are skipped
            /// by OfType instead of throwing, unlike IndexOf and the indexer. Changing _items
            /// during the enumeration throws, as with any List enumerator.
            /// </summary>
            public IEnumerator<ErrorItem> GetEnumerator()
            {
                var listViewItems = _items.OfType<ListViewItem>();

                foreach (var listViewItem in listViewItems)
                {
                    ErrorItem item = CreateNewErrorItem(listViewItem);
                    yield return item;
                }
            }

            /// <summary>
            /// When the item is not found, IndexOf returns -1 and nothing is removed; the result
            /// is false.
            /// </summary>
            public bool Remove(ErrorItem item)
            {
                int index = IndexOf(item);
                if (index < 0)
                {
                    return false;
                }

                RemoveAt(index);
                // Success means no entry with this name remains: with two entries named "A", the
                // first is removed and the result is still false.
                bool result = IndexOf(item) < 0;

                return result;
            }

            public void RemoveAt(int index)
            {
                _items.RemoveAt(index);
            }

            #endregion  // Public Methods

            #region Properties (3)

            /// <summary>
            /// Reads the host's count, not _items.Count; Insert depends on the two agreeing.
            /// </summary>
            public int Count
            {
                get
                {
                    return ThisExtension.System.Errors.Count;
                }
            }

            protected List<object> Items
            {
                get
                {
                    return _items;
                }
            }

            #endregion  // Properties

            #region Public Indexers (1)

            public ErrorItem this[int index]
            {
                get
                {
                    // Converts on every read, so the returned struct is a snapshot that later list
                    // changes do not affect.
                    ErrorItem item = CreateNewErrorItem((ListViewItem)_items[index]);
                    return item;
                }
                set
                {
                    // Replacing removes the old entry and inserts the new one through the host, so
                    // the entry at index becomes whatever AddError produced for value.
                    RemoveAt(index);
                    Insert(index, value);
                }
            }

            #endregion  // Indexers

            #region Explicit Interface Methods (11)

            /// <summary>
            /// Returns the index of the first entry with the same name, which is not the new
            /// entry's position when an earlier entry shares its name. Values that are not an
            /// ErrorItem are ignored and give -1.
            /// </summary>
            int IList.Add(object value)
            {
                int index = -1;

                if (value is ErrorItem)
                {
                    Add((ErrorItem)value);
                    index = IndexOf((ErrorItem)value);
                }

                return index;
            }

            bool IList.Contains(object value)
            {
                bool result = false;

                if (value is ErrorItem)
                {
                    result = Contains((ErrorItem)value);
                }

                return result;
            }

            /// <summary>
            /// There is no bounds check: a target array too short for arrayIndex plus the item
            /// count throws IndexOutOfRangeException partway through, after earlier slots have been
            /// written.
            /// </summary>
            void ICollection<ErrorItem>.CopyTo(ErrorItem[] array, int arrayIndex)
            {
                foreach (var item in this)
                {
                    array[arrayIndex] = item;
                    arrayIndex++;
                }
            }

            void ICollection.CopyTo(Array array, int index)
            {
                foreach (var item in this)
                {
                    array.SetValue(item, index);
                    index++;
                }
            }

            IEnumerator IEnumerable.GetEnumerator()
            {
                return GetEnumerator();
            }

            int IList.IndexOf(object value)
            {
                int index = -1;

                if (value is ErrorItem)
                {
                    index = IndexOf((ErrorItem)value);
                }

                return index;
            }

            void IList.Insert(int index, object value)
            {
                if (value is ErrorItem)
                {
                    Insert(index, (ErrorItem)value);
                }
            }

            void IList.Remove(object value)
            {
                if (value is ErrorItem)
                {
                    Remove((ErrorItem)value);
                }
            }

            bool IList.IsFixedSize
            {
                get
                {
                    return false;
                }
            }

            bool IList.IsReadOnly
            {
                get
                {
                    return false;
                }
            }

            bool ICollection<ErrorItem>.IsReadOnly
            {
                get
                {
                    return false;
                }
            }

            bool ICollection.IsSynchronized
            {
                get
                {
                    return false;
                }
            }

            /// <summary>
            /// Returns null, so callers cannot use it as the object of a lock statement;
            /// IsSynchronized reports false.
            /// </summary>
            object ICollection.SyncRoot
            {
                get
                {
                    return null;
                }
            }

            #endregion   // Interface Members

            #region Explicit Interface Indexers (1)

            object IList.this[int index]
            {
                get
                {
                    return this[index];
                }
                set
                {
                    // Values that are not an ErrorItem are ignored without error, as in the other
                    // object-typed members.
                    if (value is ErrorItem)
                    {
                        this[index] = (ErrorItem)value;
                    }
                }
            }

            #endregion  // Interface Members
        }

        /// <summary>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.ErrorItemCollection"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.ErrorItemCollection.CreateNewErrorItem"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.ErrorItemCollection.Count"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.ErrorItemCollection.GetEnumerator"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.ErrorItemCollection.Items"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.ErrorItemCollection.Add"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.ErrorItemCollection.Clear"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.ErrorItemCollection.Contains"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.ErrorItemCollection.IndexOf"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.ErrorItemCollection.Insert"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.ErrorItemCollection.Remove"/>
        /// <seealso cref="REX.Bridges.Common.Extension.BExtensionErrors.ErrorItemCollection.RemoveAt"/>
        public struct ErrorItem : IEquatable<ErrorItem>
        {
            #region Fields

            /// <summary>
            /// <seealso cref="Equals(object)"/>
            /// <seealso cref="Equals(BExtensionErrors.ErrorItem)"/>
            /// <seealso cref="GetHashCode"/>
            /// </summary>
            public readonly string Name;

            /// <summary>
            /// <seealso cref="Equals(object)"/>
            /// <seealso cref="Equals(BExtensionErrors.ErrorItem)"/>
            /// <seealso cref="GetHashCode"/>
            /// </summary>
            public readonly string Description;

            /// <summary>
            /// <seealso cref="Equals(object)"/>
            /// <seealso cref="Equals(BExtensionErrors.ErrorItem)"/>
            /// <seealso cref="GetHashCode"/>
            /// </summary>
            public readonly object Tag;

            /// <summary>
            /// <seealso cref="Equals(object)"/>
            /// <seealso cref="Equals(BExtensionErrors.ErrorItem)"/>
            /// <seealso cref="GetHashCode"/>
            /// </summary>
            public readonly REXErrorLevel Level;

            #endregion   // Fields

            #region Constructors (1)

            public ErrorItem(string name, string description, object tag, REXErrorLevel level)
            {
                Name = name;
                Description = description;
                Tag = tag;
                Level = level;
            }

            #endregion   // Constructors

            #region Public Methods (3)

            public override bool Equals(object value)
            {
                if (value is ErrorItem)
                {
                    return Equals((ErrorItem)value);
                }

                return false;
            }

            /// <summary>
            /// Tag is compared with the object == operator, so two tags count as equal only when
            /// they are the same reference or both null. Name and Description use string value
            /// equality.
            /// </summary>
            public bool Equals(ErrorItem errorItem)
            {
                return Name == errorItem.Name
                    && Description == errorItem.Description
                    && Tag == errorItem.Tag
                    && Level == errorItem.Level;
            }

            /// <summary>
            /// A constant hash stays consistent with Equals for any field values, at the cost of
            /// putting every ErrorItem into the same hash bucket.
            /// </summary>
            public override int GetHashCode()
            {
                return 0;
            }

            #endregion // Public Methods
        }

        /// <summary>
        /// Built on first use by Items and reused afterwards.
        /// </summary>
        private ErrorItemCollection _items;

        #region Constructors (1)

        public BExtensionErrors(BExtension extension)
            : base(extension)
        {
        }

        #endregion // Constructors

        #region Public Methods (25)

        /// <summary>
        /// Shows a modal box only in debug mode; otherwise the message is dropped. The box is
        /// parented to the host main window for the extension's context.
        /// </summary>
        public virtual void ShowErrorInDebug(string message)
        {
            if (Extension.GetSettings() is BExtensionSettings settings && settings.Debug)
            {
                MessageBox.Show(
                    REXLibrary.GetMainWindowForParent(Extension.Context),
                    message,
                    "Error",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Error);
            }
        }
        
        /// <summary>
        /// Uses the same gate and owner as ShowErrorInDebug, with a warning title and icon.
        /// </summary>
        public virtual void ShowWarningInDebug(string message)
        {
            if (Extension.GetSettings() is BExtensionSettings settings && settings.Debug)
            {
                MessageBox.Show(
                    REXLibrary.GetMainWindowForParent(Extension.Context),
                    message,
                    "Warning",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Formats the resource text with the given name and records it as an error with no name.
        /// </summary>
        public virtual void AdbrinoZaCreatedByAnotherExtension(
            string bridgeExtensionName)
        {
            var errorText =
                string.Format(
                Resources.Strings.BExtensionErrors.BridgeCreatedByAnotherExtension_BridgeExtensionName,
                bridgeExtensionName);
            Add(
                null,
                errorText,
                REXErrorLevel.Error);
        }

        /// <summary>
        /// Routed through AddDebug, so the entry is recorded only in debug mode.
        /// </summary>
        public virtual void AddErrorSerializationInfoDoesNotContaintEntry(
            string entryName)
        {
            var errorText =
                string.Format(
                Resources.Strings.BExtensionErrors.SerializationInfoDoesNotContaintEntry_Name,
                entryName);
            AddDebug(errorText);
        }

        public virtual void AddDebug(string description)
        {
            if (Extension.GetSettings() is BExtensionSettings settings && settings.Debug)
            {
                // The (Control)null cast selects the Control overload, which passes the tag on as
                // object. Entries added here are named "Debug" and use the Error level.
                Add(
                    "Debug",
                    description,
                    (Control)null,
                    REXErrorLevel.Error);
            }
        }

        /// <summary>
        /// The one point where entries reach the host; the other overloads here end in this one, so
        /// overriding it changes all of them.
        /// </summary>
        public virtual void Add(
            string name,
            string description,
            object tag,
            REXErrorLevel errorLevel)
        {
            Extension.System.SystemBase.Errors.AddError(
                name,
                description,
                tag,
                errorLevel);
        }

        public virtual void Add(
            BExtensionError extensionError)
        {
            Add(
                extensionError.Name,
                extensionError.Description,
                extensionError.Tag,
                extensionError.ErrorLevel);
        }

        public virtual void Add(
            IEnumerable<BExtensionError> extensionErrors)
        {
            // A null sequence adds nothing; each element is added through Add(BExtensionError).
            if (extensionErrors != null)
            {
                foreach (var extensionError in extensionErrors)
                {
                    Add(extensionError);
                }
            }
        }

        /// <summary>
        /// A call with no arguments passes an empty array and adds nothing.
        /// </summary>
        public virtual void Add(
            params BExtensionError[] extensionErrors)
        {
            Add((IEnumerable<BExtensionError>)extensionErrors);
        }

        public virtual void Add(
            string name,
            string description,
            REXErrorLevel errorLevel)
        {
            // The cast picks the object overload directly; an uncast null would bind to the more
            // specific Control overload.
            Add(name, description, (object)null, errorLevel);
        }

        public virtual void Add(
            string name,
            string description,
            Control control,
            REXErrorLevel errorLevel)
        {
            Add(name, description, (object)control, errorLevel);
        }

        public virtual void AddExtensionStartedWithMoreThanOneRoadObjectSelected()
        {
            Add(
                null,
                Resources.Strings.BExtensionErrors.ExtensionStartedWithMoreThanOneRoadObjectsSelected,
                REXErrorLevel.Error);
        }

        public virtual void AddExtensionStartedWithoutAnyRoadObjectSelected()
        {
            Add(
                null,
                Resources.Strings.BExtensionErrors.ExtensionStartedWithoutAnyRoadObjectSelected,
                REXErrorLevel.Error);
        }

        public virtual void AddCouldNotFoundFamilyFile(string familyFilePath)
        {
            var errorText =
                string.Format(
                Resources.Strings.BExtensionErrors.CouldNotFoundFamilyFile,
                familyFilePath);
            Add(
                null,
                errorText,
                REXErrorLevel.Error);
        }

        /// <summary>
        /// Same as AddCouldNotFoundFamilyFile, but recorded at Warning level.
        /// </summary>
        public virtual void AddCouldNotFoundFamilyFileDefaultFamilyFileWillBeUsed(string familyFilePath)
        {
            var errorText =
                string.Format(
                Resources.Strings.BExtensionErrors.CouldNotFoundFamilyFileDefaultFamilyFileWillBeUsed,
                familyFilePath);
            Add(
                null,
                errorText,
                REXErrorLevel.Warning);
        }

        public virtual void AddCouldNotFoundFamilyXmlFile(string familyXmlFilePath)
        {
            var errorText =
                string.Format(
                Resources.Strings.BExtensionErrors.CouldNotFoundFamilyXmlFile,
                familyXmlFilePath);
            Add(
                null,
                errorText,
                REXErrorLevel.Error);
        }

        public virtual void AddExtensionCantBeRunInDemoMode()
        {
            Add(
                null,
                Resources.Strings.BExtensionErrors.ExtensionCantBeRunInDemoMode,
                REXErrorLevel.Error);
        }

        public virtual void AddExtensionCantBeRunFromWithinFamilyFile()
        {
            Add(
                null,
                Resources.Strings.BExtensionErrors.ExtensionCantBeRunFromWithinFamilyFile,
                REXErrorLevel.Error);
        }

        public virtual void AddRevitIsInstallWithoutServisPack()
        {
            Add(
                null,
                Resources.Strings.BExtensionErrors.RevitIsInstallWithoutServisPack,
                REXErrorLevel.Error);
        }

        public virtual void AddRevitWasUnableToCreateLoftFormFor(string elementMassName)
        {
            var errorText =
                string.Format(
                Resources.Strings.BExtensionErrors.RevitWasUnableToCreateLoftFormFor,
                elementMassName);
            Add(
                null,
                errorText,
                REXErrorLevel.Error);
        }

        public virtual void Clear()
        {
            Extension.System.SystemBase.Errors.Clear();
        }

        /// <summary>
        /// Matches are copied into a separate list first, because removing from Items while its
        /// enumerator walks _items would throw InvalidOperationException. Each removal goes through
        /// Remove, which matches by name, so it takes out the first entry carrying that name.
        /// </summary>
        public virtual void Clear(REXErrorLevel level)
        {
            List<ErrorItem> items = new List<ErrorItem>(
                Items.Where(b => 
                    b.Level == level));

            foreach (var item in items)
            {
                Items.Remove(item);
            }
        }

        public virtual void Close()
        {
            Extension.System.SystemBase.Errors.Close();
        }

        /// <summary>
        /// Counts by enumerating Items and converting every entry, so it reads the reflected list,
        /// whereas Count asks the host.
        /// </summary>
        public virtual int get_Count(REXErrorLevel level)
        {
            int count = Items.Count(b => 
                b.Level == level);

            return count;
        }

        /// <summary>
        /// Prefers the host main window as owner and falls back to the extension's form when none
        /// is found.
        /// </summary>
        public virtual void Show()
        {
            IWin32Window owner = REXLibrary.GetMainWindowForParent(Extension.ThisContext);
            
            if (owner == null)
            {
                owner = Extension.GetForm();
            }
            
            Extension.System.SystemBase.Errors.Show(true, owner);
        }

        #endregion // Public Methods

        #region Public Properties (3)

        /// <summary>
        /// Total across all levels; get_Count filters by one level.
        /// </summary>
        public virtual int Count
        {
            get
            {
                return Extension.System.SystemBase.Errors.Count;
            }
        }

        public virtual bool Is
        {
            get
            {
                return Extension.System.SystemBase.Errors.Is;
            }
        }

        /// <summary>
        /// The collection, and with it the reflected list reference, is built on first access and
        /// cached for the life of this object.
        /// </summary>
        public ErrorItemCollection Items
        {
            get
            {
                if (_items == null)
                {
                    _items = new ErrorItemCollection(ThisExtension);
                }

                return _items;
            }
        }

        #endregion // Public Properties
    }
}
