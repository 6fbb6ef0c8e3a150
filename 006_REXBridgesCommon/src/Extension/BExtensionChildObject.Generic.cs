/*
 * Typed variant of the child object base: it hands the parent to the untyped base and returns it
 * as T through Parent by casting the stored ExtensionParentObject.
 */
namespace REX.Bridges.Common.Extension
{
    using System.Runtime.Serialization;

    public abstract class BExtensionChildObject<T> :
        BExtensionChildObject
        where T : IBExtensionObject
    {
        public BExtensionChildObject(T extensionParent)
            : base(extensionParent)
        {

        }

        protected BExtensionChildObject(SerializationInfo info, StreamingContext context)
            : base(info, context)
        {

        }

        public virtual T Parent
        {
            get { return (T)this.ExtensionParentObject; }
        }
    }
}
