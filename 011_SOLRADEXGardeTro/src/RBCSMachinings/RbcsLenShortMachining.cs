namespace SOLRADEX.GardeTro.RBCSMachinings
{
    public class RbcsLenShortMachining : RbcsMachining
    {
        /// <summary>
        /// Three independent values: TLength is stored, not computed from LValue and SValue, so
        /// callers must keep them consistent.
        /// </summary>
        private double lValue;
        private double sValue;
        private double tLength;
        /// <summary>
        /// Construct a RbcsLenShortMachining.
        /// </summary>
        public RbcsLenShortMachining() { }
        /// <summary>
        /// Gets or sets long sides of the rectangle.
        /// </summary>
        public double LValue { get { return lValue; } set { lValue = value; } }
        /// <summary>
        /// Gets or sets short sides of the rectangle.
        /// </summary>
        public double SValue { get { return sValue; } set { sValue = value; } }
        /// <summary>
        /// Gets or sets total length of the ractangle segment.
        /// </summary>
        public double TLength { get { return tLength; } set { tLength = value; } }
    }
}
