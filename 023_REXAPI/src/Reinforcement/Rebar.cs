namespace REX.API.Reinforcement
{
    /// <summary>
    /// It define one reinforcement bar, or more precise reinforcement form.
    /// It contains propeties as : bar diameter, material, bending diameter, etc.
    /// Morover bar type define the name bars.
    /// </summary>
    public class Rebar
    {
        //====================
        //   MEMBER FIELDS
        //====================
        
        /// <summary>
        /// Bars of the same diameter will have the same material.
        /// </summary>
        private Material m_material;

        /// <summary>
        /// Bars of the same diameter will have the same diameter dimension [m].
        /// </summary>
        private double m_diameter;

        /// <summary>
        /// Diameter for bending must be bigger than predefined one.
        /// </summary>
        private double m_bendDiameter;

        /// <summary>
        /// It is string defining name for bars of same bar ID - diameter.
        /// </summary>
        private string m_name;

        //===============
        //  METHODS
        //===============

        /// <summary>
        /// Constructor
        /// </summary>
        public Rebar()
        {
            // A new Rebar has no material, zero diameters and an empty name; nothing checks these
            // before use.
            m_material = null;
            m_diameter = 0.0;
            // The bend diameter is separate from the bar diameter and starts at 0.0, so it does
            // not follow the bar size by default.
            m_bendDiameter = 0.0;
            // The name starts as an empty string, not null, so string calls on it need no null
            // check after construction.
            m_name = "";
        }

        /// <summary>
        /// "MaterialBar" - Bars will have predefined material.
        /// </summary>
        public Material MaterialBar
        { 
            get  { return m_material; }
            // The material reference is stored as given, and null is allowed.
            set  { m_material = value; }
        }

        /// <summary>
        /// "Diameter" - Bars of the same name will have the same diameter.
        /// </summary>
        public double Diameter
        {
            get { return m_diameter; }
            // The diameter is in metres, as the field comment states; 12 mm is stored as 0.012.
            set { m_diameter = value; }
        }

        /// <summary>
        /// "BendDiameter" - Diameter of bar for bending.
        /// </summary>
        public double BendDiameter
        {
            get { return m_bendDiameter; }
            // The bend diameter is stored as given, with no check against the bar diameter.
            set { m_bendDiameter = value; }
        }

        /// <summary>
        /// "Name" - Name is for given type of class (e.g. pile - t.6,8).
        /// </summary>
        public string Name
        {
            get { return m_name; }
            set { m_name = value; }
        }


        

    }
}
