namespace Rcad.Common.Reinforcement
{
    /// <summary>
    /// One row of the beam reinforcement table: the element's name and quantity, its section
    /// (a negative size is not written) and the ids, kinds and continuity of its bars and
    /// stirrups with the stirrup spacings and their bar counts.
    /// </summary>
    public class sRnfTableBeamPar
    {
        public string Name = "";
        public int Quantity = 1;
        public double SectionHeight = -1.0;
        public double SectionWidth = -1.0;
        public int[] BarId;
        public int[] BarType;
        public bool[] BarContinuous;
        public int[] StirId;
        public int[] StirType;
        public double[] StirSpacing;
        public int[] SpacingNum;
        public string Remarks = "";
    }

    /// <summary>
    /// One row of the column reinforcement table: the element's name and quantity, the layers,
    /// levels and offsets of its bottom and top, its height, its section (a negative size is not
    /// written) and the ids and kinds of its bars and stirrups with the stirrup spacings and their
    /// bar counts.
    /// </summary>
    public class sRnfTableColumnPar
    {
        public string Name = "";
        public int Quantity = 1;
        public string LayerNameBottom = "";
        public double LevelBottom;
        public double LevelBottomOffset;
        public string LayerNameTop = "";
        public double LevelTop;
        public double LevelTopOffset;
        public double ColumnHeight;
        public double SectionHeight = -1.0;
        public double SectionWidth = -1.0;
        public double SectionDiameter = -1.0;
        public int[] BarId = new int[0];
        public int[] StirId = new int[0];
        public int[] StirType = new int[0];
        public double[] StirSpacing;
        public int[] SpacingNum;
    }
}
