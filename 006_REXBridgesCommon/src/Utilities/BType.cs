using System;

namespace REX.Bridges.Common.Utilities
{
    /// <summary>
    /// A strongly-typed type holder for a specific type.
    /// </summary>
    /// <typeparam name="T">The type to hold.</typeparam>
    public class BType<T> : IBType
    {
        private readonly Type _Type;
        /// <summary>
        /// Gets the System.Type.
        /// </summary>
        public Type Type { get { return _Type; } }
        /// <summary>
        /// Initializes the new instance of the BType&lt;T&gt;.
        /// </summary>
        /// <param name="type">The System.Type to contain.</param>
        public BType(Type type)
        {
            // Both checks run before the field is set, so a held type is never null and is always
            // T or derived from T.
            if (type == null)
                BException.ThrowArgumentNullException(BException.ArgumentName.Type);
            if (!(typeof(T).IsAssignableFrom(type)))
                BException.ThrowInvalidCastException(BException.ArgumentName.Type, type, typeof(T));
            _Type = type;
        }
        /// <summary>
        /// Cast the BType&lt;T&gt; to its System.Type.
        /// </summary>
        /// <param name="type">A BType&lt;T&gt; instance.</param>
        /// <returns>The BType&lt;T&gt; System.Type.</returns>
        public static implicit operator Type(BType<T> type)
        {
            // A null BType here throws, since the field is read without a check.
            return (type._Type);
        }
        /// <summary>
        /// Cast System.Type to this.
        /// </summary>
        /// <param name="type">A System.Type instance.</param>
        /// <returns>A new BType&lt;T&gt; instance.</returns>
        public static implicit operator BType<T>(Type type)
        {
            // This conversion runs the constructor checks, so assigning an incompatible Type
            // throws.
            return new BType<T>(type);
        }
        public static Boolean operator ==(BType<T> type, Object obj)
        {
            // A null left side equals only null; otherwise Equals decides, which accepts either a
            // BType or a plain Type.
            if (Object.ReferenceEquals(type, null))
                return (Object.ReferenceEquals(obj, null));
            else
                return (type.Equals(obj));
        }
        public static Boolean operator !=(BType<T> type, Object obj)
        {
            return (!(type == obj));
        }
        public override Boolean Equals(Object obj)
        {
            if (Object.ReferenceEquals(this, obj))
                return (true);
            else if (Object.ReferenceEquals(obj, null))
                return (false);
            IBType cType = obj as IBType;
            if (cType != null)
                return (this.Type == cType.Type);
            Type rType = obj as Type;
            if (rType != null)
                return (this.Type == rType);
            return false;
        }
        public override Int32 GetHashCode()
        {
            // A constant hash keeps Equals and GetHashCode consistent when a BType equals a plain
            // Type, at the cost of all instances landing in one hash bucket.
            return (0);
        }
    }
}
