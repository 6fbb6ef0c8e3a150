namespace REX.API.Reinforcement.PileCap
{
    /// <summary>
    /// Piley-Cap reinforcement parameters of circumferential bars.
    /// </summary>
    public class CircumferentialBars
    {

        //============
        //   FIELDS
        //============
        /// <summary>
        /// Circumferential bar shape type.
        /// </summary>
        private BarShape m_shape;

        /// <summary>
        /// Circumferential bar.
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
        public CircumferentialBars()
        {
            // Clear sets the defaults, so a new instance has no bar and is not checked.
            Clear();
        }

        /// <summary>
        /// "Bar" - Circumferential bar.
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
            set { m_checked = value; ; }
        }

        /// <summary>
        /// "LengthBarArm" - Arm length on both sides.
        /// </summary>
        public double LengthBarArm
        {
            // The arm length applies to each side of the bar, not to the two sides together.
            get { return m_armLength; }
            set { m_armLength = value; }
        }

        /// <summary>
        /// "Space" - Spacing between bars.
        /// </summary>
        public double Space
        {
            // Spacing is stored without a range check; a zero spacing reset by Clear must not be
            // used as a divisor.
            get { return m_space; }
            set { m_space = value; }
        }

        /// <summary>
        /// "BarShape" - Circumferential bar shape type.
        /// </summary>
        public BarShape BarShape
        {
            get { return m_shape; }
            set { m_shape = value; }
        }

        /// <summary>
        /// Clear circumferential bar data member variable.
        /// </summary>
        public void Clear()
        {
            // Simple is the reset shape; the bar and hook are null until they are assigned.
            m_shape = BarShape.Simple;
            m_bar = null;
            m_hook = null;
            // When Checked is false, this reinforcement is not created, whatever the other values
            // hold.
            m_checked = false;
            m_space = 0.0;
            m_armLength = 0.0;
        }
    }
}
