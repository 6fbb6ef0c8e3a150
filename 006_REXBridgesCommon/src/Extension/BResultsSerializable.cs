/*
 * Wraps serializable extension data that is tied to an owning BResults and reaches the extension,
 * application and context through that owner. During deserialization the owner is not read from
 * the SerializationInfo. It is taken from a dictionary carried by the StreamingContext, under the
 * ResultsRef key. Callers must therefore deserialize with a context like the one
 * NewStreamingContext builds. Every host accessor runs through ResultsRef, then Extension, so each
 * one depends on the stored results reference.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Runtime.Serialization;

using REX.Bridges.Common.Utilities;

namespace REX.Bridges.Common.Extension
{
    [Serializable]
    public class BResultsSerializable : REX.Common.REXExtensionDataSerializable, IBExtensionChildObject
    {
        /// <summary>
        /// Dictionary key for the owning BResults; NewStreamingContext writes it and the
        /// deserialization constructor reads it back.
        /// </summary>
        protected const string ResultsRefContextName = "ResultsRef";

        /// <summary>
        /// Owning results, set once by either constructor and never reassigned.
        /// </summary>
        private BResults m_ResultsRef;

        public BResultsSerializable(BResults results)
            : base()
        {
            this.m_ResultsRef = results;
        }

        /// <summary>
        /// Rebuilds the owner link from the context rather than from info. It throws through
        /// BException helpers when the context has no dictionary, when the key is absent, or when
        /// the entry is not a BResults.
        /// </summary>
        protected BResultsSerializable(System.Runtime.Serialization.SerializationInfo info, System.Runtime.Serialization.StreamingContext context)
        {
            if (!context.IsDictionarised())
            {
                BException.ThrowExceptionStreamingContextIsNotDictionarised();
            }

            if (!context.TryGetValue<object>(BResultsSerializable.ResultsRefContextName, out object value))
            {
                BException.ThrowArgumentExceptionStreamingContextDoesNotContainEntry(BResultsSerializable.ResultsRefContextName);
            }

            // The "as" cast yields null for an entry of another type, so a present but wrong-typed
            // value reaches the second throw, which names the expected type.
            this.m_ResultsRef = value as BResults;
            if (this.m_ResultsRef == null)
            {
                BException.ThrowArgumentExceptionStreamingContextDoesNotContainEntry(BResultsSerializable.ResultsRefContextName, typeof(BResults));
            }
        }

        /// <summary>
        /// Hidden from designers and property grids, and resolved through ResultsRef on each read
        /// rather than cached.
        /// </summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual BExtension Extension { get { return this.ResultsRef.Extension; } }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual REX.Common.REXApplication ThisApplication { get { return this.Extension.ThisApplication; } }

        [Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual Autodesk.REX.Common.REXContext ThisContext { get { return this.Extension.ThisContext; } }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [Browsable(false)]
        public virtual REX.Common.REXExtension ThisExtension { get { return this.Extension; } }

        /// <summary>
        /// Writes only what the base class writes; the owner reference is restored from the
        /// context, not from info.
        /// </summary>
        public override void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            base.GetObjectData(info, context);
        }

        /// <summary>
        /// The context uses StreamingContextStates.All and carries a two-entry dictionary: the
        /// owner under ResultsRefContextName and the extension under "Extension". This satisfies
        /// the deserialization constructor's checks.
        /// </summary>
        public virtual StreamingContext NewStreamingContext()
        {
            var serializationDict = new Dictionary<string, object>();
            serializationDict.Add(BResultsSerializable.ResultsRefContextName, this.ResultsRef);
            serializationDict.Add("Extension", this.Extension);
            StreamingContext result = new StreamingContext(StreamingContextStates.All, serializationDict);
            return result;
        }

        protected virtual BResults ResultsRef { get { return this.m_ResultsRef; } }

        /// <summary>
        /// The explicit interface exposes the owning results as this object's parent.
        /// </summary>
        IBExtensionObject IBExtensionChildObject.ExtensionParentObject { get { return this.ResultsRef; } }
    }
}
