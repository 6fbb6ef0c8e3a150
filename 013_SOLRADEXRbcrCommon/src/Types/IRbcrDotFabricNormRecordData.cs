namespace SOLRADEX.RbcrCommon.Types
{
	/// <summary>
	/// IRbcrDotFabricNormRecordData is provided to record the algorithm which is not future considered in coding, such as special bending.
	/// </summary>
	public class IRbcrDotFabricNormRecordData
	{
		#region private member

		/// <summary>
		/// Every per-side array holds exactly two entries: index 0 is the bending side and index 1
		/// is the other side. SideNum exposes this fixed count.
		/// </summary>
		private const int sideNum = 2;
		private string m_Name;
		private double[] m_BendingDia;
		private double[] m_Diameter;
		private double[] m_Spacing;
		private double[] m_Lap;
		private double[] m_Length;
		private double[][] m_EndLength;
		private double m_WeightPerArea;
		private double m_Weight;
		private double[] m_Section;
		private double[] m_HookBendingDia;
		private double[] m_HookAngle;
		private double[][] m_HookLength;
		private double[] m_HookLength90;
		private double[] m_HookLength180;
		private double[] m_HookLength135;
		private int[] m_lapBarsNum;
		private int m_Adets;
		
		private bool m_IsChecked;
		private bool m_IsPanel;

		#endregion

		#region public access

		/// <summary>
		/// IRbcrDotFabricNormRecordData is provided to record the algorithm which is not future considered in coding, such as special bending,it always have two sides,one is bending side,the other is left side.
		/// </summary>
		public IRbcrDotFabricNormRecordData()
		{
			m_Name = "";
			m_BendingDia = new double[sideNum];
			m_Diameter = new double[sideNum];
			// Only the outer arrays of the jagged fields are allocated here. Each side's inner
			// array stays null until it is assigned.
			m_EndLength = new double[sideNum][];
			m_HookBendingDia = new double[sideNum];
			// As with EndLength, the per-side hook length arrays start as null entries.
			m_HookLength = new double[sideNum][];
			m_HookLength90 = new double[sideNum];
			m_HookLength180 = new double[sideNum];
			m_HookLength135 = new double[sideNum];
			m_Lap = new double[sideNum];
			m_Length = new double[sideNum];
			m_lapBarsNum = new int[sideNum];
			m_Section = new double[sideNum];
			// HookAngle is not allocated here and stays null until set.
			m_Spacing = new double[sideNum];
		}

		/// <summary>
		/// It represents number of fabric norm's side.The max value is 2.
		/// </summary>
		public int SideNum
		{
			get { return sideNum; }
		}

		/// <summary>
		/// It represents name of fabric norm.
		/// </summary>
		public string Name
		{
			get { return m_Name; }
			set { m_Name = value; }
		}

		/// <summary>
		/// It represents reinforcing's length of the 2 sides of a fabric norm.
		/// </summary>
        public double[] Length
        {
            // The setter stores the caller's array itself, not a copy, and does not check its
            // length. Two entries are expected, one per side.
            get { return m_Length; }
            set { m_Length = value; }
        }

		/// <summary>
		/// It represents lap's length of the 2 sides of a fabric norm.
		/// </summary>
        public double[] Lap
        {
            get { return m_Lap; }
            set { m_Lap = value; }
        }

		/// <summary>
		/// It represents reinforcing's spacing of the 2 sides of a fabric norm.
		/// </summary>
        public double[] Spacing
        {
            get { return m_Spacing; }
            set { m_Spacing = value; }
        }

		/// <summary>
		/// It represents diameter of a fabric norm.
		/// </summary>
        public double[] Diameter
        {
            get { return m_Diameter; }
            set { m_Diameter = value; }
        }

		/// <summary>
		/// It represents bending diameter of a fabric norm.
		/// </summary>
        public double[] BendingDiameter
        {
            get { return m_BendingDia; }
            set { m_BendingDia = value; }
        }

		/// <summary>
		/// It represents end length of the 2 sides of a fabric norm.
		/// </summary>
        public double[][] EndLength
        {
            // Element [side] is itself an array; its length is not fixed by this class.
            get { return m_EndLength; }
            set { m_EndLength = value; }
        }

		/// <summary>
		/// It represents weight per 1meter^2 of a fabric norm.
		/// </summary>
        public double WeightPerArea
        {
            get { return m_WeightPerArea; }
            set { m_WeightPerArea = value; }
        }

		/// <summary>
		/// It represents total weight of a fabric norm that have reinforced.
		/// </summary>
        public double Weight
        {
			get { return m_Weight; }
			set { m_Weight = value; }
        }

		/// <summary>
		/// It represents area of the 2 sides of a fabric norm.
		/// </summary>
        public double[] Section
        {
			get { return m_Section; }
			set { m_Section = value; }
        }

		/// <summary>
		/// It represnets the bending diameter at the hook of a fabric norm.
		/// </summary>
        public double[] HookBendingDiameter
        {
            get { return m_HookBendingDia; }
            set { m_HookBendingDia = value; }
        }

		/// <summary>
		/// It represents the hook angle of a fabric norm.
		/// </summary>
        public double[] HookAngle
        {
			get { return m_HookAngle; }
            set { m_HookAngle = value; }
        }

		/// <summary>
		/// It represents the hook length of a fabric norm.
		/// </summary>
        public double[][] HookLength
        {
            get { return m_HookLength; }
            set { m_HookLength = value; }
        }

		/// <summary>
		/// It represents the 90 degree hook length of a fabric norm.
		/// </summary>
        public double[] HookLength90
        {
			get { return m_HookLength90; }
            set { m_HookLength90 = value; }
        }

		/// <summary>
		/// It represents the 180 degree hook length of a fabric norm.
		/// </summary>
        public double[] HookLength180
        {
			get { return m_HookLength180; }
            set { m_HookLength180 = value; }
        }

		/// <summary>
		/// It represents the 135 degree hook length of a fabric norm.
		/// </summary>
        public double[] HookLength135
        {
			get { return m_HookLength135; }
            set { m_HookLength135 = value; }
        }

		/// <summary>
		/// It represents the number of lap bars of the 2 sides of a fabric norm.
		/// </summary>
		public int[] LapBarsNum
        {
			// Holds one count per side, matching sideNum.
			get { return m_lapBarsNum; }
			set { m_lapBarsNum = value; }
        }

		/// <summary>
		/// It represents quantity of a fabric norm.
		/// </summary>
        public int Adets
        {
            // Quantity of this norm; stored as given.
            get { return m_Adets; }
            set { m_Adets = value; }
        }

		/// <summary>
		/// It represents whether the fabric norm is checked.
		/// </summary>
        public bool IsChecked
        {
			get { return m_IsChecked; }
			set { m_IsChecked = value; }

        }

		/// <summary>
		/// It represnets whether it is a Panel or not.
		/// </summary>
		public bool IsPanel
		{
			get { return m_IsPanel; }
			set { m_IsPanel = value; }
		}
		#endregion
	}
}
