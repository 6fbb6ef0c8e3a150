using REX.API.Reinforcement.RetainingWall;

namespace REX.API.Reinforcement.RetainingWall
{
    /// <summary>
    /// Reinforcement bar parameters of the side shelf.
    /// </summary>
    public class ReinfShelf
    {
        //============
        //   FIELDS
        //============
        
        /// <summary>
        /// Reinforcement type of shelf - straight or close.
        /// </summary>
        private ShelfReinforcementType m_type;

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
        public ReinfShelf()
        {
            // Clear sets the defaults, so the type is Straight and there is no bar.
            Clear();
        }

        /// <summary>
        /// "Clear()" - Clear member variable.
        /// </summary>
        public void Clear()
        {
            // Straight is the reset shelf reinforcement type.
            m_type = ShelfReinforcementType.Straight;
            // The bar resets to null, and the spacing resets to 0.0.
            m_bar = null;
            m_spacing = 0.0;
        }

        /// <summary>
        /// "ReinforcementType" - Reinforcement type of shelf - straight or close.
        /// </summary>
        public ShelfReinforcementType ReinforcementType
        {
            // The type decides the bar form on the shelf, either straight or closed.
            get { return m_type; }
            set { m_type = value; }
        }

        /// <summary>
        /// "Bar" - Reinforcement of shelf.
        /// </summary>
        public Rebar Bar
        {
            get { return m_bar; }
            set { m_bar = value; }
        }

        /// <summary>
        /// "Spacing" - Bar spacing on shelf.
        /// </summary>
        public double Spacing
        {
            get { return m_spacing; }
            set { m_spacing = value; }
        }
    }
}
