using System;

namespace SOLRADEX.GardeTro.RBCSMachinings
{
    public abstract class RbcsMachining
    {
        /// <summary>
        /// Count, Active and Type are read-only outside the assembly; only internal code or the
        /// copy constructor sets them.
        /// </summary>
        internal long countValue; 
        internal long activeFlag;
        /// <summary>
        /// Remove and Append are write-only from outside. The copy constructor copies appendText
        /// but not removeValue.
        /// </summary>
        internal long removeValue;
        internal string appendText;
        internal string typeName;

        public RbcsMachining()
        { 
        }

        public RbcsMachining(RbcsMachining MachToCopy)
        {
            this.activeFlag = MachToCopy.Active;
            this.appendText = MachToCopy.appendText;
            this.typeName = MachToCopy.Type;
            this.countValue = MachToCopy.Count;
        }

        /// <summary>
        /// Number of machining stored.
        /// </summary>
        public long Count { get { return countValue; } }
        /// <summary>
        /// Number activate machining. NB: Only 1 activated per work.
        /// </summary>
        public long Active { get { return activeFlag; } }        
        /// <summary>
        /// Work type Description.
        /// </summary>
        public string Type{ get { return typeName; } }
        /// <summary>
        /// Set the number of work
        /// </summary>
        public long Remove { set { removeValue = value; } }
        /// <summary>
        /// Set the text to append
        /// </summary>
        public string Append { set { appendText = value; } }
    }
}
