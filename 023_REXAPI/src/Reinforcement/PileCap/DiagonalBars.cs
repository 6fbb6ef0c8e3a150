namespace REX.API.Reinforcement.PileCap
{
    /// <summary>
    /// Piley-Cap reinforcement parameters of diagonal bars.
    /// </summary>
    public class DiagonalBars
    {

        //============
        //   FIELDS
        //============
        /// <summary>
        /// Diagonal bar shape type.
        /// </summary>
        private BarShape m_shape;

        /// <summary>
        /// Diagonal bar.
        /// </summary>
        private Rebar m_bar;

        /// <summary>
        /// Bar hook.
        /// </summary>
        private Hook m_hook;

        /// <summary>
        /// If true given reinforcement will be created.
        /// </summary>
        private bool m_checked;

        /// <summary>
        /// Spacing between bars.
        /// </summary>
        private double m_space;

        /// <summary>
        /// Arm length on both sides.
        /// </summary>
        private double m_armLength;

        //==============
        //   METHODS
        //==============
        public DiagonalBars()
        {
            // Clear sets the defaults, so a new instance has no bar and is not checked.
            Clear();
        }

        /// <summary>
        /// "Bar" - Diagonal bar.
        /// </summary>
        public Rebar Bar
        {
            get { return m_bar; }
            set { m_bar = value; }
        }

        /// <summary>
        /// "Hook" - Bar hook.
        /// </summary>
        public Hook Hook
        {
            get { return m_hook; }
            set { m_hook = value; }
        }

        /// <summary>
        /// "Checked" - If true given reinforcement will be created.
        /// </summary>
        public bool Checked
        {
            get { return m_checked; }
            set { m_checked = value; }
        }

        /// <summary>
        /// "LengthBarArm" - Arm length on both sides.
        /// </summary>
        public double LengthBarArm
        {
            // The arm length is measured on each side of the bar.
            get { return m_armLength; }
            set { m_armLength = value; }
        }

        /// <summary>
        /// "Space" - Spacing between bars.
        /// </summary>
        public double Space
        {
            // The spacing resets to 0.0; a caller must check that it is positive before dividing
            // the length by it.
            get { return m_space; }
            set { m_space = value; }
        }

        /// <summary>
        /// "BarShape" - Diagonal bar shape type.
        /// </summary>
        public BarShape BarShape
        {
            get { return m_shape; }
            set { m_shape = value; }
        }

        /// <summary>
        /// Clear diagonal bars data member variable.
        /// </summary>
        public void Clear()
        {
            // The reset shape is Simple; the bar and hook stay null until they are assigned.
            m_shape = BarShape.Simple;
            m_bar = null;
            m_hook = null;
            // The diagonal bars are created only when this flag is set.
            m_checked = false;
            m_space = 0.0;
            m_armLength = 0.0;
        }
    }
}
