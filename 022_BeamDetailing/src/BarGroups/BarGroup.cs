namespace BarGroups
{
    /// <summary>
    /// One zone of equally spaced bars or stirrups along the beam: the offset of its first bar
    /// from the start of the distribution, its length (the spacings between its bars), the spacing
    /// and the count of bars. Quantity and Weight feed the bar schedule. The obfuscated names are the
    /// ones the drawers use: LYKVC0rCp (offset), SkZqs7Jkb (length), UoYhPEtV5 (spacing) and
    /// oieiDr9xW (count); xdQAH0pTv sets all four. dOffsetBeg, dOffsetEnd, dSpace and nBar are the
    /// names of the detailing-host zone export.
    /// </summary>
    internal class BarGroup
    {
        public double LYKVC0rCp;
        public double SkZqs7Jkb;
        public double UoYhPEtV5;
        public int oieiDr9xW;
        public double Weight;

        public void xdQAH0pTv(double offset, double length, double spacing, int count)
        {
            LYKVC0rCp = offset;
            SkZqs7Jkb = length;
            UoYhPEtV5 = spacing;
            oieiDr9xW = count;
        }

        public double Start
        {
            get { return LYKVC0rCp; }
            set { LYKVC0rCp = value; }
        }

        /// <summary>
        /// The end of the zone: its offset plus its length.
        /// </summary>
        public double End
        {
            get { return LYKVC0rCp + SkZqs7Jkb; }
        }

        public int Count
        {
            get { return oieiDr9xW; }
            set { oieiDr9xW = value; }
        }

        public int Quantity
        {
            get { return oieiDr9xW; }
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
            get { return SkZqs7Jkb; }
        }

        public double dSpace
        {
            get { return UoYhPEtV5; }
        }

        public int nBar
        {
            get { return oieiDr9xW; }
        }
    }
}
