using REX.API.Reinforcement.RetainingWall;

namespace REX.API.Reinforcement.RetainingWall
{
    /// <summary>
    /// Reinforcement bar parameters of the foundation key.
    /// </summary>
    public class ReinfKey
    {

        //============
        //   FIELDS
        //============
        
        /// <summary>
        /// Rebar Bar (reinforcement bar).
        /// </summary>
        private Rebar m_bar;

        /// <summary>
        /// Spacing between reinforcement bars.
        /// </summary>
        private double m_spacing;


        //==============
        //   METHODS
        //==============
        
        /// <summary>
        /// Constructor
        /// </summary>
        public ReinfKey()
        {
            // Clear sets the defaults, so there is no bar and the spacing is 0.0.
            Clear();
        }

        /// <summary>
        /// "Clear()" - Clear member variable.
        /// </summary>
        public void Clear()
        {
            // The bar resets to null, so a consumer must check it before use.
            m_bar = null;
            // A zero spacing means it has not been set; do not divide by it.
            m_spacing = 0.0;
        }

        /// <summary>
        /// "Bar" - Reinforcement of foundation key.
        /// </summary>
        public Rebar Bar
        {
            get { return m_bar; }
            set { m_bar = value; }
        }

        /// <summary>
        /// "Spacing" - Bar spacing on foundation key.
        /// </summary>
        public double Spacing
        {
            // The spacing is stored without a range check.
            get { return m_spacing; }
            set { m_spacing = value; }
        }
    }
}
