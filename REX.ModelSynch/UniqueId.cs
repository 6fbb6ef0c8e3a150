using System;

namespace REX.ModelSynch
{
    /// <summary>
    /// Identity of an element in the host it came from. Each host has its own kind of id; ids of
    /// different kinds are never equal.
    /// </summary>
    [Serializable]
    public abstract class UniqueId
    {
        private readonly string m_value;

        protected UniqueId(string value)
        {
            m_value = value;
        }

        /// <summary>
        /// The id as the host writes it.
        /// </summary>
        public string AsString()
        {
            return m_value;
        }

        /// <summary>
        /// True when the id holds no value.
        /// </summary>
        public bool IsNull()
        {
            return string.IsNullOrEmpty(m_value);
        }

        /// <summary>
        /// Same kind of id and same value; a null id equals nothing.
        /// </summary>
        public bool IsEqual(UniqueId other)
        {
            if (ReferenceEquals(other, null) || IsNull() || other.IsNull())
                return false;
            return GetType() == other.GetType() && string.Equals(m_value, other.m_value, StringComparison.Ordinal);
        }
    }

    /// <summary>
    /// Id as the BIM host writes an element's UniqueId; the analysis-program module uses it for its
    /// bar ids as well.
    /// </summary>
    [Serializable]
    public class RvtUniqueId : UniqueId
    {
        public RvtUniqueId(string uniqueId)
            : base(uniqueId)
        {
        }
    }

    /// <summary>
    /// Id of an object of a detailing drawing (its drawing handle).
    /// </summary>
    [Serializable]
    public class SolradexUniqueId : UniqueId
    {
        public SolradexUniqueId(string handle)
            : base(handle)
        {
        }
    }
}
