using System;
using System.Runtime.Serialization;

namespace REX.Bridges.Common.Bridge
{
    /// <summary>
    /// Represents a Child <see cref="REX.Bridges.Common.Bridge.BElement"/> to a another Parent BElement.
    /// </summary>
    /// <typeparam name="T">The Parent BElement Type.</typeparam>
    [Serializable]
    public abstract class BElementChild<T> : BElement where T : BElement
    {
        /// <summary>
        /// The parent is passed to the base constructor, which stores it as the extension parent
        /// that Parent later reads back.
        /// </summary>
        public BElementChild(T parent)
            : base(parent)
        {
        }

        /// <summary>
        /// Constructs a new BElementChild from the given <see cref="SerializationInfo"/>.
        /// </summary>
        /// <param name="info"></param>
        /// <param name="context"></param>
        public BElementChild(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {
        }

        /// <summary>
        /// Gets the related <see cref="REX.Bridges.Common.Bridge.BBridge"/> of the parent.
        /// </summary>
        public override BBridge Bridge
        {
            get
            {
                // Children have no bridge of their own; a null Parent throws here rather than
                // returning null.
                return Parent.Bridge;
            }
        }

        /// <summary>
        /// Gets the related Parent Element.
        /// </summary>
        public virtual T Parent
        {
            get
            {
                // The as-cast yields null when the stored extension parent is not a T, so Parent
                // can be null even though the constructor took a T.
                return ExtensionParentObject as T;
            }
        }
    }
}
