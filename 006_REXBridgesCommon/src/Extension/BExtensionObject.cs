/*
 * Base for objects that belong to a BExtension and can carry it through serialization. Normal
 * construction takes the extension directly. The serialization constructor recovers it from a
 * StreamingContext whose dictionary must hold it under the key "Extension". UpdateStreamingContext
 * writes that entry, and NewStreamingContext builds a fresh context that already holds it.
 */
using System.Collections.Generic;
using System.ComponentModel;
using System.Runtime.Serialization;
using Autodesk.REX.Common;
using REX.Bridges.Common.Utilities;
using REX.Common;

namespace REX.Bridges.Common.Extension
{
    public abstract class BExtensionObject : REXExtensionObject, IBExtensionObject
    {
        #region Constructors (1)

        protected BExtensionObject(BExtension extension)
            : base(extension)
        {
            // The check runs after the base constructor has already received the value, so a null
            // reaches the base first.
            if (extension == null)
            {
                BException.ThrowArgumentNullException(
                    BException.ArgumentName.Extension);
            }
        }

        protected BExtensionObject(
            SerializationInfo info,
            StreamingContext context)
            : base(GetExtension(context))
        {
        }

        #endregion // Constructors

        #region Methods (3)

        // Public Methods 

        public static BExtension GetExtension(StreamingContext context)
        {
            // Throws unless the context carries a dictionary, and throws again when the
            // "Extension" entry yields null, so a returned value is never null.
            if (!context.IsDictionarised())
            {
                BException.ThrowExceptionStreamingContextIsNotDictionarised();
            }

            BExtension result =  context.GetValueOrDefault<BExtension>("Extension");

            if (result == null)
            {
                BException.ThrowArgumentExceptionStreamingContextDoesNotContainEntry(
                    "Extension", typeof(BExtension));
            }

            return result;
        }

        public static StreamingContext UpdateStreamingContext(StreamingContext context, BExtension extension)
        {
            if (!context.IsDictionarised())
            {
                BException.ThrowExceptionStreamingContextIsNotDictionarised();
            }

            if (extension == null)
            {
                BException.ThrowArgumentNullException(
                    BException.ArgumentName.Extension);
            }
            
            Dictionary<string, object> dictionary = context.GetDictionary();
            // Dictionary.Add throws ArgumentException if "Extension" is already present, so a
            // given context can be updated only once.
            dictionary.Add("Extension", extension);

            return context;
        }

        public virtual StreamingContext NewStreamingContext()
        {
            Dictionary<string, object> dictionary = new Dictionary<string, object>();

            StreamingContext streamingContext = new StreamingContext(
                StreamingContextStates.All,
                dictionary);

            return UpdateStreamingContext(streamingContext, Extension);
        }

        #endregion // Methods

        #region Properties (4)
        
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual BExtension Extension
        {
            get
            {
                // Null when the extension is not a BExtension.
                return ThisExtension as BExtension;
            }
        }

        /// <summary>
        /// These new members return the base values only to attach the attributes, which keep them
        /// out of the property grid and out of designer serialization.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public new REXApplication ThisApplication
        {
            get
            {
                return base.ThisApplication;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public new REXContext ThisContext
        {
            get
            {
                return base.ThisContext;
            }
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public new REXExtension ThisExtension
        {
            get
            {
                return base.ThisExtension;
            }
        }

        #endregion // Properties
    }
}
