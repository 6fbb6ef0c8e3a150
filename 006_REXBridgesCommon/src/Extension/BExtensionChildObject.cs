/*
 * Base class for objects owned by another extension object. Each child stores its parent and takes
 * its extension from that parent at construction, and it walks the parent again when the base
 * extension is null. For serialization, the parent travels in a dictionary-backed StreamingContext
 * under the key ExtensionParentObject. NewStreamingContext writes this object's parent into that
 * context, and the deserialization constructor reads it back to restore the link. A null parent,
 * or a context without a dictionary or without that entry, raises an exception through BException.
 */
namespace REX.Bridges.Common.Extension
{
    using REX.Bridges.Common.Resources.Dialogs;
    using REX.Bridges.Common.Utilities;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Runtime.Serialization;

    public abstract class BExtensionChildObject : BExtensionObject, IBExtensionChildObject
    {
        private readonly IBExtensionObject extensionParentObjectCore;

        /// <summary>
        /// The parent must be non-null. FindParentExtension throws otherwise, before the field is
        /// set.
        /// </summary>
        public BExtensionChildObject(IBExtensionObject extensionParentObject)
            : base(FindParentExtension(extensionParentObject))
        {
            this.extensionParentObjectCore = extensionParentObject;
        }

        /// <summary>
        /// Deserialization goes through the public constructor, so the parent found in the context
        /// gets the same null check.
        /// </summary>
        protected BExtensionChildObject(SerializationInfo info, StreamingContext context)
            : this(GetExtensionParentObject(context))
        {
        }
        
        public static BExtension FindExtension(IBExtensionChildObject extensionChildObject)
        {
            if (extensionChildObject == null)
            {
                BException.ThrowArgumentNullException(BException.ArgumentName.ExtensionChildObject);
            }

            // Controls find their extension through the control hierarchy rather than the parent
            // chain. Other children ask their parent, and a missing parent throws.
            IBExtensionControl extensionControl = extensionChildObject as IBExtensionControl;

            if (extensionControl != null)
            {
                return BExtensionControl.FindExtension(extensionControl);
            }

            IBExtensionObject extensionParentObject = extensionChildObject.ExtensionParentObject;
            
            if (extensionParentObject == null)
            {
                BException.ThrowExceptionExtensionChildObjectHasNoParentObject(extensionChildObject.GetType());
            }

            return extensionParentObject.Extension;
        }
        private static BExtension FindParentExtension(IBExtensionObject extensionParentObject)
        {
            if (extensionParentObject == null)
            {
                BException.ThrowArgumentNullException(BException.ArgumentName.ExtensionParentObject);
            }

            return extensionParentObject.Extension;
        }

        public static IBExtensionObject GetExtensionParentObject(StreamingContext context)
        {
            if (!BEx.IsDictionarised(context))
            {
                BException.ThrowExceptionStreamingContextIsNotDictionarised();
            }

            IBExtensionObject extensionParentObject = BEx.GetValueOrDefault<IBExtensionObject>(context, "ExtensionParentObject");

            if (extensionParentObject == null)
            {
                BException.ThrowArgumentExceptionStreamingContextDoesNotContainEntry("ExtensionParentObject", typeof(IBExtensionObject));
            }

            return extensionParentObject;
        }

        public static StreamingContext UpdateStreamingContext(StreamingContext context, IBExtensionObject extensionParentObject)
        {
            if (!BEx.IsDictionarised(context))
            {
                BException.ThrowExceptionStreamingContextIsNotDictionarised();
            }

            if (extensionParentObject == null)
            {
                BException.ThrowArgumentNullException(BException.ArgumentName.ExtensionParentObject);
            }

            Dictionary<string, object> data = BEx.GetDictionary(context);

            // An existing entry is removed first, so Add never fails on a duplicate key and the
            // latest parent wins.
            if (data.ContainsKey("ExtensionParentObject"))
            {
                data.Remove("ExtensionParentObject");
            }

            data.Add("ExtensionParentObject", extensionParentObject);

            return context;
        }
        public override System.Runtime.Serialization.StreamingContext NewStreamingContext()
        {
            System.Runtime.Serialization.StreamingContext context = base.NewStreamingContext();

            UpdateStreamingContext(context, this.ExtensionParentObject);

            return context;
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public override BExtension Extension
        {
            // Falls back to FindExtension when the base holds no extension. That call throws for a
            // child that has no parent.
            get { return base.Extension != null ? base.Extension : FindExtension(this); }
        }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual IBExtensionObject ExtensionParentObject { get { return this.extensionParentObjectCore; } }
    }
}
