/*
 * Holds BElementCategory items, filters them by the runtime type of each item's category type, and
 * turns lists of IBElementCategoryType into Base64 text and back through BinaryFormatter.
 * GetVisible walks the items and keeps those that IsVisible accepts. IsVisible compares the
 * ElementCategoryType runtime type of an item with the types of the entries in VisibleTypes.
 * Serialize and Deserialize are static and share no state with instances. Deserialize's nested
 * binder limits which types the stream may name.
 */
using System;
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.IO;
using System.Linq;
using System.Text;
using REX.Bridges.Common.Bridge.ElementCategory;

namespace REX.Bridges.Common.Collections
{
    public class BElementCategories : BCollection<BElementCategory>
    {
        /// <summary>
        /// Callers fill this through VisibleTypes. IsVisible uses only the runtime types of its
        /// entries, so one instance per type is enough, and an empty list hides every category.
        /// </summary>
        private List<IBElementCategoryType> _VisibleTypes = new List<IBElementCategoryType>();

        #region Constructors

        public BElementCategories()
            : base()
        {
        }

        public BElementCategories(IList<BElementCategory> items)
            : base(items) 
        {
        }
        #endregion

        #region Methods

        /// <summary>
        /// Writes the whole object graph to memory, then Base64-encodes the bytes so the result can
        /// be stored as text. Every type in the graph must be serializable or BinaryFormatter
        /// throws.
        /// </summary>
        public static string Serialize(List<IBElementCategoryType> categoryTypes)
        {
            BinaryFormatter binaryFormatter = new BinaryFormatter();

            string serializedCategoryTypes = null;

            using (MemoryStream memoryStream = new MemoryStream())
            {
                binaryFormatter.Serialize(memoryStream, categoryTypes);

                byte[] imageBytes = memoryStream.ToArray();

                serializedCategoryTypes = Convert.ToBase64String(imageBytes);    
            }

            return serializedCategoryTypes;
        }

        /// <summary>
        /// Reverses Serialize. Convert.FromBase64String throws FormatException on malformed text.
        /// The result is null when the root object is not a List&lt;IBElementCategoryType&gt;.
        /// </summary>
        public static List<IBElementCategoryType> Deserialize(string categoryTypes)
        {
           BinaryFormatter binaryFormatter = new BinaryFormatter();
           binaryFormatter.Binder = new CategoryTypesBinder();
           List<IBElementCategoryType> categoryTypesCollection = null;
           byte[] imageBytes = Convert.FromBase64String(categoryTypes);

            using (MemoryStream memoryStream = new MemoryStream())
            {
                memoryStream.Write(imageBytes, 0, imageBytes.Length);

                // Writing leaves the position at the end, so without this rewind Deserialize would
                // start reading past the data.
                memoryStream.Position = 0;

                Object deserializedObj = binaryFormatter.Deserialize(memoryStream);

                categoryTypesCollection = deserializedObj as List<IBElementCategoryType>;
            }
            return categoryTypesCollection;
        }

        private sealed class CategoryTypesBinder : SerializationBinder
        {
            /// <summary>
            /// Throws SerializationException for any name GetType cannot resolve, because
            /// throwOnError is false and null falls through. It also throws for anything besides
            /// the list or array of IBElementCategoryType, primitives, enums, string or
            /// implementers of IBElementCategoryType. Every type in the graph is checked, so a
            /// field of another type inside an accepted class also fails.
            /// </summary>
            public override Type BindToType(string assemblyName, string typeName)
            {
                Type type = Type.GetType(typeName + ", " + assemblyName, false);
                if (type != null && (type == typeof(List<IBElementCategoryType>) || type == typeof(IBElementCategoryType[])
                    || type.IsPrimitive || type.IsEnum || type == typeof(string) || typeof(IBElementCategoryType).IsAssignableFrom(type)))
                {
                    return type;
                }
                throw new SerializationException("Unexpected type: " + typeName);
            }
        }

        protected override void ClearItems()
        {
            base.ClearItems();
        }

        protected override void InsertItem(int index, BElementCategory item)
        {
            base.InsertItem(index, item);
        }

        protected override void RemoveItem(int index)
        {
            base.RemoveItem(index);
        }

        protected override void SetItem(int index, BElementCategory item)
        {
            base.SetItem(index, item);
        }

        /// <summary>
        /// The prefix uses the runtime type name, so a subclass prints its own name.
        /// </summary>
        public override string ToString()
        {
            StringBuilder builder = new StringBuilder();

            builder.Append(this.GetType().Name + ": [");

            foreach (BElementCategory category in this)
            {
                builder.Append(category.ToString());
                builder.Append(" ,");
            }

            if (this.Count > 0)
            {
                // Each item is followed by " ,", and here the trailing two characters are cut. Two
                // categories A and B give "BElementCategories: [A ,B]". An empty collection skips
                // the cut and gives "BElementCategories: []".
                builder.Remove(builder.Length - 2, 2);
            }
            builder.Append("]");

            return builder.ToString();
        }

        #endregion

        #region Properties

        public virtual List<IBElementCategoryType> VisibleTypes
        {
            get
            {
                return _VisibleTypes;
            }
        }
        #endregion

        #region Methods
        /// <summary>
        /// Lazy: nothing is tested until the caller enumerates, so the result reflects the items
        /// and VisibleTypes at that moment.
        /// </summary>
        public virtual IEnumerable<BElementCategory> GetVisible()
        {
            foreach(var category in this)
            {
                if(IsVisible(category))
                {
                    yield return category;
                }
            }
        }

        public virtual Boolean IsVisible(BElementCategory elementCategory)
        {
           bool visible = false;
            foreach(var elementType in VisibleTypes)
            {
                
                // Matches by exact runtime type, not by instance or inheritance, so a subclass of
                // a visible type is not matched. A null ElementCategoryType throws here whenever
                // VisibleTypes is non-empty.
                if(elementType.GetType() == elementCategory.ElementCategoryType.GetType())
                {
                    
                    visible = true;
                }
            }
           
           
            return visible;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Recomputed from the current items on every get; nothing is cached.
        /// </summary>
        public virtual String Hash
        {
            get
            {
                String hash = BElementCategory.GetElementCategoriesIds(this);
                    

                return hash;
            }
        }

        #endregion
    }
}
