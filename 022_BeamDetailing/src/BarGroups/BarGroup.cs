namespace BarGroups
{
    /// <summary>
    /// One zone of equally spaced bars or stirrups along the beam: the offset of its first bar
    /// from the start of the distribution, its length (the spacings between its bars), the spacing
    /// and the count of bars. Quantity and Weight feed the bar schedule. Set sets all four.
    /// dOffsetBeg, dOffsetEnd, dSpace and nBar are the names of the detailing-host zone export.
    /// </summary>
    internal class BarGroup
    {
        public double Offset;
        public double Length;
        public double Spacing;
        public int BarCount;
        public double Weight;

        public void Set(double offset, double length, double spacing, int count)
        {
            Offset = offset;
            Length = length;
            Spacing = spacing;
            BarCount = count;
        }

        public double Start
        {
            get { return Offset; }
            set { Offset = value; }
        }

        /// <summary>
        /// The end of the zone: its offset plus its length.
        /// </summary>
        public double End
        {
            get { return Offset + Length; }
        }

        public int Count
        {
            get { return BarCount; }
            set { BarCount = value; }
        }

        public int Quantity
        {
            get { return BarCount; }
        }

        public double dOffsetBeg
        {
            get { return Start; }
        }

        /// <summary>
        /// The zone's reach from its begin offset (its length): the zone export ends a zone at
        /// dOffsetBeg + dOffsetEnd.
        /// </summary>
        public double dOffsetEnd
        {
            get { return Length; }
        }

        public double dSpace
        {
            get { return Spacing; }
        }

        public int nBar
        {
            get { return BarCount; }
        }
    }
}
