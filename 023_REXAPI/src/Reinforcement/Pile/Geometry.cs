namespace REX.API.Reinforcement.Pile
{
    /// <summary>
    /// Pile geometry parameters.
    /// </summary>
    public class Geometry
    {

        //============
        //   FIELDS
        //============
        /// <summary>
        /// Length of the pile.
        /// </summary>
        private double m_height;

        /// <summary>
        /// Diameter of the pile.
        /// </summary>
        private double m_diameter;

        //==============
        //   METHODS
        //==============
        public Geometry()
        {
            // Height and diameter start at 0.0 until they are set, so any code that divides by
            // them must first confirm they were set.
            Clear();
        }

        /// <summary>
        /// "Height" - Length of the pile.
        /// </summary>
        public  double Height
        {
            // Height holds the pile length; the field name says height, but the comment above
            // calls it length.
            get { return m_height; }
            set { m_height = value; }
        }

        /// <summary>
        /// "Diameter" - Diameter of the pile.
        /// </summary>
        public double Diameter
        {
            get { return m_diameter; }
            set { m_diameter = value; }
        }

        /// <summary>
        /// Clear main geometry member variable.
        /// </summary>
        public void Clear()
        {
            // Both dimensions reset to zero; neither is validated to be positive.
            m_height = 0.0;
            m_diameter = 0.0;
        }
    }
}
