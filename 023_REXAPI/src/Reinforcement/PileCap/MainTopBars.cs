namespace REX.API.Reinforcement.PileCap
{
    /// <summary>
    /// Piley-Cap reinforcement parameters of main top reinforcement
    /// </summary>
    public class MainTopBars
    {

        //============
        //   FIELDS
        //============

        /// <summary>
        /// Main bar shape type.
        /// </summary>
        private BarShape m_shape;

        /// <summary>
        /// Main bar cover.
        /// </summary>
        private Cover m_cover;

        /// <summary>
        /// Main bar.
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
        private double m_lengthArm;


        //===============
        //  METHODS
        //===============

        /// <summary>
        /// Constructor 
        /// </summary>
        public MainTopBars()
        {
            // Clear sets the defaults at construction, so the bar, hook and cover start as null.
            Clear();
        }

        /// <summary>
        /// "Bar" - Radial and circumferential bar.
        /// </summary>
        public Rebar Bar
        {
            get { return m_bar; }
            set { m_bar = value; }
        }

        /// <summary>
        /// "Hook" - Hook.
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
            // This flag decides whether the top bars are created.
            get { return m_checked; }
            set { m_checked = value; ; }
        }

        /// <summary>
        /// "Cover" - Cover.
        /// </summary>
        public Cover Cover
        {
            get { return m_cover; }
            set { m_cover = value; }
        }

        /// <summary>
        /// "LengthBarArm" - Arm length on both sides.
        /// </summary>
        public double LengthBarArm
        {
            // The arm length applies to each side of the bar.
            get { return m_lengthArm; }
            set { m_lengthArm = value; }
        }

        /// <summary>
        /// "Space" - Spacing between bras.
        /// </summary>
        public double Space
        {
            // Spacing is stored without a check; zero means it has not been set.
            get { return m_space; }
            set { m_space = value; }
        }

        /// <summary>
        /// "BarShape" - Radial and circumferential bars type.
        /// </summary>
        public BarShape BarShape
        {
            get { return m_shape; }
            set { m_shape = value; }
        }

        /// <summary>
        /// Clear top main bars of pile-cap data member variable.
        /// </summary>
        public void Clear()
        {
            // The shape resets to Simple, and the cover, bar and hook reset to null.
            m_shape = BarShape.Simple;
            m_cover = null;
            m_bar = null;
            m_hook = null;
            // The spacing and the arm length reset to 0.0.
            m_space = 0.0;
            m_lengthArm = 0.0;
        }
    }
}
